' Turns strings or byte arrays into Xceed-compressed byte arrays and back, entirely in memory. The
' string overloads encode the text, as UTF-16 unless an encoding is given, and pass the bytes to
' CompressByte. The matching Decompress overload must use the same encoding to get the original
' text back. Each byte method sets the licence keys of both Xceed namespaces before it creates an
' XceedCompressedStreamEx.
Imports System.Text
Imports System.IO
Imports Xceed.Compression
Imports Xceed.Compression.Formats

Public Class Compression
    Private Const XceedZipLicenseKey As String = "XCEED-LICENSE-KEY-PLACEHOLDER"

    Public Shared Function Compress(ByVal Value As String) As Byte()
        Return Compress(Value, Encoding.Unicode)
    End Function

    Public Shared Function Compress(ByVal Value As String, ByVal Encoding As Encoding) As Byte()
        Return CompressByte(Encoding.GetBytes(Value))
    End Function

    Public Shared Function Decompress(ByVal Value() As Byte) As String
        Return Decompress(Value, Encoding.Unicode)
    End Function

    Public Shared Function Decompress(ByVal Value() As Byte, ByVal Encoding As Encoding) As String
        Return Encoding.GetString(DecompressByte(Value))
    End Function

    Public Shared Function CompressByte(ByVal Value() As Byte) As Byte()
        Dim sourceStream As New MemoryStream
        sourceStream.Write(Value, 0, Value.Length)
        sourceStream.Position = 0

        ' Both licence keys are set on every call, before the compressed stream is created, so
        ' callers need no separate setup step.
        Xceed.Compression.Licenser.LicenseKey = XceedZipLicenseKey
        Xceed.Compression.Formats.Licenser.LicenseKey = XceedZipLicenseKey

        Dim bDestination As New MemoryStream
        Dim dest As New XceedCompressedStreamEx(bDestination)

        ' An upper bound of 32768 gives a buffer of 32769 bytes. The loop copies the source in
        ' chunks of that size until Read returns 0.
        Dim buffer(32768) As Byte
        Dim bytesRead As Integer = 0

        Do
            bytesRead = sourceStream.Read(buffer, 0, buffer.Length)

            If bytesRead > 0 Then
                dest.Write(buffer, 0, bytesRead)
            End If
        Loop While bytesRead <> 0

        sourceStream.Close()
        ' The compressed stream is closed before the result is taken, so all compressed data is in
        ' bDestination when ToArray reads it; ToArray still works on a closed MemoryStream.
        dest.Close()

        Return bDestination.ToArray
    End Function

    Public Shared Function DecompressByte(ByVal Value() As Byte) As Byte()
        Xceed.Compression.Licenser.LicenseKey = XceedZipLicenseKey
        Xceed.Compression.Formats.Licenser.LicenseKey = XceedZipLicenseKey

        Dim sourceStream As New MemoryStream(Value)
        Dim source As New XceedCompressedStreamEx(sourceStream)
        Dim bDestination As New MemoryStream

        ' Create a buffer to temporarily hold the decompressed data.
        Dim buffer(32768) As Byte
        Dim bytesRead As Integer = 0

        Do
            ' Read one buffer's worth from the decompression stream.
            bytesRead = source.Read(buffer, 0, buffer.Length)

            ' If any bytes were read, write them to the destination stream.
            If bytesRead > 0 Then
                bDestination.Write(buffer, 0, bytesRead)
            End If

        Loop While bytesRead <> 0

        ' ToArray on the next lines still returns the decompressed bytes after this MemoryStream
        ' is closed.
        bDestination.Close()
        source.Close()
        Return bDestination.ToArray()
    End Function

End Class
