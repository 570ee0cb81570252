' Locates the EDEX text files in a folder, reads their fixed-width records into four DataTables,
' and works out a single school year shared by the files. SearchEDEXBestanden must run first: it
' fills the four path fields that GetSchooljaar and ReadEDEXOud read. EDEXBestanden then limits
' which of the found files those two methods use. Each file is decoded as code page 1252 or 850
' and each line is padded to its table's record length. The table's "edex_" columns are then cut
' from the line in column order by MaxLength, and each row also gets its line number and a flag
' marking repeats of earlier identical lines.
Imports System.IO
Imports System.Text

Public Class Edex2000Data

#Region " Declaraties "

  Private _ExceptionMessage As String
  Private _EDEXMapNaam As String = Nothing
  Private _EDEXBestanden As EDEXBestandenEnum = EDEXBestandenEnum.Alles
  Private _edexLLBestand As String
  Private _edexGRBestand As String
  Private _edexLKBestand As String
  Private _edexLGBestand As String
  ''' <summary>
  ''' Each table is built by its Create function when the object is constructed. ReadEDEXOud clears
  ''' and refills these same instances, so references taken from the Groep, Leerling, Leerkracht and
  ''' LeerkrachtGroep properties stay valid.
  ''' </summary>
  Private _dtGroep As DataTable = CreateGroep()
  Private _dtLeerling As DataTable = CreateLeerling()
  Private _dtLeerkracht As DataTable = CreateLeerkracht()
  Private _dtLeerkrachtGroep As DataTable = CreateLeerkrachtGroep()
  ''' <summary>
  ''' Must be set before GetSchooljaar runs, because CheckSchooljaar passes it to Array.IndexOf,
  ''' which throws on Nothing.
  ''' </summary>
  Private _geldigeSchooljaren As String()

#End Region

#Region " Properties "

  Public Property GeldigeSchooljaren() As String()
    Get
      Return _geldigeSchooljaren
    End Get
    Set(ByVal Value As String())
      _geldigeSchooljaren = Value
    End Set
  End Property

  Public ReadOnly Property ExceptionMessage() As String
    Get
      Return _ExceptionMessage
    End Get
  End Property

  Public Property EDEXMapNaam() As String
    Get
      Return _EDEXMapNaam
    End Get
    Set(ByVal Value As String)
      _EDEXMapNaam = Value
    End Set
  End Property

  Public Property EDEXBestanden() As EDEXBestandenEnum
    Get
      Return _EDEXBestanden
    End Get
    Set(ByVal Value As EDEXBestandenEnum)
      _EDEXBestanden = Value
    End Set
  End Property

  Public ReadOnly Property EdexLLBestand() As String
    Get
      Return _edexLLBestand
    End Get
  End Property

  Public ReadOnly Property EdexGRBestand() As String
    Get
      Return _edexGRBestand
    End Get
  End Property

  Public ReadOnly Property EdexLKBestand() As String
    Get
      Return _edexLKBestand
    End Get
  End Property

  Public ReadOnly Property EdexLGBestand() As String
    Get
      Return _edexLGBestand
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Returns False with a message only when the folder is missing or the LL file is absent. A
  ''' missing GR, LK or LG file still returns True, with that path left Nothing.
  ''' </summary>
  Public Function SearchEDEXBestanden() As Boolean
    ' Resets the results of any earlier search so paths found in a previous folder cannot carry
    ' over into the next read.
    _ExceptionMessage = ""
    _edexLLBestand = Nothing
    _edexGRBestand = Nothing
    _edexLKBestand = Nothing
    _edexLGBestand = Nothing
    If Directory.Exists(_EDEXMapNaam) Then
      _edexLLBestand = getEdexBestand("LL")
      If _edexLLBestand Is Nothing Then
        _ExceptionMessage = "Edexbestand met leerlingen is niet aanwezig"
        Return False
      End If
      _edexGRBestand = getEdexBestand("GR")
      _edexLKBestand = getEdexBestand("LK")
      ' The LG file is only looked for when both GR and LK were found; otherwise _edexLGBestand
      ' stays Nothing.
      If Not (_edexGRBestand Is Nothing Or _edexLKBestand Is Nothing) Then
        _edexLGBestand = getEdexBestand("LG")
      End If
    Else
      _ExceptionMessage = "Opgegeven map bestaat niet"
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Tries three names in a fixed order and returns the first that exists. For "LL" it tries
  ''' EdexLLw.txt, then EdexLL(w).txt, then EdexLL.txt, and returns Nothing if none exists.
  ''' </summary>
  Private Function getEdexBestand(ByVal EDEXBestandsType As String) As String
    Dim edexBestand As String
    edexBestand = Path.Combine(_EDEXMapNaam, "Edex" & EDEXBestandsType & "w.txt")
    If File.Exists(edexBestand) Then
      Return edexBestand
    End If
    edexBestand = Path.Combine(_EDEXMapNaam, "Edex" & EDEXBestandsType & "(w).txt")
    If File.Exists(edexBestand) Then
      Return edexBestand
    End If
    edexBestand = Path.Combine(_EDEXMapNaam, "Edex" & EDEXBestandsType & ".txt")
    If File.Exists(edexBestand) Then
      Return edexBestand
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Collects distinct valid school years from the LL file, the GR file (unless only Leerling is
  ''' selected) and the LG file (only with Alles). It returns a year only if exactly one distinct
  ''' value was found across them; none or several give "". The offsets match the widths in the
  ''' Create functions: 90 is the sum of the eight Leerling widths before edex_schooljaar
  ''' (40+10+20+8+1+1+5+5), 36 in Groep is 30+1+5, and 10 in LeerkrachtGroep is 5+5.
  ''' </summary>
  Public Function GetSchooljaar() As String
    Dim sjrList As New ArrayList
    If Not _edexLLBestand Is Nothing Then
      GetSchooljaar(_edexLLBestand, 145, 90, sjrList)
    End If
    If Not _edexGRBestand Is Nothing And _EDEXBestanden <> EDEXBestandenEnum.Leerling Then
      GetSchooljaar(_edexGRBestand, 54, 36, sjrList)
    End If
    If Not _edexLGBestand Is Nothing And _EDEXBestanden = EDEXBestandenEnum.Alles Then
      GetSchooljaar(_edexLGBestand, 28, 10, sjrList)
    End If
    If sjrList.Count = 1 Then
      Return sjrList(0).ToString
    End If
    Return ""
  End Function

  Private Sub GetSchooljaar(ByVal filename As String, ByVal maxRecLen As Integer, _
                            ByVal positie As Integer, ByVal sjrList As ArrayList)
    Dim edexEncoding As Encoding

    ' A lowercase "w" in the file name selects code page 1252 directly; otherwise IsFileANSI scans
    ' the contents to choose between 1252 and 850.
    If (Path.GetFileName(filename)).IndexOf("w") >= 0 _
    Then
      edexEncoding = System.Text.Encoding.GetEncoding(1252)
    Else
      If IsFileANSI(filename) Then
        edexEncoding = System.Text.Encoding.GetEncoding(1252)  'dit wordt stellig goed (Ansi)
      Else
        edexEncoding = System.Text.Encoding.GetEncoding(850)  'IBM
      End If
    End If
    Dim EDEXRegel As String
    Dim schooljaar As String

    Dim EDEXReader As New StreamReader(filename, edexEncoding)
    While EDEXReader.Peek() >= 0
      EDEXRegel = EDEXReader.ReadLine()
      If EDEXRegel.Length > 0 Then
        ' Padding to the record length keeps Substring in range for short lines. The 9-character
        ' slice is taken untrimmed, so it only counts if it matches an entry of GeldigeSchooljaren
        ' exactly, spaces included.
        schooljaar = EDEXRegel.PadRight(maxRecLen).Substring(positie, 9)
        If schooljaar.Trim.Length > 0 AndAlso sjrList.IndexOf(schooljaar) < 0 Then
          ' CheckSchooljaar returns DBNull for an unknown year, and DBNull's ToString is the empty
          ' string, so only years found in GeldigeSchooljaren are added.
          If CheckSchooljaar(schooljaar).ToString = schooljaar Then
            sjrList.Add(schooljaar)
          End If
        End If
      End If
    End While
    EDEXReader.Close()
  End Sub

  Private Function CheckSchooljaar(ByVal value As String) As Object
    If value.Trim.Length = 0 Then
      Return DBNull.Value
    End If
    If Array.IndexOf(_geldigeSchooljaren, value) >= 0 Then
      Return value
    End If
    Return DBNull.Value
  End Function

  ''' <summary>
  ''' Expects SearchEDEXBestanden to have set the paths. The LL file is read whenever present, GR
  ''' unless EDEXBestanden is Leerling, and LK and LG only when it is Alles.
  ''' </summary>
  Public Sub ReadEDEXOud()
    Leerling.Rows.Clear()
    Groep.Rows.Clear()
    Leerkracht.Rows.Clear()
    LeerkrachtGroep.Rows.Clear()
    If Not _edexLLBestand Is Nothing Then
      FillLeerling()
    End If
    If Not _edexGRBestand Is Nothing And _EDEXBestanden <> EDEXBestandenEnum.Leerling Then
      FillGroep()
    End If
    If Not _edexLKBestand Is Nothing And _EDEXBestanden = EDEXBestandenEnum.Alles Then
      FillLeerkracht()
    End If
    If Not _edexLGBestand Is Nothing And _EDEXBestanden = EDEXBestandenEnum.Alles Then
      FillLeerkrachtGroep()
    End If

  End Sub


  Public Sub FillLeerling()
    fillDatatableFromEdexfile(Leerling, _edexLLBestand, 145)
  End Sub

  Public Sub FillGroep()
    fillDatatableFromEdexfile(Groep, _edexGRBestand, 54)
  End Sub

  Public Sub FillLeerkracht()
    fillDatatableFromEdexfile(Leerkracht, _edexLKBestand, 84)
  End Sub

  Public Sub FillLeerkrachtGroep()
    fillDatatableFromEdexfile(LeerkrachtGroep, _edexLGBestand, 28)
  End Sub

  ''' <summary>
  ''' First reads the file into a temporary table of line number, padded content and duplicate flag,
  ''' then marks duplicates, then slices each line into the target table's columns.
  ''' </summary>
  Private Sub fillDatatableFromEdexfile(ByRef dtUntyped As DataTable, _
                                 ByVal filename As String, ByVal maxRecLen As Integer)
    Dim drUntyped As DataRow
    Dim drEdex2000 As DataRow
    Dim dtEdex2000 As DataTable
    Dim vorigeInhoud As String = Nothing
    Dim edexEncoding As Encoding


    If (Path.GetFileName(filename)).IndexOf("w") >= 0 _
    Then
      edexEncoding = System.Text.Encoding.GetEncoding(1252)
    Else
      If IsFileANSI(filename) Then
        edexEncoding = System.Text.Encoding.GetEncoding(1252)  'dit wordt stellig goed (Ansi)
      Else
        edexEncoding = System.Text.Encoding.GetEncoding(850)  'IBM
      End If
    End If
    Dim EDEXRegel As String
    Dim EDEXRegelNr As Integer
    Dim edexFile As New StreamReader(filename, edexEncoding)
    dtEdex2000 = New DataTable
    EDEXRegelNr = 0
    dtEdex2000.Columns.Add("edex_regelnr", GetType(Integer))
    dtEdex2000.Columns.Add("edex_inhoud", GetType(String))
    dtEdex2000.Columns.Add("edex_dubbel", GetType(Boolean))
    While edexFile.Peek() >= 0
      EDEXRegelNr += 1
      ' Character 26 is removed and trailing whitespace trimmed before the length test, so lines
      ' holding only those are skipped. The counter still advances, so edex_regelnr is the
      ' physical line number in the file.
      EDEXRegel = (edexFile.ReadLine()).Replace(Chr(26), "").TrimEnd(Nothing)
      If EDEXRegel.Length > 0 Then
        drEdex2000 = dtEdex2000.NewRow()
        drEdex2000("edex_regelnr") = EDEXRegelNr
        ' Cutting to exactly maxRecLen keeps the slices below in range, since their widths sum to
        ' maxRecLen; for Groep that is 30+1+5+9+4+5 = 54.
        drEdex2000("edex_inhoud") = EDEXRegel.PadRight(maxRecLen).Substring(0, maxRecLen)
        drEdex2000("edex_dubbel") = False
        dtEdex2000.Rows.Add(drEdex2000)
      End If
    End While
    edexFile.Close()
    ' Sorting by content and then line number puts identical lines next to each other with the
    ' earliest first. The first occurrence therefore stays False and each later copy is flagged
    ' True.
    dtEdex2000.DefaultView.Sort = "edex_inhoud, edex_regelnr"
    For Each drv As DataRowView In dtEdex2000.DefaultView
      If Not vorigeInhoud Is Nothing AndAlso _
          drv("edex_inhoud").ToString() = vorigeInhoud Then
        ' Setting edex_dubbel does not reorder the view because that column is not part of the
        ' sort key.
        drv("edex_dubbel") = True
      End If
      vorigeInhoud = drv("edex_inhoud").ToString()
    Next
    ' Rows are copied in the temporary table's original order, so the target table keeps file
    ' order rather than the sorted order used above.
    For Each drEdex2000 In dtEdex2000.Rows
      Dim positie As Integer = 0
      drUntyped = dtUntyped.NewRow
      For Each dc As DataColumn In dtUntyped.Columns
        ' Only "edex_" columns consume characters; the "h_edex_" columns are filled afterwards
        ' from the line number and duplicate flag. Column order in the Create functions therefore
        ' defines the record layout.
        If dc.ColumnName.StartsWith("edex_") Then
          drUntyped(dc.ColumnName) = _
              drEdex2000("edex_inhoud").ToString.Substring(positie, dc.MaxLength).Trim
          positie += dc.MaxLength
        End If
      Next
      drUntyped("h_edex_regelnr") = drEdex2000("edex_regelnr")
      drUntyped("h_edex_dubbel") = drEdex2000("edex_dubbel")
      dtUntyped.Rows.Add(drUntyped)
    Next
  End Sub

  ''' <summary>
  ''' Reads the whole file as code page 1252 and treats it as ANSI only if none of the characters
  ''' Chr(127) through Chr(166) occurs. Any of them makes the caller fall back to code page 850.
  ''' </summary>
  Private Function IsFileANSI(ByVal filename As String) As Boolean
    Dim win As Encoding = Encoding.GetEncoding(1252)
    Dim edexBestand As StreamReader = New StreamReader(filename, win)
    Dim inhoud As String = edexBestand.ReadToEnd
    edexBestand.Close()
    Dim i As Integer
    For i = 127 To 166
      If 0 <= inhoud.IndexOf(Chr(i)) Then
        Return False
      End If
    Next
    Return True
  End Function

