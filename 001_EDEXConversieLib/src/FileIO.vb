' Wraps common file and directory operations in shared functions that report failure by returning
' False instead of throwing. Every catch stores the exception in the shared m_ex, readable through
' Exception and ErrorMessage. It rethrows only when the shared m_RaiseExceptions flag is set, and
' that flag is False until an instance is constructed. The constructors and DoNotRaiseExceptions
' change the flag for all callers at once.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.IO

Public Class FileIO

#Region "Class variables"
    ''' <summary>
    ''' Holds the last error seen by any function. Exists and CanWrite replace it with a new
    ''' Exception at the start of each call, so afterwards it no longer holds an older error.
    ''' </summary>
    Private Shared m_ex As Exception
    Private Shared m_RaiseExceptions As Boolean
#End Region

#Region "Class properties"

    Public Shared ReadOnly Property [Exception]() As System.Exception
        Get
            Return m_ex
        End Get
    End Property

    ''' <summary>
    ''' This instance property sets a shared flag, so setting it on one instance changes the
    ''' behaviour of every call.
    ''' </summary>
    Public Property DoNotRaiseExceptions() As Boolean
        Get
            Return Not m_RaiseExceptions
        End Get
        Set(ByVal Value As Boolean)
            m_RaiseExceptions = Not Value
        End Set
    End Property

#End Region

#Region "Shared functions"

    Public Shared Function ReadFile(ByVal FileName As String, ByRef Value As String) As Boolean
        Return ReadFile(FileName, Value, Nothing)
    End Function

    ''' <summary>
    ''' With a Nothing encoding, StreamReader uses UTF-8 or whatever encoding a byte order mark at
    ''' the start of the file shows.
    ''' </summary>
    Public Shared Function ReadFile(ByVal FileName As String, ByRef Value As String, ByVal Encoding As System.Text.Encoding) As Boolean
        Try
            Dim m_readStream As StreamReader
            If Encoding Is Nothing Then
                m_readStream = New StreamReader(FileName)
            Else
                m_readStream = New StreamReader(FileName, Encoding)
            End If

            Try
                Value = m_readStream.ReadToEnd()
                ' When exceptions are off, a failure falls through to the end of the function,
                ' which returns False, its default, and leaves Value unchanged.
                Return True
            Catch ex As Exception
                m_ex = ex
                If m_RaiseExceptions Then Throw ex
            Finally
                If m_readStream IsNot Nothing Then
                    m_readStream.Close()
                End If
            End Try
        Catch ex As Exception
            m_ex = ex
            If m_RaiseExceptions Then Throw ex
        End Try
    End Function

    Public Shared Function ReadFile(ByVal FileName As String, ByRef Value As Stream) As Boolean
        Return ReadFile(FileName, Value, Nothing)
    End Function

    ''' <summary>
    ''' Opens the file and returns the reader's underlying stream without closing anything, so the
    ''' caller owns the open stream and must close it. Reading from that stream yields raw bytes
    ''' whatever Encoding is given.
    ''' </summary>
    Public Shared Function ReadFile(ByVal FileName As String, ByRef Value As Stream, ByVal Encoding As System.Text.Encoding) As Boolean
        Try
            Dim m_readStream As StreamReader
            If Encoding Is Nothing Then
                m_readStream = New StreamReader(FileName)
            Else
                m_readStream = New StreamReader(FileName, Encoding)
            End If

            Try
                Value = m_readStream.BaseStream
                Return True
            Catch ex As Exception
                m_ex = ex
                If m_RaiseExceptions Then Throw ex
            Finally
            End Try
        Catch ex As Exception
            m_ex = ex
            If m_RaiseExceptions Then Throw ex
        End Try
    End Function

    Public Shared Function WriteFile(ByVal FileName As String, _
                                     ByVal Value As Stream, _
                                     Optional ByVal Append As Boolean = False, _
                                     Optional ByVal Encoding As System.Text.Encoding = Nothing _
    ) As Boolean
        Try
            ' Append False overwrites an existing file. A Nothing encoding uses StreamWriter's
            ' default of UTF-8 without a byte order mark.
            Dim m_writeStream As StreamWriter = If(Encoding Is Nothing, New StreamWriter(FileName, Append), New StreamWriter(FileName, Append, Encoding))
            Try
                If Value IsNot Nothing Then
                    ' The writer is flushed before raw bytes go to its base stream, so anything it
                    ' has buffered lands ahead of them. A Nothing Value writes nothing but still
                    ' creates or truncates the file and returns True.
                    m_writeStream.Flush()
                    Value.CopyTo(m_writeStream.BaseStream)
                End If
                Return True
            Catch ex As Exception
                m_ex = ex
                If m_RaiseExceptions Then Throw ex
            Finally
                If m_writeStream IsNot Nothing Then
                    m_writeStream.Close()
                End If
            End Try
        Catch ex As Exception
            m_ex = ex
            If m_RaiseExceptions Then Throw ex
        End Try
    End Function

    Public Shared Function WriteFile(ByVal FileName As String, _
                                     ByVal Value As String, _
                                     Optional ByVal Append As Boolean = False, _
                                     Optional ByVal Encoding As System.Text.Encoding = Nothing _
    ) As Boolean
        Try
            Dim m_writeStream As StreamWriter = If(Encoding Is Nothing, New StreamWriter(FileName, Append), New StreamWriter(FileName, Append, Encoding))
            Try
                ' A Nothing Value writes nothing, so the file is left empty unless Append is set.
                m_writeStream.Write(Value)
                Return True
            Catch ex As Exception
                m_ex = ex
                If m_RaiseExceptions Then Throw ex
            Finally
                If m_writeStream IsNot Nothing Then
                    m_writeStream.Close()
                End If
            End Try
        Catch ex As Exception
            m_ex = ex
            If m_RaiseExceptions Then Throw ex
        End Try
    End Function

#Region "Errors"

    ''' <summary>
    ''' Returns an empty string when no error has been recorded.
    ''' </summary>
    Public Shared Function ErrorMessage() As String
        Return If(m_ex Is Nothing, "", m_ex.Message)
    End Function

