' Stand-in for Xceed's compression components (Xceed.Compression and Xceed.Compression.Formats),
' which no package registry serves. Only the members this project calls are here; the compressed
' stream hands its work on to System.IO.Compression's DeflateStream.
Imports System.IO
Imports System.IO.Compression

Namespace Compression

    ''' <summary>
    ''' Keeps the key it is given. This stand-in is not Xceed's code and has no licence logic.
    ''' </summary>
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String
    End Class

    Public Enum CompressionMethod
        Deflated = 8
    End Enum

End Namespace

Namespace Compression.Formats

    ''' <summary>
    ''' Keeps the key it is given. This stand-in is not Xceed's code and has no licence logic.
    ''' </summary>
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String
    End Class

    ''' <summary>
    ''' Compresses what is written to it into the inner stream, or decompresses what is read from
    ''' the inner stream; the first Write or Read decides which. Close finishes the compressed data
    ''' and closes the inner stream.
    ''' </summary>
    Public Class XceedCompressedStreamEx
        Inherits Stream

        Private ReadOnly _inner As Stream
        Private _deflate As DeflateStream

        Public Sub New(ByVal inner As Stream)
            _inner = inner
        End Sub

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            If _deflate Is Nothing Then _deflate = New DeflateStream(_inner, CompressionMode.Compress)
            _deflate.Write(buffer, offset, count)
        End Sub

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            If _deflate Is Nothing Then _deflate = New DeflateStream(_inner, CompressionMode.Decompress)
            Return _deflate.Read(buffer, offset, count)
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If _deflate IsNot Nothing Then _deflate.Dispose() Else _inner.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return _inner.CanRead
            End Get
        End Property

        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return _inner.CanWrite
            End Get
        End Property

        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Sub Flush()
            If _deflate IsNot Nothing Then _deflate.Flush()
        End Sub

        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException()
            End Get
        End Property

        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException()
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException()
            End Set
        End Property

        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException()
        End Function

        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException()
        End Sub
    End Class

End Namespace
