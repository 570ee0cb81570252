' Stand-in for Xceed's file system classes (Xceed.FileSystem), which no package registry serves.
' Only the members this project calls are here: files and folders in memory or on disk, copying
' and moving files between them with filters, and the progress and error events of a copy.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace FileSystem

    Public MustInherit Class AbstractFile
        Public MustOverride ReadOnly Property FullName As String
        Public MustOverride ReadOnly Property RootFolder As AbstractFolder
        Public MustOverride ReadOnly Property Exists As Boolean
        Public MustOverride ReadOnly Property Size As Long
        Public MustOverride ReadOnly Property LastWriteDateTime As Date
        Public MustOverride Sub Create()
        Public MustOverride Function OpenRead() As Stream
        Public MustOverride Function OpenWrite(ByVal overwrite As Boolean) As Stream
        Friend MustOverride Sub Delete()

        Public ReadOnly Property Name As String
            Get
                Return FullName.Substring(FullName.LastIndexOfAny({"\"c, "/"c}) + 1)
            End Get
        End Property

        Friend Function ReadAllBytes() As Byte()
            Using s As Stream = OpenRead(), ms As New MemoryStream()
                s.CopyTo(ms)
                Return ms.ToArray()
            End Using
        End Function
    End Class

    Public MustInherit Class AbstractFolder
        Public MustOverride ReadOnly Property FullName As String
        Public MustOverride ReadOnly Property Exists As Boolean
        Public MustOverride Sub Create()
        Public MustOverride Function GetFolder(ByVal name As String) As AbstractFolder
        Public MustOverride Function GetFile(ByVal name As String) As AbstractFile
        Public MustOverride Function GetFiles(ByVal recursive As Boolean) As AbstractFile()

        Public Sub CopyFilesTo(ByVal destination As AbstractFolder, ByVal recursive As Boolean, ByVal replaceExistingFiles As Boolean, Optional ByVal filesToProcess As String = "*")
            Transfer(Nothing, destination, recursive, replaceExistingFiles, filesToProcess, False)
        End Sub

        ''' <summary>
        ''' The userData argument is ignored in this stub and reaches no event, unlike Xceed, whose
        ''' CopyFilesTo hands it to each event handler through the event arguments.
        ''' </summary>
        Public Sub CopyFilesTo(ByVal events As FileSystemEvents, ByVal userData As Object, ByVal destination As AbstractFolder, ByVal recursive As Boolean, ByVal replaceExistingFiles As Boolean, ByVal filesToProcess As String)
            Transfer(events, destination, recursive, replaceExistingFiles, filesToProcess, False)
        End Sub

        ''' <summary>
        ''' The userData argument is ignored here as well, unlike Xceed, whose MoveFilesTo passes it
        ''' on to the handlers in the event arguments.
        ''' </summary>
        Public Sub MoveFilesTo(ByVal events As FileSystemEvents, ByVal userData As Object, ByVal destination As AbstractFolder, ByVal recursive As Boolean, ByVal replaceExistingFiles As Boolean, ByVal filesToProcess As String)
            Transfer(events, destination, recursive, replaceExistingFiles, filesToProcess, True)
        End Sub

        ''' <summary>
        ''' Reads every file that matches filesToProcess ("*", wildcards, a name or a path, several
        ''' joined by "|"), raising the progress events, and hands them to the destination under
        ''' their path relative to this folder. A file that cannot be read raises ItemException and
        ''' is retried or skipped as the handler's Action says; without events the error is thrown.
        ''' A name without wildcards that matches nothing is an error.
        ''' </summary>
        Private Sub Transfer(ByVal events As FileSystemEvents, ByVal destination As AbstractFolder, ByVal recursive As Boolean, ByVal replaceExistingFiles As Boolean, ByVal filesToProcess As String, ByVal move As Boolean)
            If events IsNot Nothing Then events.OnScanningFolder(Me)
            Dim files As New List(Of AbstractFile)
            Dim all As AbstractFile() = GetFiles(recursive)
            For Each pattern As String In filesToProcess.Split("|"c)
                Dim namePart As String = pattern.Trim().Substring(pattern.Trim().LastIndexOfAny({"\"c, "/"c}) + 1)
                Dim re As New Regex("^" & Regex.Escape(namePart).Replace("\*", ".*").Replace("\?", ".") & "$", RegexOptions.IgnoreCase)
                Dim found As Boolean = False
                For Each f As AbstractFile In all
                    If re.IsMatch(f.Name) Then
                        found = True
                        If Not files.Contains(f) Then files.Add(f)
                    End If
                Next
                If Not found AndAlso namePart.IndexOfAny({"*"c, "?"c}) < 0 Then
                    Throw New FileNotFoundException("File not found: " & pattern, pattern)
                End If
            Next

            Dim totalBytes As Long = 0
            For Each f As AbstractFile In files
                totalBytes += f.Size
            Next
            Dim doneBytes As Long = 0
            Dim items As New List(Of KeyValuePair(Of String, Byte()))
            Dim done As New List(Of AbstractFile)
            For i As Integer = 0 To files.Count - 1
                Dim f As AbstractFile = files(i)
                If events IsNot Nothing Then events.OnItemProgression(f, i, files.Count)
                Dim data As Byte() = Nothing
                Do
                    Try
                        data = f.ReadAllBytes()
                        Exit Do
                    Catch ex As Exception
                        If events Is Nothing Then Throw
                        If events.OnItemException(f, ex) <> ItemExceptionAction.RetryItem Then Exit Do
                    End Try
                Loop
                If data IsNot Nothing Then
                    Dim relative As String = f.FullName.Substring(FullName.Length).TrimStart("\"c, "/"c).Replace("/"c, "\"c)
                    items.Add(New KeyValuePair(Of String, Byte())(relative, data))
                    done.Add(f)
                    doneBytes += data.Length
                    If events IsNot Nothing Then events.OnByteProgression(doneBytes, totalBytes)
                End If
            Next

            destination.Receive(items, events, replaceExistingFiles)
            If move Then
                For Each f As AbstractFile In done
                    f.Delete()
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes the files handed on by a copy or move, each under its relative path ("\"
        ''' separated) below this folder.
        ''' </summary>
        Friend Overridable Sub Receive(ByVal items As List(Of KeyValuePair(Of String, Byte())), ByVal events As FileSystemEvents, ByVal replaceExistingFiles As Boolean)
            For Each item As KeyValuePair(Of String, Byte()) In items
                Dim target As AbstractFile = GetFile(item.Key)
                If target.Exists AndAlso Not replaceExistingFiles Then Continue For
                Using s As Stream = target.OpenWrite(True)
                    s.Write(item.Value, 0, item.Value.Length)
                End Using
            Next
        End Sub
    End Class

#Region "In memory"

    ''' <summary>
    ''' One drive in memory: files by their "\" separated path, and the folders made on it.
    ''' </summary>
    Friend Class MemoryDrive
        Private Shared ReadOnly _named As New Dictionary(Of String, MemoryDrive)
        Private Shared _count As Integer

        Friend ReadOnly Name As String
        Friend ReadOnly Files As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly WriteTimes As New Dictionary(Of String, Date)(StringComparer.OrdinalIgnoreCase)
        Friend ReadOnly Folders As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Private Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Friend Shared Function CreateNew() As MemoryDrive
            SyncLock _named
                _count += 1
                Return New MemoryDrive("RAM" & _count)
            End SyncLock
        End Function

        ''' <summary>The same name gives the same drive, for as long as the process runs.</summary>
        Friend Shared Function GetNamed(ByVal name As String) As MemoryDrive
            SyncLock _named
                If Not _named.ContainsKey(name) Then _named(name) = New MemoryDrive(name)
                Return _named(name)
            End SyncLock
        End Function

        Friend Function FullName(ByVal path As String) As String
            Return Name & ":\" & path
        End Function

        Friend Sub CreateFolder(ByVal path As String)
            Do While path.Length > 0
                Folders.Add(path)
                path = ParentOf(path)
            Loop
        End Sub

        Friend Shared Function Combine(ByVal path As String, ByVal name As String) As String
            name = name.Replace("/"c, "\"c).Trim("\"c)
            Return If(path.Length = 0, name, path & "\" & name)
        End Function

        Friend Shared Function ParentOf(ByVal path As String) As String
            Dim i As Integer = path.LastIndexOf("\"c)
            Return If(i < 0, "", path.Substring(0, i))
        End Function
    End Class

    Public Class MemoryFolder
        Inherits AbstractFolder

        Private ReadOnly _drive As MemoryDrive
        Private ReadOnly _path As String

        ''' <summary>The root of a new, empty drive in memory.</summary>
        Public Sub New()
            Me.New(MemoryDrive.CreateNew(), "")
        End Sub

        Friend Sub New(ByVal drive As MemoryDrive, ByVal path As String)
            _drive = drive
            _path = path
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return _drive.FullName(_path)
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return _path.Length = 0 OrElse _drive.Folders.Contains(_path)
            End Get
        End Property

        Public Overrides Sub Create()
            _drive.CreateFolder(_path)
        End Sub

        Public Overrides Function GetFolder(ByVal name As String) As AbstractFolder
            Return New MemoryFolder(_drive, MemoryDrive.Combine(_path, name))
        End Function

        Public Overrides Function GetFile(ByVal name As String) As AbstractFile
            Return New MemoryFile(_drive, MemoryDrive.Combine(_path, name))
        End Function

        Public Overrides Function GetFiles(ByVal recursive As Boolean) As AbstractFile()
            Dim prefix As String = If(_path.Length = 0, "", _path & "\")
            Dim result As New List(Of AbstractFile)
            For Each path As String In _drive.Files.Keys
                If path.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) AndAlso
                   (recursive OrElse path.IndexOf("\"c, prefix.Length) < 0) Then
                    result.Add(New MemoryFile(_drive, path))
                End If
            Next
            Return result.ToArray()
        End Function
    End Class

    Public Class MemoryFile
        Inherits AbstractFile

        Private ReadOnly _drive As MemoryDrive
        Private ReadOnly _path As String

        ''' <summary>A file on a new drive of its own.</summary>
        Public Sub New()
            Me.New(MemoryDrive.CreateNew(), "file")
        End Sub

        ''' <summary>A file at the root of the memory drive named rootName.</summary>
        Public Sub New(ByVal rootName As String, ByVal fileName As String)
            Me.New(MemoryDrive.GetNamed(rootName), MemoryDrive.Combine("", fileName))
        End Sub

        Friend Sub New(ByVal drive As MemoryDrive, ByVal path As String)
            _drive = drive
            _path = path
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return _drive.FullName(_path)
            End Get
        End Property

        Public Overrides ReadOnly Property RootFolder As AbstractFolder
            Get
                Return New MemoryFolder(_drive, "")
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return _drive.Files.ContainsKey(_path)
            End Get
        End Property

        Public Overrides ReadOnly Property Size As Long
            Get
                Return _drive.Files(_path).Length
            End Get
        End Property

        Public Overrides ReadOnly Property LastWriteDateTime As Date
            Get
                Return _drive.WriteTimes(_path)
            End Get
        End Property

        Public Overrides Sub Create()
            Store(New Byte() {})
        End Sub

        Public Overrides Function OpenRead() As Stream
            Return New MemoryStream(_drive.Files(_path), False)
        End Function

        Public Overrides Function OpenWrite(ByVal overwrite As Boolean) As Stream
            If Not overwrite AndAlso Exists AndAlso Size > 0 Then Throw New IOException("File already exists: " & FullName)
            Return New StoringStream(Me)
        End Function

        Friend Overrides Sub Delete()
            _drive.Files.Remove(_path)
            _drive.WriteTimes.Remove(_path)
        End Sub

        Private Sub Store(ByVal data As Byte())
            _drive.CreateFolder(MemoryDrive.ParentOf(_path))
            _drive.Files(_path) = data
            _drive.WriteTimes(_path) = Date.Now
        End Sub

        ''' <summary>Keeps what was written as the file's content when it is closed.</summary>
        Private Class StoringStream
            Inherits MemoryStream
            Private ReadOnly _file As MemoryFile

            Public Sub New(ByVal file As MemoryFile)
                _file = file
            End Sub

            Protected Overrides Sub Dispose(ByVal disposing As Boolean)
                If disposing AndAlso CanWrite Then _file.Store(ToArray())
                MyBase.Dispose(disposing)
            End Sub
        End Class
    End Class

#End Region

#Region "On disk"

    Public Class DiskFolder
        Inherits AbstractFolder

        Private ReadOnly _path As String

        Public Sub New(ByVal path As String)
            _path = IO.Path.GetFullPath(path)
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return _path
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return Directory.Exists(_path)
            End Get
        End Property

        Public Overrides Sub Create()
            Directory.CreateDirectory(_path)
        End Sub

        Public Overrides Function GetFolder(ByVal name As String) As AbstractFolder
            Return New DiskFolder(Path.Combine(_path, name.Replace("\"c, Path.DirectorySeparatorChar)))
        End Function

        Public Overrides Function GetFile(ByVal name As String) As AbstractFile
            Return New DiskFile(Path.Combine(_path, name.Replace("\"c, Path.DirectorySeparatorChar)))
        End Function

        Public Overrides Function GetFiles(ByVal recursive As Boolean) As AbstractFile()
            Return Array.ConvertAll(Directory.GetFiles(_path, "*", If(recursive, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)),
                                    Function(f) CType(New DiskFile(f), AbstractFile))
        End Function
    End Class

    Public Class DiskFile
        Inherits AbstractFile

        Private ReadOnly _path As String

        Public Sub New(ByVal path As String)
            _path = IO.Path.GetFullPath(path)
        End Sub

        Public Overrides ReadOnly Property FullName As String
            Get
                Return _path
            End Get
        End Property

        Public Overrides ReadOnly Property RootFolder As AbstractFolder
            Get
                Return New DiskFolder(Path.GetPathRoot(_path))
            End Get
        End Property

        Public Overrides ReadOnly Property Exists As Boolean
            Get
                Return File.Exists(_path)
            End Get
        End Property

        Public Overrides ReadOnly Property Size As Long
            Get
                Return New FileInfo(_path).Length
            End Get
        End Property

        Public Overrides ReadOnly Property LastWriteDateTime As Date
            Get
                Return File.GetLastWriteTime(_path)
            End Get
        End Property

        Public Overrides Sub Create()
            OpenWrite(True).Close()
        End Sub

        Public Overrides Function OpenRead() As Stream
            Return File.OpenRead(_path)
        End Function

        Public Overrides Function OpenWrite(ByVal overwrite As Boolean) As Stream
            Directory.CreateDirectory(Path.GetDirectoryName(_path))
            Return New FileStream(_path, If(overwrite, FileMode.Create, FileMode.CreateNew))
        End Function

        Friend Overrides Sub Delete()
            File.Delete(_path)
        End Sub
    End Class

#End Region

#Region "Events"

    Public Enum ItemExceptionAction
        CancelItem
        RetryItem
    End Enum

    ''' <summary>How far a copy has come, in percent.</summary>
    Public Class ProgressionInfo
        Friend Sub New(ByVal done As Long, ByVal total As Long)
            Percent = CByte(If(total <= 0, 100, Math.Min(100, done * 100 \ total)))
        End Sub

        Public ReadOnly Property Percent As Byte
    End Class

    Public Class ItemProgressionEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal currentItem As AbstractFile, ByVal allItems As ProgressionInfo)
            Me.CurrentItem = currentItem
            Me.AllItems = allItems
        End Sub

        Public ReadOnly Property CurrentItem As AbstractFile
        Public ReadOnly Property AllItems As ProgressionInfo
    End Class

    Public Class ByteProgressionEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal allFilesBytes As ProgressionInfo)
            Me.AllFilesBytes = allFilesBytes
        End Sub

        Public ReadOnly Property AllFilesBytes As ProgressionInfo
    End Class

    Public Class ItemExceptionEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal exception As Exception)
            Me.Exception = exception
        End Sub

        Public ReadOnly Property Exception As Exception

        ''' <summary>What the copy does with the item: skip it (the default) or try it again.</summary>
        Public Property Action As ItemExceptionAction = ItemExceptionAction.CancelItem
    End Class

    Public Class ScanningFolderEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' The events of a copy or move; pass it to CopyFilesTo or MoveFilesTo to receive them.
    ''' </summary>
    Public Class FileSystemEvents
        Public Event ScanningFolder(ByVal sender As Object, ByVal e As ScanningFolderEventArgs)
        Public Event ItemProgression(ByVal sender As Object, ByVal e As ItemProgressionEventArgs)
        Public Event ByteProgression(ByVal sender As Object, ByVal e As ByteProgressionEventArgs)
        Public Event ItemException(ByVal sender As Object, ByVal e As ItemExceptionEventArgs)

        Friend Sub OnScanningFolder(ByVal folder As AbstractFolder)
            RaiseEvent ScanningFolder(folder, New ScanningFolderEventArgs())
        End Sub

        Friend Sub OnItemProgression(ByVal item As AbstractFile, ByVal index As Integer, ByVal count As Integer)
            RaiseEvent ItemProgression(Me, New ItemProgressionEventArgs(item, New ProgressionInfo(index + 1, count)))
        End Sub

        Friend Sub OnByteProgression(ByVal done As Long, ByVal total As Long)
            RaiseEvent ByteProgression(Me, New ByteProgressionEventArgs(New ProgressionInfo(done, total)))
        End Sub

        Friend Function OnItemException(ByVal item As AbstractFile, ByVal ex As Exception) As ItemExceptionAction
            Dim e As New ItemExceptionEventArgs(ex)
            RaiseEvent ItemException(item, e)
            Return e.Action
        End Function
    End Class

#End Region

End Namespace
