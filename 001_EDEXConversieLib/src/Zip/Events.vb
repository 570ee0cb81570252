' Defines the event-handler delegates and event-argument classes that zip operations use to report
' overall progress, per-item progress, per-item exceptions and requests for another disk of a
' spanned archive. Each argument class carries an optional UserData object that a handler can read
' and replace. Two classes also carry a writable flag that a handler can change:
' ZipDiskRequiredEventArgs has Continue, and ZipItemExceptionEventArgs has Cancel. The other
' values are fixed by the constructor and are read-only.
Namespace Zip
    Public Delegate Sub ZipDiskRequiredEventHandler(ByVal sender As Object, ByVal e As ZipDiskRequiredEventArgs)
    Public Delegate Sub ZipItemExceptionEventHandler(ByVal sender As Object, ByVal e As ZipItemExceptionEventArgs)
    Public Delegate Sub ZipItemProgressEventHandler(ByVal sender As Object, ByVal e As ZipItemProgressEventArgs)
    Public Delegate Sub ZipProgressEventHandler(ByVal sender As Object, ByVal e As ZipProgressEventArgs)

    ''' <summary>
    ''' Each reason has an explicit integer value from 0 to 3, so its numeric meaning stays the same
    ''' when it is stored or compared as an Integer.
    ''' </summary>
    Public Enum DiscRequiredReason As Integer
        NewDiscNeeded = 0
        WrongDiscInserted = 1
        LastExistingDiscNeeded = 2
        OhterExistingDiscNeeded = 3
    End Enum

    Public NotInheritable Class ZipProgressEventArgs
        Inherits System.EventArgs

        ''' <summary>
        ''' Because the field is a Byte, the value can range from 0 to 255. Nothing here limits it
        ''' to 100.
        ''' </summary>
        Private _percent As Byte
        Private _UserData As Object

        ''' <summary>
        ''' The percent value is stored exactly as given, with no range check.
        ''' </summary>
        Public Sub New(ByVal percent As Byte, Optional ByVal userData As Object = Nothing)
            _percent = percent
            _UserData = userData
        End Sub

        Public ReadOnly Property percent() As Byte
            Get
                Return _percent
            End Get
        End Property

        Public Property UserData() As Object
            Get
                Return _UserData
            End Get
            Set(ByVal Value As Object)
                _UserData = Value
            End Set
        End Property
    End Class

    Public NotInheritable Class ZipDiskRequiredEventArgs
        Inherits System.EventArgs

        Private _DiskNumber As Int32
        Private _ZipFile As String
        ''' <summary>
        ''' This is the only backing field for the continue/cancel state. Both the constructor
        ''' argument and the Continue property are negated views of it.
        ''' </summary>
        Private _Cancel As Boolean
        Private _Reason As DiscRequiredReason
        Private _UserData As Object

        ''' <summary>
        ''' The constructor negates continue when storing it. For example, passing True stores
        ''' _Cancel = False, and Continue then reads back True.
        ''' </summary>
        Public Sub New(ByVal diskNumber As Int32, ByVal zipFile As String, ByVal reason As DiscRequiredReason, ByVal [continue] As Boolean, Optional ByVal UserData As Object = Nothing)
            _DiskNumber = diskNumber
            _ZipFile = zipFile
            _Reason = reason
            _UserData = UserData
            _Cancel = Not [continue]
        End Sub

        Public ReadOnly Property Disknumber() As Int32
            Get
                Return _DiskNumber
            End Get
        End Property

        Public Property ZipFile() As String
            Get
                ' Concatenating with "" returns an empty string when _ZipFile is Nothing, so
                ' callers never get Nothing from this getter.
                Return String.Concat(_ZipFile, "")
            End Get
            Set(ByVal Value As String)
                _ZipFile = Value
            End Set
        End Property

        Public Property [Continue]() As Boolean
            Get
                Return Not _Cancel
            End Get
            Set(ByVal Value As Boolean)
                ' The setter negates again, so setting Continue to False stores _Cancel = True.
                _Cancel = Not Value
            End Set
        End Property

        Public ReadOnly Property Reason() As DiscRequiredReason
            Get
                Return _Reason
            End Get
        End Property

        Public Property UserData() As Object
            Get
                Return _UserData
            End Get
            Set(ByVal Value As Object)
                _UserData = Value
            End Set
        End Property
    End Class

    Public NotInheritable Class ZipItemProgressEventArgs
        Inherits System.EventArgs

        Private _ItemName As String
        Private _UserData As Object

        Public Sub New(ByVal itemName As String, Optional ByVal userData As Object = Nothing)
            _ItemName = itemName
            _UserData = userData
        End Sub

        Public ReadOnly Property ItemName() As String
            Get
                ' Concatenating with "" turns a Nothing name into an empty string.
                Return String.Concat(_ItemName, "")
            End Get
        End Property

        Public Property UserData() As Object
            Get
                Return _UserData
            End Get
            Set(ByVal Value As Object)
                _UserData = Value
            End Set
        End Property
    End Class

    Public NotInheritable Class ZipItemExceptionEventArgs
        Inherits System.EventArgs

        Private _Exception As System.Exception
        Private _Cancel As Boolean
        Private _UserData As Object

        Public Sub New(ByVal exception As System.Exception, Optional ByVal userData As Object = Nothing)
            ' Cancel starts as True, so the arguments report cancellation unless a handler sets
            ' Cancel to False.
            _Cancel = True
            _Exception = exception
            _UserData = userData
        End Sub

        Public ReadOnly Property Exception() As System.Exception
            Get
                Return _Exception
            End Get
        End Property

        Public Property Cancel() As Boolean
            Get
                Return _Cancel
            End Get
            Set(ByVal Value As Boolean)
                _Cancel = Value
            End Set
        End Property

        Public Property UserData() As Object
            Get
                Return _UserData
            End Get
            Set(ByVal Value As Object)
                _UserData = Value
            End Set
        End Property
    End Class

End Namespace
