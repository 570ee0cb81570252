' Stages files, datasets, streams and strings in an in-memory Xceed folder, then compresses them
' into a zip on disk or into a byte array, and extracts archives back into that same staging
' folder. Each Add method puts an item under an optional subfolder of the memory folder. ZipToFile
' or ToByteArray then move everything staged into a ZipArchive, and UnZip copies archive entries
' into the folder. Every Xceed operation runs with one ZipEvents object, whose handlers turn
' library callbacks into this class's own progress, disk-request and item-exception events.
' Spanning across removable disks on drives a: and b: relies on state shared between the entry
' methods and the DiskRequired handler: a direction flag, a disk signature string and recorded
' disk numbers. Failures are caught, stored in LastException and reported as a False result.
Imports Xceed.Compression
Imports Xceed.FileSystem
Imports Xceed.Zip
Imports System.IO
Imports System.Text

Namespace Zip
Public Class Zip

    ''' <summary>
    ''' Percent scale built by the handlers below: reading bytes maps to 0–31, building the zip maps
    ''' to 69–99, and ZipToFile adds a final 100 after a successful move.
    ''' </summary>
    Event ZipProgress(ByVal sender As Object, ByVal e As EDEXConversieLib.Zip.ZipProgressEventArgs)
    Event ZipDiskRequired(ByVal sender As Object, ByVal e As EDEXConversieLib.Zip.ZipDiskRequiredEventArgs)
    Event ZipItemProgress(ByVal sender As Object, ByVal e As EDEXConversieLib.Zip.ZipItemProgressEventArgs)
    Event ZipItemException(ByVal sender As Object, ByVal e As EDEXConversieLib.Zip.ZipItemExceptionEventArgs)

    ''' <summary>
    ''' Passed to every CopyFilesTo and MoveFilesTo call on archives, so the Handles methods below
    ''' receive that operation's progress, exception and disk callbacks.
    ''' </summary>
    Private WithEvents m_events As ZipEvents = New Xceed.Zip.ZipEvents
    ''' <summary>
    ''' Staging area. The Add methods write into it, UnZip extracts into it, and the zip methods
    ''' move its whole content into the archive.
    ''' </summary>
    Private _zip_source As Xceed.FileSystem.MemoryFolder
    Private _zippedFiles() As AbstractFile
    ''' <summary>
    ''' Disk signature in the form path|last write time|size. IsDifferentZipFile compares against it
    ''' to tell whether another medium is now in the drive.
    ''' </summary>
    Private previousDiskNameDateSize As String
    ''' <summary>
    ''' Disk number of the archive opened by UnZip. It decides whether a wrong-disk request asks for
    ''' the last disk or another one.
    ''' </summary>
    Private lastDiskNumber As Integer = -1
    ''' <summary>
    ''' Set by the DiskRequired handler so that a later InvalidZipStructureException can ask for
    ''' that same disk.
    ''' </summary>
    Private expectedDiskNumber As Integer = -1

    Public LastException As Exception

    Public Aborted As Boolean = False
    Private _blnEraseRemovableMedia As Boolean
    ''' <summary>
    ''' True while creating an archive and False while reading one. Every entry point sets it first,
    ''' because the disk handlers and WaitUtilDiskIsInserted branch on it.
    ''' </summary>
    Private blnZipping As Boolean

    Private _archive As Xceed.Zip.ZipArchive

    Public Sub New()
        Xceed.Zip.Licenser.LicenseKey = "YOUR-XCEED-LICENSE-KEY"
        _zip_source = New MemoryFolder
        _zippedFiles = Nothing
    End Sub

    ''' <summary>
    ''' Writes the DataSet, schema included, as DataSetName.xml. An existing entry of that name is
    ''' reused and overwritten. The inner Try catches write failures and the outer one catches
    ''' folder or file creation failures; both return False.
    ''' </summary>
    Public Function AddDataset(ByVal dataset As DataSet, Optional ByVal parentFolder As String = Nothing) As Boolean
        Dim mnfFile As AbstractFile
        Try
            ' determine Parent directory
            Dim dir As AbstractFolder
            ' A Nothing, empty or all-blank folder name puts the item at the root of the staging
            ' folder. Otherwise the named subfolder is created on first use.
            If parentFolder Is Nothing OrElse parentFolder.Trim.Length = 0 Then
                dir = _zip_source
            Else
                dir = _zip_source.GetFolder(parentFolder)
                If dir.Exists = False Then dir.Create()
            End If

            ' load file
            mnfFile = dir.GetFile(dataset.DataSetName & ".xml")
            If mnfFile.Exists = False Then mnfFile.Create()

            ' Write manifest to zipped file
            Dim mnfStream As System.IO.Stream
            Try
                mnfStream = mnfFile.OpenWrite(True)
                dataset.WriteXml(mnfStream, XmlWriteMode.WriteSchema)
            Catch x As Exception
                LastException = x
                Return False
            Finally
                ' The stream stays Nothing when OpenWrite fails, so it is closed only when it was
                ' actually opened.
                If mnfStream Is Nothing = False Then
                    mnfStream.Close()
                    mnfStream = Nothing
                End If
            End Try
        Catch x As Exception
            LastException = x
            Return False
        Finally
            mnfFile = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copies one disk file into the staging folder by opening its directory as a DiskFolder and
    ''' using the file name as the copy filter. The copy is non-recursive and replaces an existing
    ''' entry. On an exception the function falls through and returns False, the Boolean default.
    ''' </summary>
    Public Function AddFile(ByVal filename As String, Optional ByVal parentFolder As String = Nothing) As Boolean
        Dim InputFile As FileInfo
        Dim dFolder As DiskFolder
        Dim dir As AbstractFolder
        Try
            InputFile = New FileInfo(filename)
            dFolder = New DiskFolder(InputFile.Directory.FullName)

            ' determine Parent directory
            If parentFolder Is Nothing OrElse parentFolder.Trim.Length = 0 Then
                dir = _zip_source
            Else
                dir = _zip_source.GetFolder(parentFolder)
                If dir.Exists = False Then dir.Create()
            End If

            ' zip files
            dFolder.CopyFilesTo(dir, False, True, InputFile.Name)
            Return True

        Catch ex As Exception
            LastException = ex
        End Try
    End Function

    ''' <summary>
    ''' Same as the path overload, but takes an existing FileInfo.
    ''' </summary>
    Public Function AddFile(ByVal fileInfo As FileInfo, Optional ByVal parentFolder As String = Nothing) As Boolean
        Dim dFolder As DiskFolder
        Dim dir As AbstractFolder
        Try
            dFolder = New DiskFolder(fileInfo.Directory.FullName)

            ' determine Parent directory
            If parentFolder Is Nothing OrElse parentFolder.Trim.Length = 0 Then
                dir = _zip_source
            Else
                dir = _zip_source.GetFolder(parentFolder)
                If dir.Exists = False Then dir.Create()
            End If

            ' zip files
            dFolder.CopyFilesTo(dir, False, True, fileInfo.Name)
            Return True

        Catch ex As Exception
            LastException = ex
        End Try
    End Function

    ''' <summary>
    ''' Copies a stream's entire content into a named entry. The source must be seekable, because it
    ''' is rewound to position 0 and its Length is read. The length is converted to Integer, so
    ''' content has to fit in one byte array. The caller's stream is closed only when the copy
    ''' succeeds.
    ''' </summary>
    Public Function AddStream(ByVal stream As Stream, ByVal name As String, Optional ByVal parentFolder As String = Nothing) As Boolean
        Dim file As AbstractFile
        Try
            ' determine Parent directory
            Dim dir As AbstractFolder
            If parentFolder Is Nothing OrElse parentFolder.Trim.Length = 0 Then
                dir = _zip_source
            Else
                dir = _zip_source.GetFolder(parentFolder)
                If dir.Exists = False Then dir.Create()
            End If

            ' load file
            file = dir.GetFile(name)
            If file.Exists = False Then file.Create()

            ' Write stream to zipped file
            Dim fStream As System.IO.Stream
            Try
                fStream = file.OpenWrite(True)
                stream.Position = 0
                Dim fileBuffer() As Byte = New BinaryReader(stream).ReadBytes(CInt(stream.Length))
                fStream.Write(fileBuffer, 0, fileBuffer.Length)
                stream.Close()
            Catch x As Exception
                LastException = x
                Return False
            Finally
                If fStream Is Nothing = False Then
                    fStream.Close()
                    fStream = Nothing
                End If
            End Try
        Catch x As Exception
            LastException = x
            Return False
        Finally
            file = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Writes the string as the full content of a named entry and overwrites any entry with the
    ''' same name.
    ''' </summary>
    Public Function AddString(ByVal value As String, ByVal name As String, Optional ByVal parentFolder As String = Nothing) As Boolean
        Dim file As AbstractFile
        Try
            ' determine Parent directory
            Dim dir As AbstractFolder
            If parentFolder Is Nothing OrElse parentFolder.Trim.Length = 0 Then
                dir = _zip_source
            Else
                dir = _zip_source.GetFolder(parentFolder)
                If dir.Exists = False Then dir.Create()
            End If

            ' load file
            file = dir.GetFile(name)
            If file.Exists = False Then file.Create()

            ' Write string to zipped file
            Dim fStream As System.IO.Stream
            Try
                fStream = file.OpenWrite(True)
                ' Text is encoded with the system ANSI code page.
                Dim bytes As Byte() = Encoding.Default.GetBytes(value)
                fStream.Write(bytes, 0, bytes.Length)
            Catch x As Exception
                LastException = x
                Return False
            Finally
                If fStream Is Nothing = False Then
                    fStream.Close()
                    fStream = Nothing
                End If
            End Try
        Catch x As Exception
            LastException = x
            Return False
        Finally
            file = Nothing
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copies several files, but every name is looked up in the directory of the first file, since
    ''' only that DiskFolder is opened. An empty array fails at files(0); the
    ''' IndexOutOfRangeException is caught and the result is False.
    ''' </summary>
    Public Function AddFiles(ByVal files() As FileInfo, Optional ByVal parentFolder As String = Nothing) As Boolean
        Dim dFolder As DiskFolder
        Dim dir As AbstractFolder
        Try
            dFolder = New DiskFolder(files(0).Directory.FullName)

            ' determine Parent directory
            If parentFolder Is Nothing OrElse parentFolder.Trim.Length = 0 Then
                dir = _zip_source
            Else
                dir = _zip_source.GetFolder(parentFolder)
                If dir.Exists = False Then dir.Create()
            End If

            ' zip files
            For i As Integer = 0 To files.Length - 1
                dFolder.CopyFilesTo(dir, False, True, files(i).Name)
            Next
            Return True

        Catch ex As Exception
            LastException = ex
        End Try
    End Function

    ''' <summary>
    ''' Opens the archive through OpenArchive, which may prompt for a removable disk first. If no
    ''' archive can be opened, the private overload returns False.
    ''' </summary>
    Public Function UnZip(ByVal filename As String, Optional ByVal filesToProcess As String = "*", Optional ByVal password As String = Nothing, Optional ByRef comment As String = Nothing, Optional ByVal processSubFolders As Boolean = True) As Boolean
        Return UnZip(OpenArchive(filename), filesToProcess, password, comment, processSubFolders)
    End Function

    ''' <summary>
    ''' Wraps the bytes in a new MemoryFile so the same extraction path can read an archive held in
    ''' memory.
    ''' </summary>
    Public Function UnZip(ByVal byteArray() As Byte, Optional ByVal filesToProcess As String = "*", Optional ByVal password As String = "", Optional ByRef comment As String = Nothing, Optional ByVal processSubFolders As Boolean = True) As Boolean
        Return UnZip(New ZipArchive(ByteArrayToMemoryFile(byteArray)), filesToProcess, password, comment, processSubFolders)
    End Function

    ''' <summary>
    ''' Extracts entries that match filesToProcess into the staging folder. It first records the
    ''' archive's disk signature and disk number so later disk requests can be classified. The ByRef
    ''' comment is overwritten only when the archive has one.
    ''' </summary>
    Private Function UnZip(ByVal archive As ZipArchive, ByVal filesToProcess As String, ByVal password As String, ByRef comment As String, ByVal processSubFolders As Boolean) As Boolean
        blnZipping = False

        If archive Is Nothing Then Return False

        If password Is Nothing = False Then
            archive.DefaultDecryptionPassword = password
        End If

        Try

            If archive.ZipFile.Exists = False Then Return False

            ' Seeds the signature with the first disk, so IsDifferentZipFile can detect when the
            ' user swaps media.
            previousDiskNameDateSize = archive.ZipFile.FullName & "|" & archive.ZipFile.LastWriteDateTime & "|" & archive.ZipFile.Size
            lastDiskNumber = archive.DiskNumber
            If archive.Comment Is Nothing = False Then comment = archive.Comment
            archive.CopyFilesTo(m_events, "", _zip_source, processSubFolders, True, filesToProcess)
            Return True

        Catch ex As Exception
            LastException = ex
        Finally
            archive = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads the memory file in chunks of 1025 bytes, because the VB array bound 1024 is inclusive,
    ''' until Read returns 0. It then returns the collected bytes; MemoryStream.ToArray still works
    ''' after Close.
    ''' </summary>
    Private Function MemoryFileToByteArray(ByVal memfile As MemoryFile) As Byte()
        'Read Encrypted ZipFile from MemoryFile
        Dim blockArray(1024) As Byte
        Dim size As Integer
        Dim memStream As New MemoryStream

        Dim strm As Stream = memfile.OpenRead
        Do
            size = strm.Read(blockArray, 0, blockArray.Length)
            If size > 0 Then
                memStream.Write(blockArray, 0, size)
            End If
        Loop While size <> 0
        strm.Close()

        memStream.Close()
        Return memStream.ToArray
    End Function

    ''' <summary>
    ''' Creates an anonymous memory file and writes the whole array into it, so it can back a
    ''' ZipArchive.
    ''' </summary>
    Private Function ByteArrayToMemoryFile(ByVal byteArray() As Byte) As MemoryFile
        Dim memfile As New MemoryFile
        If memfile.Exists = False Then
            memfile.Create()
        End If

        Dim strm As Stream = memfile.OpenWrite(True)
        strm.Write(byteArray, 0, byteArray.Length)
        strm.Close()

        Return memfile
    End Function

    ''' <summary>
    ''' Zips a local folder into a memory file and reads the result back into an array, which is not
    ''' used afterwards.
    ''' </summary>
    Public Sub test()
        Dim path As New DiskFolder("c:\windows\fonts")

        Dim destFile As New MemoryFile("RAM_File", "fonts.zip")
        Dim archive As New ZipArchive(destFile)
        path.CopyFilesTo(archive, False, True)

        'Read ZipFile from MemoryFile
        Dim blockArray(1024) As Byte
        Dim size As Integer
        Dim memStream As New MemoryStream

        Dim strm As Stream = destFile.OpenRead
        Do
            size = strm.Read(blockArray, 0, blockArray.Length)
            If size > 0 Then
                memStream.Write(blockArray, 0, size)
            End If
        Loop While size <> 0
        strm.Close()

        Dim encryptedByteArray() As Byte = memStream.ToArray
        memStream.Close()

    End Sub

    ''' <summary>
    ''' Zips the staged content into a disk file with Deflate, spanning allowed. The erase flag is
    ''' reset first so that EraseRemovableMedia alone turns it on. When a removable drive is empty,
    ''' the user is prompted, but a refusal does not stop the method.
    ''' </summary>
    Function ZipToFile(ByVal filename As String, Optional ByVal password As String = Nothing, Optional ByVal comment As String = Nothing, Optional ByVal eraseRemovableMediaFirst As Boolean = True) As Boolean
        blnZipping = True
        _blnEraseRemovableMedia = False
        WaitUtilDiskIsInserted(filename)
        ' On a: or b:, a failed erase aborts before any archive is created.
        If eraseRemovableMediaFirst AndAlso EraseRemovableMedia(filename) = False Then Return False

        Dim archive As New ZipArchive(New DiskFile(filename))
        archive.DefaultCompressionMethod = Xceed.Compression.CompressionMethod.Deflated
        If password Is Nothing = False Then
            archive.DefaultEncryptionPassword = password
        End If
        archive.AllowSpanning = True
        Try
            If comment Is Nothing = False Then archive.Comment = comment
            ' Moving, rather than copying, empties the staging folder, so a second call would zip
            ' nothing more. GetZipFiles then records what the archive holds.
            _zip_source.MoveFilesTo(m_events, "", archive, True, True, "*")
            GetZipFiles(archive)
            If Not Me.ZipProgressEvent Is Nothing Then
                RaiseEvent ZipProgress(Me, New ZipProgressEventArgs(100))
            End If
            Return True

        Catch ex As Exception
            LastException = ex
        Finally
            archive = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds the archive into an anonymous MemoryFile, then returns its bytes through the ByRef
    ''' array. The method reports no final 100 percent, unlike ZipToFile.
    ''' </summary>
    Function ToByteArray(ByRef byteArray() As Byte, Optional ByVal password As String = Nothing, Optional ByVal comment As String = Nothing) As Boolean
        blnZipping = True
        Dim archive As ZipArchive
        Dim destFile As New MemoryFile
        archive = New ZipArchive(destFile)
        archive.DefaultCompressionMethod = Xceed.Compression.CompressionMethod.Deflated
        If password Is Nothing = False Then
            archive.DefaultEncryptionPassword = password
        End If
        archive.AllowSpanning = True
        Try
            _zip_source.MoveFilesTo(m_events, "", archive, True, True, "*")
            If comment Is Nothing = False Then archive.Comment = comment
            GetZipFiles(archive)

            byteArray = MemoryFileToByteArray(destFile)
            Return True

        Catch ex As Exception
            LastException = ex
        Finally
            archive = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing when the archive can't be opened. Appending through a StringBuilder turns a
    ''' missing comment into an empty string.
    ''' </summary>
    Function GetComment(ByVal filename As String) As String
        blnZipping = False
        Dim archive As ZipArchive = OpenArchive(filename)
        If archive Is Nothing Then Return Nothing

        Dim sb As New StringBuilder
        sb.Append(archive.Comment)
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Lists the staging folder recursively. After ZipToFile or ToByteArray have moved the files
    ''' away, it shows only what has been staged since. It also overwrites _zippedFiles.
    ''' </summary>
    Public ReadOnly Property ZippedItems() As ZipItemCollection
        Get
            If _zip_source Is Nothing Then Return Nothing

            _zippedFiles = _zip_source.GetFiles(True)
            Return New ZipItemCollection(_zippedFiles)
        End Get
    End Property

    Protected Function CreateZipDiskRequiredEventArgs(ByVal number As Integer, ByVal zipFile As String, ByVal reason As DiscRequiredReason) As ZipDiskRequiredEventArgs
        Return New ZipDiskRequiredEventArgs(number, zipFile, reason, False)
    End Function

    Protected Overridable Sub OnZipDiskRequired(ByVal value As ZipDiskRequiredEventArgs)
        'Raise event to ask for another disk
        RaiseEvent ZipDiskRequired(Me, value)
    End Sub

    ''' <summary>
    ''' Runs for any item that fails during copy or move.
    ''' </summary>
    Private Sub m_events_ItemException(ByVal sender As Object, ByVal e As Xceed.FileSystem.ItemExceptionEventArgs) Handles m_events.ItemException
        'If an exception has been cancelled to get another disk, but the user has canceled the disk request, then
        'the action is already ExceptionAction.CancelItem. In this case, the other ItemExceptionEventHandler
        'in the application should not be called and the processing of the current item should stop.
        If Aborted Then Exit Sub

        'If the exception is that the required or wrong disk is not inserted, then send a 
        'DiskRequiredEventArgs to the application using a ZipDiskRequiredEventDelegate
        '
        'This code is called when copying to a removable media that doesn't
        'have enough free space or to copy from a removable media the last file that doesn't
        'fit on the current disk.

        If TypeOf (e.Exception) Is InvalidZipStructureException And e.Action = Xceed.FileSystem.ItemExceptionAction.CancelItem Then

            ' Uses the disk number last recorded by the DiskRequired handler. If the user
            ' continues, the item is retried with the new disk.
            Dim EventArgs As ZipDiskRequiredEventArgs = CreateZipDiskRequiredEventArgs(expectedDiskNumber, "", DiscRequiredReason.WrongDiscInserted)
            OnZipDiskRequired(EventArgs)

            If EventArgs.Continue Then
                e.Action = Xceed.FileSystem.ItemExceptionAction.RetryItem
            End If

        Else
            ' Every other failure goes to the application's ZipItemException handlers. The action
            ' depends on the Cancel value they leave.
            Dim EventArgs As ZipItemExceptionEventArgs = New ZipItemExceptionEventArgs(e.Exception)
            RaiseEvent ZipItemException(Me, EventArgs)

            ' Cancel starts True, so the failed item is retried only when a handler sets it to False.
            If EventArgs.Cancel = False Then
                e.Action = Xceed.FileSystem.ItemExceptionAction.RetryItem ' retry extracting current item
            Else
                e.Action = Xceed.FileSystem.ItemExceptionAction.CancelItem
            End If

        End If

    End Sub
    ''' <summary>
    ''' The item name is sent relative to its root by removing the first occurrence of the root
    ''' path. For example, a root of R:\ and an item R:\docs\a.xml give docs\a.xml.
    ''' </summary>
    Private Sub m_events_ItemProgression(ByVal sender As Object, ByVal e As Xceed.FileSystem.ItemProgressionEventArgs) Handles m_events.ItemProgression
        If Me.ZipItemProgressEvent Is Nothing = False Then
            Dim itemName As String = Replace(e.CurrentItem.FullName, e.CurrentItem.RootFolder.FullName, "", , 1)
            RaiseEvent ZipItemProgress(Me, New ZipItemProgressEventArgs(itemName))
        End If

    End Sub
    Private Sub m_events_ByteProgression(ByVal sender As Object, ByVal e As Xceed.FileSystem.ByteProgressionEventArgs) Handles m_events.ByteProgression
        ' Reading progress maps to 0–31. For example, 50 percent gives CByte(15.5), which rounds
        ' to even, so 16.
        If Not Me.ZipProgressEvent Is Nothing Then RaiseEvent ZipProgress(Me, New ZipProgressEventArgs(CByte(e.AllFilesBytes.Percent * 0.31)))
    End Sub
    ''' <summary>
    ''' Records the requested disk number, then handles only two cases. While reading, it handles a
    ''' wrong disk (RetryCurrentItem). While writing, it handles a full disk.
    ''' </summary>
    Private Sub m_events_DiskRequired(ByVal sender As Object, ByVal e As Xceed.Zip.DiskRequiredEventArgs) Handles m_events.DiskRequired
        'This event occurs when trying to complete a file archive on a removable disk that
        'doesn't have enough free space or when trying to extract the last file from a removable 
        'disk when it doesn't fit on the current disk, or when the wrong disk is inserted in the drive.

        'Get the number of the disk requested.
        expectedDiskNumber = e.DiskNumber

        If blnZipping = False Then
            If e.Action = Xceed.Zip.DiskRequiredAction.RetryCurrentItem Then
                'Wrong disk is inserted.
                Dim EventArgs As ZipDiskRequiredEventArgs
                ' The same number as the archive's own disk means the last disk of the set is
                ' needed; any other number means an earlier disk.
                If lastDiskNumber = e.DiskNumber Then
                    EventArgs = CreateZipDiskRequiredEventArgs(e.DiskNumber, e.ZipFile.FullName, DiscRequiredReason.LastExistingDiscNeeded)
                Else
                    EventArgs = CreateZipDiskRequiredEventArgs(e.DiskNumber, e.ZipFile.FullName, DiscRequiredReason.OhterExistingDiscNeeded)
                End If
                ' The signature is taken before the prompt, so a medium still unchanged after the
                ' user answers counts as the same disk.
                previousDiskNameDateSize = e.ZipFile.FullName & "|" & e.ZipFile.LastWriteDateTime & "|" & e.ZipFile.Size()
                OnZipDiskRequired(EventArgs)
                If EventArgs.Continue Then
                    'If a different .zip file is inserted, get it.
                    If EventArgs.ZipFile.ToLower <> e.ZipFile.FullName.ToLower Then
                        ' The user may point to a zip file with another path; comparing in
                        ' lowercase ignores case-only differences.
                        e.ZipFile = New Xceed.FileSystem.DiskFile(EventArgs.ZipFile)
                    End If
                    If IsDifferentZipFile(e.ZipFile) Then
                        e.Action = Xceed.Zip.DiskRequiredAction.CloseCurrentZipFile
                    Else
                        ' Same medium still in the drive: the handler calls itself, which prompts
                        ' again until the disk changes or the user cancels. On cancel, the
                        ' library's action is left unchanged.
                        m_events_DiskRequired(Me, e)
                    End If
                Else
                    'Aborted with the cancel button.
                End If
            End If

        ElseIf e.Reason = Xceed.Zip.DiskRequiredReason.FullDisk Then

            'There is not enough space on the disk
            Dim EventArgs As ZipDiskRequiredEventArgs = CreateZipDiskRequiredEventArgs(e.DiskNumber, e.ZipFile.FullName, DiscRequiredReason.NewDiscNeeded)
            previousDiskNameDateSize = e.ZipFile.FullName & "|" & e.ZipFile.LastWriteDateTime & "|" & e.ZipFile.Size()
            OnZipDiskRequired(EventArgs)

            If EventArgs.Continue Then
                If IsDifferentZipFile(e.ZipFile) Then
                    ' New disks are wiped only when ZipToFile erased the first one.
                    If _blnEraseRemovableMedia And blnZipping Then
                        EraseRemovableMedia(e.ZipFile.FullName)
                    End If
                    e.Action = Xceed.Zip.DiskRequiredAction.CloseCurrentZipFile
                Else
                    m_events_DiskRequired(Me, e)
                End If
            Else
                'Aborted with the cancel button.
            End If

        End If
    End Sub
    ''' <summary>
    ''' Records the archive's entries. A read failure leaves the list as Nothing and does not fail
    ''' the zip.
    ''' </summary>
    Private Sub GetZipFiles(ByVal archive As Xceed.Zip.ZipArchive)
        'Function to get the active archive from file system
        Try
            _zippedFiles = archive.GetFiles(True)
        Catch ex As Exception
            _zippedFiles = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Returns Nothing when the disk prompt is refused. If opening throws and the name ends in zip,
    ''' for example a:\data.zip, the user is asked for the disk and the call repeats with the file
    ''' name they return. Other failures are stored in LastException.
    ''' </summary>
    Private Function OpenArchive(ByVal filename As String) As ZipArchive
        Dim retVal As ZipArchive

        Try
            If WaitUtilDiskIsInserted(filename) Then
                retVal = New ZipArchive(New DiskFile(filename))
            End If
        Catch ex As Exception
            If Not filename Is Nothing AndAlso filename.Substring(filename.Length - 3).ToLower = "zip" Then
                'The current disk in the drive is a floppy and this is not the .zip file
                'expected. Find how many disks are selected to extract this file and request
                'the user to insert the first disk.
                Dim EventArgs As ZipDiskRequiredEventArgs = CreateZipDiskRequiredEventArgs(0, filename, DiscRequiredReason.LastExistingDiscNeeded)
                OnZipDiskRequired(EventArgs)
                If EventArgs.Continue Then
                    filename = EventArgs.ZipFile
                    retVal = OpenArchive(filename)
                End If
            Else
                LastException = ex
            End If
        End Try
        Return retVal
    End Function

    Private Function IsDifferentZipFile(ByVal f As AbstractFile) As Boolean
        Try
            ' A disk is identified by path, last write time and size joined with "|". An unchanged
            ' signature means the same medium is still in the drive. A changed one is stored, so
            ' the next disk is compared against it. A file that can't be read, such as an archive
            ' not yet written on a new disk, means another medium.
            If previousDiskNameDateSize = f.FullName & "|" & f.LastWriteDateTime & "|" & f.Size Then
                Return False
            Else
                previousDiskNameDateSize = f.FullName & "|" & f.LastWriteDateTime & "|" & f.Size
                Return True
            End If

        Catch
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Applies only to names that start with a: or b:. It keeps raising disk requests while
    ''' FileIO.Exists reports the drive root as absent, and returns False as soon as a handler
    ''' declines. Other drives return True at once.
    ''' </summary>
    Public Function WaitUtilDiskIsInserted(ByVal filename As String) As Boolean
        Dim [Continue] As Boolean = True 'by default
        If filename.Substring(0, 2).ToLower = "a:" Or filename.Substring(0, 2).ToLower = "b:" Then
            'Removable Media Selected
            While FileIO.Exists(filename.Substring(0, 2), FileIO.TypeEnum.Directory) = False
                Dim EventArgs As ZipDiskRequiredEventArgs
                If blnZipping Then
                    ' When writing, the request asks for a new first disk. When reading, it asks
                    ' for the last existing disk, numbered 0.
                    EventArgs = New ZipDiskRequiredEventArgs(1, filename, DiscRequiredReason.NewDiscNeeded, True)
                Else
                    EventArgs = New ZipDiskRequiredEventArgs(0, filename, DiscRequiredReason.LastExistingDiscNeeded, True)
                End If
                Me.OnZipDiskRequired(EventArgs)
                If EventArgs.Continue = False Then
                    Return False
                End If
            End While
        End If
        Return True
    End Function

    ''' <summary>
    ''' When not zipping, it does nothing and returns True. Otherwise it sets the flag that makes
    ''' later full-disk prompts wipe each new disk too. Only top-level files on a: or b: are
    ''' deleted, after clearing attributes so read-only files can be removed. On an exception it
    ''' returns False.
    ''' </summary>
    Private Function EraseRemovableMedia(ByVal filename As String) As Boolean
        If blnZipping = False Then Return True
        Try
            _blnEraseRemovableMedia = True
            If filename.Substring(0, 2).ToLower = "a:" Or filename.Substring(0, 2).ToLower = "b:" Then
                Dim removableMedia As New DirectoryInfo(filename.Substring(0, 2))
                Dim mediaFiles() As FileInfo = removableMedia.GetFiles("*.*")
                For Each mediaFile As FileInfo In mediaFiles
                    mediaFile.Attributes = FileAttributes.Normal
                    mediaFile.Delete()
                Next
            End If
            Return True

        Catch ex As Exception
            LastException = ex
        End Try

    End Function

    Private Sub m_events_BuildingZipByteProgression(ByVal sender As Object, ByVal e As Xceed.FileSystem.ByteProgressionEventArgs) Handles m_events.BuildingZipByteProgression
        ' Building progress maps to 69–99. For example, 50 percent gives 69 + 15 = 84.
        If Not Me.ZipProgressEvent Is Nothing Then RaiseEvent ZipProgress(Me, New ZipProgressEventArgs(CByte(69 + CByte(e.AllFilesBytes.Percent * 0.3))))
    End Sub

    Private Sub m_events_ScanningFolder(ByVal sender As Object, ByVal e As Xceed.FileSystem.ScanningFolderEventArgs) Handles m_events.ScanningFolder
    End Sub

    Private Sub m_events_BuildingZipItemProgression(ByVal sender As Object, ByVal e As Xceed.FileSystem.ItemProgressionEventArgs) Handles m_events.BuildingZipItemProgression
        If Me.ZipItemProgressEvent Is Nothing = False Then
            Dim itemName As String = Replace(e.CurrentItem.FullName, e.CurrentItem.RootFolder.FullName, "", , 1)
            RaiseEvent ZipItemProgress(Me, New ZipItemProgressEventArgs(itemName))
        End If
    End Sub

    Private Sub m_events_ReadingZipItemProgression(ByVal sender As Object, ByVal e As Xceed.FileSystem.ItemProgressionEventArgs) Handles m_events.ReadingZipItemProgression
        ' Reports 99 once all staged items have been read during zipping, leaving 100 to
        ' ZipToFile.
        If blnZipping And e.AllItems.Percent = 100 AndAlso Me.ZipProgressEvent Is Nothing = False Then
            RaiseEvent ZipProgress(Me, New ZipProgressEventArgs(99))
        End If
    End Sub
End Class
End Namespace
