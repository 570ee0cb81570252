' Wraps one Xceed AbstractFile entry and exposes its name, its path relative to its root folder,
' its size and a simple type guess. It also offers three ways to read the contents: as text, as
' raw bytes or as a DataSet parsed from XML. Each read method opens a new stream from the file and
' closes it in a Finally block, so no stream stays open between calls. The constructor is
' Protected Friend, and ZipItemCollection builds one item per archive entry.
Option Explicit On

Imports System
Imports System.IO
Imports Xceed.Zip
Imports Xceed.FileSystem

Namespace Zip
    Public Enum ItemType
        file = 0
        xmlFile = 1
    End Enum

    Public NotInheritable Class ZipItem
        Private _f As AbstractFile
        Protected Friend Sub New(ByVal f As AbstractFile)
            _f = f
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Name = _f.Name
            End Get
        End Property
        Public ReadOnly Property Type() As ItemType
            Get
                ' The check is case-insensitive and looks only at the final three letters, without
                ' a dot. So "a.XML" is an xmlFile, and so is "a.myxml".
                If _f.Name.ToLower.EndsWith("xml") Then
                    Type = ItemType.xmlFile
                Else
                    Type = ItemType.file
                End If
            End Get
        End Property
        Public ReadOnly Property FullName() As String
            Get
                ' Replace removes every occurrence of the root folder's full name, not only the
                ' leading one.
                FullName = _f.FullName.Replace(_f.RootFolder.FullName, "")
            End Get
        End Property
        Public ReadOnly Property Size() As Long
            Get
                Size = _f.Size
            End Get
        End Property
        Public Function GetContent(Optional ByVal encoding As System.Text.Encoding = Nothing) As String
            Dim s As Stream = _f.OpenRead
            Dim sr As StreamReader
            ' With no encoding given, StreamReader defaults to UTF-8 and detects a byte-order
            ' mark.
            If encoding Is Nothing Then
                sr = New StreamReader(s)
            Else
                sr = New StreamReader(s, encoding)
            End If
            Try
                GetContent = sr.ReadToEnd
            Finally
                ' Closing the reader also closes the underlying stream s.
                sr.Close()
            End Try
        End Function
        Public Function GetByteContent() As Byte()
            Dim s As Stream = _f.OpenRead
            Try
                ' The array is sized from the stream length. New Byte(n - 1) holds n bytes, so an
                ' empty file gives a zero-length array and the loop does not run.
                GetByteContent = New Byte(s.Length - 1) {}
                Dim offset As Integer = 0
                ' Read can return fewer bytes than requested, so the loop keeps reading until the
                ' array is full. A read of zero ends the loop early, and any remaining bytes stay
                ' 0.
                Do While offset < GetByteContent.Length
                    Dim bytesRead As Integer = s.Read(GetByteContent, offset, GetByteContent.Length - offset)
                    If bytesRead <= 0 Then Exit Do
                    offset += bytesRead
                Loop
            Finally
                s.Close()
            End Try
        End Function
        Public Function GetDataSet() As System.Data.DataSet
            Dim s As Stream = Nothing

            Try
                GetDataSet = New System.Data.DataSet
                s = _f.OpenRead
                ' ReadXml infers the tables from the XML and throws if the content is not valid
                ' XML. The stream is closed in Finally either way.
                GetDataSet.ReadXml(s)
            Catch ex As Exception
                Throw ex
            Finally
                If Not s Is Nothing Then
                    s.Close()
                    s = Nothing
                End If
            End Try
        End Function
        Public Function Verify() As Boolean
            Dim s As Stream = Nothing
            Try
                s = _f.OpenRead
                ' Verify returns True only when the file can be opened; the contents are never
                ' read. Any exception is swallowed, and the result then stays at the Boolean
                ' default, False.
                Verify = True
            Catch ex As Exception
            Finally
                If Not s Is Nothing Then
                    s.Close()
                    s = Nothing
                End If
            End Try
        End Function
    End Class

End Namespace