#End Region

#Region "Filenames"

    ''' <summary>
    ''' Returns True when no exception occurs while building a DirectoryInfo for the path and, if no
    ''' directory exists there, a FileInfo that is then queried. The path itself need not exist.
    ''' </summary>
    Public Shared Function IsValidName(ByVal FileNameorPath As String) As Boolean

        Dim fDirectoryInfo As IO.DirectoryInfo = Nothing
        Dim fFileInfo As IO.FileInfo = Nothing
        Dim Dummy As Boolean
        Try
            fDirectoryInfo = New IO.DirectoryInfo(FileNameorPath)
            If Not fDirectoryInfo.Exists Then
                fFileInfo = New IO.FileInfo(FileNameorPath)
                ' Dummy only forces the Exists query, so a path that fails at this step is also
                ' rejected.
                Dummy = fFileInfo.Exists
            End If
            Return True
        Catch ex As Exception
            m_ex = ex
            If m_RaiseExceptions Then Throw ex
        Finally
            fFileInfo = Nothing
            fDirectoryInfo = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns True only when an entry of the chosen kind exists; a missing path or an error gives
    ''' False. With Type File, an existing directory of that name also gives False.
    ''' </summary>
    Public Shared Function Exists(ByVal FileNameorPath As String, Optional ByVal Type As TypeEnum = TypeEnum.File) As Boolean
        m_ex = New Exception
        If Type = TypeEnum.File Then
            Dim fFileInfo As IO.FileInfo = Nothing
            Try
                fFileInfo = New IO.FileInfo(FileNameorPath)
                If fFileInfo.Exists Then
                    Return True

                End If
            Catch ex As Exception
                m_ex = ex
                If m_RaiseExceptions Then Throw ex
            Finally
                fFileInfo = Nothing
            End Try
        Else
            Dim fDirectoryInfo As IO.DirectoryInfo = Nothing
            Try
                fDirectoryInfo = New IO.DirectoryInfo(FileNameorPath)
                If fDirectoryInfo.Exists Then
                    Return True
                End If
            Catch ex As Exception
                m_ex = ex
                If m_RaiseExceptions Then Throw ex
            Finally
                fDirectoryInfo = Nothing
            End Try
        End If
        Return False
    End Function

    Public Shared Function CanCreate(ByVal FileNameorPath As String, Optional ByVal Type As TypeEnum = TypeEnum.File) As Boolean
        Return CanWrite(FileNameorPath, Type)
    End Function

    Public Shared Function CanWrite(ByVal FileNameorPath As String, Optional ByVal Type As TypeEnum = TypeEnum.File) As Boolean
        m_ex = New Exception
        If Type = TypeEnum.File Then
            Dim fFileInfo As IO.FileInfo = Nothing
            Dim fFileStream As IO.FileStream = Nothing
            Try

                fFileInfo = New IO.FileInfo(FileNameorPath)
                ' A file that is missing before the probe is removed after it; an existing file
                ' is kept.
                Dim bDelete As Boolean = Not fFileInfo.Exists
                ' OpenOrCreate creates a missing file, which is why bDelete had to be captured
                ' before this line.
                fFileStream = New IO.FileStream(FileNameorPath, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
                If fFileStream.CanWrite Then
                    fFileStream.Close()
                    If bDelete Then fFileInfo.Delete()
                    Return True
                End If
            Catch ex As Exception
                m_ex = ex
                If m_RaiseExceptions Then Throw ex
            Finally
                If fFileStream IsNot Nothing Then
                    fFileStream.Close()
                    fFileStream = Nothing
                End If
                If fFileStream IsNot Nothing Then fFileInfo = Nothing
            End Try
        Else
            Dim fDirectoryInfo As IO.DirectoryInfo = Nothing
            Try
                fDirectoryInfo = New IO.DirectoryInfo(FileNameorPath)
                If fDirectoryInfo.Exists Then
                    ' A directory with the ReadOnly attribute leaves the Try here and reaches the
                    ' Return False below.
                    If (fDirectoryInfo.Attributes And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then Exit Try
                    Return True
                Else
                    ' A missing directory is probed by creating it and then deleting it again,
                    ' with every missing parent that the probe created.
                    Dim created As IO.DirectoryInfo = fDirectoryInfo
                    ' Walks up to the highest missing ancestor. If C:\a exists and C:\a\b\c is
                    ' requested, created ends at C:\a\b; CreateDirectory makes b and c, and the
                    ' recursive delete of C:\a\b removes both.
                    Do While created.Parent IsNot Nothing AndAlso Not created.Parent.Exists
                        created = created.Parent
                    Loop
                    IO.Directory.CreateDirectory(FileNameorPath)
                    If IO.Directory.Exists(created.FullName) Then IO.Directory.Delete(created.FullName, True)
                    Return True
                End If
            Catch ex As Exception
                m_ex = ex
                If m_RaiseExceptions Then Throw ex
            Finally
                If fDirectoryInfo IsNot Nothing Then fDirectoryInfo = Nothing
            End Try
        End If
        Return False
    End Function

#End Region

#End Region

#Region "Nested types"

    Public Enum TypeEnum
        File = 0
        Directory = 1
    End Enum

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The parameterless constructor turns rethrowing on for every caller, because the flag is
    ''' shared.
    ''' </summary>
    Public Sub New()
        m_RaiseExceptions = True
    End Sub

    Public Sub New(ByVal RaiseExceptions As Boolean)
        m_RaiseExceptions = RaiseExceptions
    End Sub

#End Region

End Class