#Region " Aanmaken Datatables "

  ''' <summary>
  ''' The MaxLength values are the field widths used by fillDatatableFromEdexfile, so changing or
  ''' reordering them changes how every record is split.
  ''' </summary>
  Public Shared Function CreateGroep() As DataTable
    Dim dtUntyped As New DataTable("groep")
    dtUntyped.Columns.Add("edex_naam", GetType(String))
    dtUntyped.Columns.Add("edex_jaargroep", GetType(String))
    dtUntyped.Columns.Add("edex_groepskey", GetType(String))
    dtUntyped.Columns.Add("edex_schooljaar", GetType(String))
    dtUntyped.Columns.Add("edex_brincode", GetType(String))
    dtUntyped.Columns.Add("edex_dependancecode", GetType(String))
    dtUntyped.Columns.Add("h_edex_regelnr", GetType(Integer))
    dtUntyped.Columns.Add("h_edex_dubbel", GetType(Boolean))
    dtUntyped.Columns("edex_naam").MaxLength = 30
    dtUntyped.Columns("edex_jaargroep").MaxLength = 1
    dtUntyped.Columns("edex_groepskey").MaxLength = 5
    dtUntyped.Columns("edex_schooljaar").MaxLength = 9
    dtUntyped.Columns("edex_brincode").MaxLength = 4
    dtUntyped.Columns("edex_dependancecode").MaxLength = 5
    Return dtUntyped
  End Function

  Public Shared Function CreateLeerling() As DataTable
    Dim dtUntyped As New DataTable("leerling")
    dtUntyped.Columns.Add("edex_achternaam", GetType(String))
    dtUntyped.Columns.Add("edex_voorvoegsel", GetType(String))
    dtUntyped.Columns.Add("edex_roepnaam", GetType(String))
    dtUntyped.Columns.Add("edex_geboortedatum", GetType(String))
    dtUntyped.Columns.Add("edex_geslacht", GetType(String))
    dtUntyped.Columns.Add("edex_etniciteit", GetType(String))
    dtUntyped.Columns.Add("edex_leerlingkey", GetType(String))
    dtUntyped.Columns.Add("edex_groepskey", GetType(String))
    dtUntyped.Columns.Add("edex_schooljaar", GetType(String))
    dtUntyped.Columns.Add("edex_sofinummer", GetType(String))
    dtUntyped.Columns.Add("edex_gewicht", GetType(String))
    dtUntyped.Columns.Add("edex_postcodenl", GetType(String))
    dtUntyped.Columns.Add("edex_instroomdatum", GetType(String))
    dtUntyped.Columns.Add("edex_uitstroomdatum", GetType(String))
    dtUntyped.Columns.Add("edex_land", GetType(String))
    dtUntyped.Columns.Add("edex_brincode", GetType(String))
    dtUntyped.Columns.Add("edex_dependancecode", GetType(String))
    dtUntyped.Columns.Add("h_edex_regelnr", GetType(Integer))
    dtUntyped.Columns.Add("h_edex_dubbel", GetType(Boolean))
    dtUntyped.Columns("edex_achternaam").MaxLength = 40
    dtUntyped.Columns("edex_voorvoegsel").MaxLength = 10
    dtUntyped.Columns("edex_roepnaam").MaxLength = 20
    dtUntyped.Columns("edex_geboortedatum").MaxLength = 8
    dtUntyped.Columns("edex_geslacht").MaxLength = 1
    dtUntyped.Columns("edex_etniciteit").MaxLength = 1
    dtUntyped.Columns("edex_leerlingkey").MaxLength = 5
    dtUntyped.Columns("edex_groepskey").MaxLength = 5
    dtUntyped.Columns("edex_schooljaar").MaxLength = 9
    dtUntyped.Columns("edex_sofinummer").MaxLength = 9
    dtUntyped.Columns("edex_gewicht").MaxLength = 4
    dtUntyped.Columns("edex_postcodenl").MaxLength = 6
    dtUntyped.Columns("edex_instroomdatum").MaxLength = 8
    dtUntyped.Columns("edex_uitstroomdatum").MaxLength = 8
    dtUntyped.Columns("edex_land").MaxLength = 2
    dtUntyped.Columns("edex_brincode").MaxLength = 4
    dtUntyped.Columns("edex_dependancecode").MaxLength = 5
    Return dtUntyped
  End Function

  Public Shared Function CreateLeerkracht() As DataTable
    Dim dtUntyped As New DataTable("leerkracht")
    dtUntyped.Columns.Add("edex_achternaam", GetType(String))
    dtUntyped.Columns.Add("edex_voorvoegsel", GetType(String))
    dtUntyped.Columns.Add("edex_roepnaam", GetType(String))
    dtUntyped.Columns.Add("edex_leerkrachtkey", GetType(String))
    dtUntyped.Columns.Add("edex_brincode", GetType(String))
    dtUntyped.Columns.Add("edex_dependancecode", GetType(String))
    dtUntyped.Columns.Add("h_edex_regelnr", GetType(Integer))
    dtUntyped.Columns.Add("h_edex_dubbel", GetType(Boolean))
    dtUntyped.Columns("edex_achternaam").MaxLength = 40
    dtUntyped.Columns("edex_voorvoegsel").MaxLength = 10
    dtUntyped.Columns("edex_roepnaam").MaxLength = 20
    dtUntyped.Columns("edex_leerkrachtkey").MaxLength = 5
    dtUntyped.Columns("edex_brincode").MaxLength = 4
    dtUntyped.Columns("edex_dependancecode").MaxLength = 5
    Return dtUntyped
  End Function

  Public Shared Function CreateLeerkrachtGroep() As DataTable
    Dim dtUntyped As New DataTable("leerkracht_groep")
    dtUntyped.Columns.Add("edex_leerkrachtkey", GetType(String))
    dtUntyped.Columns.Add("edex_groepskey", GetType(String))
    dtUntyped.Columns.Add("edex_schooljaar", GetType(String))
    dtUntyped.Columns.Add("edex_brincode", GetType(String))
    dtUntyped.Columns.Add("edex_dependancecode", GetType(String))
    dtUntyped.Columns.Add("h_edex_regelnr", GetType(Integer))
    dtUntyped.Columns.Add("h_edex_dubbel", GetType(Boolean))
    dtUntyped.Columns("edex_leerkrachtkey").MaxLength = 5
    dtUntyped.Columns("edex_groepskey").MaxLength = 5
    dtUntyped.Columns("edex_schooljaar").MaxLength = 9
    dtUntyped.Columns("edex_brincode").MaxLength = 4
    dtUntyped.Columns("edex_dependancecode").MaxLength = 5
    Return dtUntyped
  End Function

#End Region

#Region " Enums for Edex2000Data class "

  ''' <summary>
  ''' Alles reads all four files, LeerlingEnGroep reads the LL and GR files, and Leerling reads only
  ''' the LL file.
  ''' </summary>
  Public Enum EDEXBestandenEnum
    Alles = 1
    LeerlingEnGroep = 2
    Leerling = 3
  End Enum
#End Region

  Public Overridable ReadOnly Property Groep() As DataTable
    Get
      Return _dtGroep
    End Get
  End Property

  Public Overridable ReadOnly Property Leerling() As DataTable
    Get
      Return _dtLeerling
    End Get
  End Property

  Public Overridable ReadOnly Property Leerkracht() As DataTable
    Get
      Return _dtLeerkracht
    End Get
  End Property

  Public Overridable ReadOnly Property LeerkrachtGroep() As DataTable
    Get
      Return _dtLeerkrachtGroep
    End Get
  End Property

End Class
