' Holds one conversion log entry and formats it as a pipe-separated line. EdexLogCollection
' gathers entries and appends their lines to a text file in insertion order.
Option Explicit On 

Public Class EdexLog
  Private _Log As EDEXLogEnum
  Private _Tabel As EDEXTabelEnum
  Private _RegelNr As Integer
  Private _Melding As String

  Public Property Log() As EDEXLogEnum
    Get
      Return _Log
    End Get
    Set(ByVal Value As EDEXLogEnum)
      _Log = Value
    End Set
  End Property

  Public Property Tabel() As EDEXTabelEnum
    Get
      Return _Tabel
    End Get
    Set(ByVal Value As EDEXTabelEnum)
      _Tabel = Value
    End Set
  End Property

  Public Property RegelNr() As Integer
    Get
      Return _RegelNr
    End Get
    Set(ByVal Value As Integer)
      _RegelNr = Value
    End Set
  End Property

  Public Property Melding() As String
    Get
      Return _Melding
    End Get
    Set(ByVal Value As String)
      _Melding = Value
    End Set
  End Property

  Public Sub New()
  End Sub

  Public Sub New(ByVal Log As EDEXLogEnum, ByVal Tabel As EDEXTabelEnum, _
                 ByVal RegelNr As Integer, ByVal Positie As Integer, _
                 ByVal Melding As String)
    _Log = Log
    _Tabel = Tabel
    _RegelNr = RegelNr
    _Melding = Melding
  End Sub

  ''' <summary>
  ''' Builds Log|Tabel|RegelNr|Melding from the enum names; for example WaardeOngeldig, Leerling, 5
  ''' and "x" give "WaardeOngeldig|Leerling|5|x". StartDetails and StartImport get a leading line
  ''' break and StopDetails and StopImport a trailing one, so those sections are set off by blank
  ''' lines in the file.
  ''' </summary>
  Public Function GetEDEXLogRegel() As String
    Dim EDEXLogRegel As String
    EDEXLogRegel = _Log.ToString & "|"
    EDEXLogRegel &= _Tabel.ToString & "|"
    EDEXLogRegel &= _RegelNr.ToString & "|"
    EDEXLogRegel &= _Melding
    Select Case _Log
      Case EDEXLogEnum.StartDetails, EDEXLogEnum.StartImport
        EDEXLogRegel = vbCrLf & EDEXLogRegel
      Case EDEXLogEnum.StopDetails, EDEXLogEnum.StopImport
        EDEXLogRegel &= vbCrLf
    End Select
    Return EDEXLogRegel
  End Function

  Public Enum EDEXLogEnum
    StartConversie = 1
    StartWellFormed = 2
    StartValidation = 3
    StartBusinessRules = 4
    StartDetails = 7
    StartImport = 8
    RegelVerwijderd = 11
    KeyOngelding = 12
    WaardeOngeldig = 13
    XmlSyntax = 21
    XmlSchema = 31
    Bedrijfsregel = 41
    StopConversie = 91
    StopWellFormed = 92
    StopValidation = 93
    StopBusinessRules = 94
    StopDetails = 97
    StopImport = 98
  End Enum

  Public Enum EDEXTabelEnum
    School = 1
    Groep = 2
    Leerling = 3
    Leerkracht = 4
    LeerkrachtGroep = 5
    Onbekend = 9
  End Enum

  Public Enum EDEXZwaarteEnum
    Informatie = 1
    Waarschuwing = 2
    Kritisch = 3
  End Enum

End Class

Public Class EdexLogCollection
  Inherits CollectionBase

  ''' <summary>
  ''' Add and Remove are Friend, so only code in this library can change the collection; outside
  ''' code can only read entries and write the log.
  ''' </summary>
  Friend Sub Add(ByVal EDEXLog As EdexLog)
    Me.List.Add(EDEXLog)
  End Sub

  Friend Sub Remove(ByVal index As Integer)
    ' An out-of-range index is ignored rather than raising an error.
    If index > Me.Count - 1 Or index < 0 Then
      Return
    End If
    Me.List.RemoveAt(index)
  End Sub

  ReadOnly Default Public Property Item(ByVal index As Integer) As EdexLog
    Get
      Return CType(Me.List.Item(index), EdexLog)
    End Get
  End Property

  Public Sub WriteLog(ByVal fileName As String)
    ' Opens the file in append mode, so each call adds lines after any existing content, and the
    ' file is created if it does not exist.
    Dim sw As New System.IO.StreamWriter(fileName, True)
    Dim log As EdexLog
    For Each log In List
      sw.WriteLine(log.GetEDEXLogRegel())
    Next
    sw.Close()
  End Sub
End Class
