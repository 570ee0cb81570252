' Stand-in for Xceed's zip component (Xceed.Zip), which no package registry serves. Only the
' members this project calls are here. A ZipArchive is a folder whose files are the entries of a
' zip file; reading and writing the zip format is handed on to SharpZipLib. Spanning a zip over
' removable disks is a device matter and is not rebuilt: no other disk is ever asked for.
Imports System.IO
Imports Xceed.FileSystem
Imports SharpZip = ICSharpCode.SharpZipLib.Zip

Namespace Zip

    ''' <summary>
    ''' Keeps the key it is given. This stand-in is not Xceed's code and has no licence logic.
    ''' </summary>
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String
    End Class

    Public Class InvalidZipStructureException
        Inherits Exception

        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    Public Enum DiskRequiredAction
        RetryCurrentItem
        CloseCurrentZipFile
    End Enum

    Public Enum DiskRequiredReason
        FullDisk
    End Enum

    Public Class DiskRequiredEventArgs
        Inherits EventArgs

        Friend Sub New()
        End Sub

        Public Property DiskNumber As Integer
        Public Property ZipFile As AbstractFile
        Public Property Action As DiskRequiredAction
        Public Property Reason As DiskRequiredReason
    End Class

    ''' <summary>
    ''' The events of a copy or move into or out of a zip archive. DiskRequired is never raised,
    ''' since this stand-in writes no spanned archives.
    ''' </summary>
    Public Class ZipEvents
        Inherits FileSystemEvents

        Public Event DiskRequired(ByVal sender As Object, ByVal e As DiskRequiredEventArgs)
        Public Event ReadingZipItemProgression(ByVal sender As Object, ByVal e As ItemProgressionEventArgs)
        Public Event BuildingZipItemProgression(ByVal sender As Object, ByVal e As ItemProgressionEventArgs)
        Public Event BuildingZipByteProgression(ByVal sender As Object, ByVal e As ByteProgressionEventArgs)

        Friend Sub OnReadingZipItemProgression(ByVal item As AbstractFile, ByVal index As Integer, ByVal count As Integer)
            RaiseEvent ReadingZipItemProgression(Me, New ItemProgressionEventArgs(item, New ProgressionInfo(index + 1, count)))
        End Sub

        Friend Sub OnBuildingZipItemProgression(ByVal item As AbstractFile, ByVal index As Integer, ByVal count As Integer)
            RaiseEvent BuildingZipItemProgression(Me, New ItemProgressionEventArgs(item, New ProgressionInfo(index + 1, count)))
        End Sub

        Friend Sub OnBuildingZipByteProgression(ByVal done As Long, ByVal total As Long)
            RaiseEvent BuildingZipByteProgression(Me, New ByteProgressionEventArgs(New ProgressionInfo(done, total)))
        End Sub
    End Class

    ''' <summary>
    ''' The entries of the zip in ZipFile, as a folder. Files copied or moved into it are written
    ''' into the zip file (encrypted with DefaultEncryptionPassword when one is set); files copied
    ''' out of it are extracted with DefaultDecryptionPassword.
    ''' </summary>
    Public Class ZipArchive
        Inherits AbstractFolder

        Private ReadOnly _zipFile As AbstractFile
        Private _comment As String

        Public Sub New(ByVal zipFile As AbstractFile)
            _zipFile = zipFile
        End Sub

        Public Property DefaultEncryptionPassword As String
        Public Property DefaultDecryptionPassword As String
        Public Property DefaultCompressionMethod As Xceed.Compression.CompressionMethod = Xceed.Compression.CompressionMethod.Deflated
        Public Property AllowSpanning As Boolean

        Public ReadOnly Property ZipFile As AbstractFile
            Get
                Return _zipFile
            End Get
        End Property

        ''' <summary>Always 0: the archive lies on one disk.</summary>
        Public ReadOnly Property DiskNumber As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' The zip file's comment. Set on an archive that holds no zip yet, it is written with the
        ''' first files; set on an existing zip, it is written at once.
        ''' </summary>
        Public Property Comment As String
            Get
                If Not HasZip() Then Return _comment
                Using zf As SharpZip.ZipFile = OpenZip()
                    Return zf.ZipFileComment
                End Using
            End Get
            Set(ByVal value As String)
                _comment = value
                If HasZip() Then Update(New List(Of KeyValuePair(Of String, Byte())), Nothing)
            End Set
        End Property

        Public Overrides ReadOnly Property FullName As String
            Get
                Return _zipFile.FullName & "\"
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return _zipFile.Exists
            End Get
        End Property

        Public Overrides Sub Create()
            If Not HasZip() Then Update(New List(Of KeyValuePair(Of String, Byte())), Nothing)
        End Sub

        Public Overrides Function GetFolder(ByVal name As String) As AbstractFolder
            Throw New NotSupportedException("Folders inside a zip archive are reached through GetFiles.")
        End Function

        Public Overrides Function GetFile(ByVal name As String) As AbstractFile
            Throw New NotSupportedException("Files inside a zip archive are reached through GetFiles.")
        End Function

        Public Overrides Function GetFiles(ByVal recursive As Boolean) As AbstractFile()
            Dim result As New List(Of AbstractFile)
            If Not HasZip() Then Return result.ToArray()
            Dim zf As SharpZip.ZipFile = OpenZip()
            For Each entry As SharpZip.ZipEntry In zf
                If entry.IsFile AndAlso (recursive OrElse entry.Name.IndexOf("/"c) < 0) Then
                    result.Add(New ZippedFile(Me, zf, entry))
                End If
            Next
            Return result.ToArray()
        End Function

        Friend Overrides Sub Receive(ByVal items As List(Of KeyValuePair(Of String, Byte())), ByVal events As FileSystemEvents, ByVal replaceExistingFiles As Boolean)
            Update(items, TryCast(events, ZipEvents))
        End Sub

        Private Function HasZip() As Boolean
            Return _zipFile.Exists AndAlso _zipFile.Size > 0
        End Function

        Private Function OpenZip() As SharpZip.ZipFile
            Try
                Return New SharpZip.ZipFile(New MemoryStream(_zipFile.ReadAllBytes()))
            Catch ex As SharpZip.ZipException
                Throw New InvalidZipStructureException("'" & _zipFile.FullName & "' is not a valid zip file: " & ex.Message, ex)
            End Try
        End Function

        ''' <summary>
        ''' Adds or replaces the given entries and writes the comment, keeping the entries already
        ''' in the zip as they are, and writes the result to the zip file.
        ''' </summary>
        Private Sub Update(ByVal items As List(Of KeyValuePair(Of String, Byte())), ByVal events As ZipEvents)
            Dim ms As New MemoryStream()
            Dim zf As SharpZip.ZipFile
            If HasZip() Then
                Dim existing As Byte() = _zipFile.ReadAllBytes()
                ms.Write(existing, 0, existing.Length)
                ms.Position = 0
                zf = New SharpZip.ZipFile(ms)
            Else
                zf = SharpZip.ZipFile.Create(ms)
            End If
            zf.IsStreamOwner = False
            Dim encrypt As Boolean = Not String.IsNullOrEmpty(DefaultEncryptionPassword)
            If encrypt Then zf.Password = DefaultEncryptionPassword

            Dim totalBytes As Long = 0
            For Each item As KeyValuePair(Of String, Byte()) In items
                totalBytes += item.Value.Length
            Next
            Dim doneBytes As Long = 0
            zf.BeginUpdate()
            For i As Integer = 0 To items.Count - 1
                Dim entry As New SharpZip.ZipEntry(items(i).Key.Replace("\"c, "/"c))
                entry.CompressionMethod = CType(DefaultCompressionMethod, SharpZip.CompressionMethod)
                entry.DateTime = Date.Now
                entry.IsCrypted = encrypt
                Dim built As New ZippedFile(Me, Nothing, entry)
                If events IsNot Nothing Then events.OnReadingZipItemProgression(built, i, items.Count)
                zf.Add(New StaticData(items(i).Value), entry)
                doneBytes += items(i).Value.Length
                If events IsNot Nothing Then
                    events.OnBuildingZipItemProgression(built, i, items.Count)
                    events.OnBuildingZipByteProgression(doneBytes, totalBytes)
                End If
            Next
            If _comment IsNot Nothing Then zf.SetComment(_comment)
            zf.CommitUpdate()
            zf.Close()

            Using s As Stream = _zipFile.OpenWrite(True)
                ms.WriteTo(s)
            End Using
        End Sub

        Private Class StaticData
            Implements SharpZip.IStaticDataSource
            Private ReadOnly _data As Byte()

            Public Sub New(ByVal data As Byte())
                _data = data
            End Sub

            Public Function GetSource() As Stream Implements SharpZip.IStaticDataSource.GetSource
                Return New MemoryStream(_data, False)
            End Function
        End Class
    End Class

    ''' <summary>One entry of a zip archive, read with the archive's DefaultDecryptionPassword.</summary>
    Friend Class ZippedFile
        Inherits AbstractFile

        Private ReadOnly _archive As ZipArchive
        Private ReadOnly _zip As SharpZip.ZipFile
        Private ReadOnly _entry As SharpZip.ZipEntry

        Friend Sub New(ByVal archive As ZipArchive, ByVal zip As SharpZip.ZipFile, ByVal entry As SharpZip.ZipEntry)
            _archive = archive
            _zip = zip
            _entry = entry
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return _archive.FullName & _entry.Name.Replace("/"c, "\"c)
            End Get
        End Property

        Public Overrides ReadOnly Property RootFolder As AbstractFolder
            Get
                Return _archive
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Size As Long
            Get
                Return _entry.Size
            End Get
        End Property

        Public Overrides ReadOnly Property LastWriteDateTime As Date
            Get
                Return _entry.DateTime
            End Get
        End Property

        Public Overrides Sub Create()
            Throw New NotSupportedException("Entries are added to a zip archive by copying files into it.")
        End Sub

        Public Overrides Function OpenRead() As Stream
            _zip.Password = If(String.IsNullOrEmpty(_archive.DefaultDecryptionPassword), Nothing, _archive.DefaultDecryptionPassword)
            Dim ms As New MemoryStream()
            Using s As Stream = _zip.GetInputStream(_entry)
                s.CopyTo(ms)
            End Using
            ms.Position = 0
            Return ms
        End Function

        Public Overrides Function OpenWrite(ByVal overwrite As Boolean) As Stream
            Throw New NotSupportedException("Entries are added to a zip archive by copying files into it.")
        End Function

        Friend Overrides Sub Delete()
            Throw New NotSupportedException("Entries cannot be removed from a zip archive.")
        End Sub
    End Class

End Namespace
