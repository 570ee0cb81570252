' Supplies the EDEXML schema zip and gives access to its entries. The zip bytes are read once from
' EDEXML_schema.zip in the entry assembly's folder and cached in a shared field. Unzip extracts
' the entries matching a name pattern. WriteXsd writes every .xsd entry into a directory as UTF-8
' text, replacing files that already exist.
Imports System.Reflection
Imports System.Text
Imports Xceed.Compression
Imports Xceed.FileSystem
Imports Xceed.Zip
Imports EDEXConversieLib.Zip

Public Class EdexMLSchema
    Private Shared edexMLSchemaB As New EdexMLSchemaBase
    Private Shared edexMLZipContent As Byte()
    Public Shared Function GetEdexMLZip() As Byte()
        ' Only the first call reads the file; later calls return the cached array without touching
        ' the disk.
        If edexMLZipContent Is Nothing Then
            edexMLZipContent = edexMLSchemaB.GetEdexMLZip()
        End If
        Return edexMLZipContent
    End Function

    Public Shared Function Unzip(Optional ByVal filesToProcess As String = "*") As Zip.Zip

        Dim z As New Zip.Zip

        z.UnZip(GetEdexMLZip(), filesToProcess, "", Nothing, True)
        Return z

    End Function

    Public Shared Sub WriteXsd(ByVal dirName As String)
        Dim z As Zip.Zip = Unzip("*.xsd")
        Dim zipItem As ZipItem
        For Each zipItem In z.ZippedItems
            FileIO.WriteFile(System.IO.Path.Combine(dirName, zipItem.Name), zipItem.GetContent(System.Text.Encoding.UTF8), False, System.Text.Encoding.UTF8)
        Next
    End Sub

    Private Class EdexMLSchemaBase
        Private edexMLZipFilename As String = "EDEXML_schema.zip"

        Public Function GetEdexMLZip() As Byte()
            Dim m_readStream As System.IO.StreamReader = New System.IO.StreamReader( _
                IO.Path.Combine(
                    IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location), edexMLZipFilename
                ))
            Dim m_stream As System.IO.Stream = m_readStream.BaseStream
            ' An upper bound of Length - 1 sizes the array to exactly the file length, and a
            ' zero-length file gives an empty array.
            Dim m_Return(CInt(m_stream.Length - 1)) As Byte
            m_stream.Position = 0
            m_stream.Read(m_Return, 0, CInt(m_stream.Length))
            m_readStream.Close()
            Return m_Return
        End Function
    End Class
End Class
