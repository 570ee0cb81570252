' Holds one EDEX XML export in memory as five DataTables: a single school row, groups, pupils,
' teachers and teacher-group links. It can fill them from a file, check business rules on them and
' write them back out as EDEX XML. Load records, for each group, pupil and teacher, the file line
' where its element starts, so CheckBusinessRules can report each error against that line in the
' shared log collection. CheckBusinessRules clears the error counters and the log before each run,
' and it renames duplicate group names in place, so GetXml should run after it. GetXml copies the
' tables into DataSets, wraps them in an EDEX root and passes the result through an XSL stylesheet
' taken from a zip to get the final layout.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.IO
Imports System.Text.RegularExpressions

Public Class EdexMLData

    ''' <summary>
    ''' Member names are used literally as attribute names in the XPath built by GetCode and
    ''' GetLand, so they must match the attribute names on the item elements of the conversion
    ''' document.
    ''' </summary>
    Private Enum Code
        code_lvs4
        code_edex2000
        code_edexml
    End Enum

    ''' <summary>
    ''' The five tables are created once in the constructor and kept for the object's lifetime.
    ''' Clear only removes rows, so the column layout never has to be rebuilt.
    ''' </summary>
    Private _dtSchool As DataTable
    Private _dtGroep As DataTable
    Private _dtLeerling As DataTable
    Private _dtLeerkracht As DataTable
    Private _dtLeerkrachtGroep As DataTable
    ''' <summary>
    ''' Filled by CheckBusinessRules and emptied again at the start of each run, so it only holds
    ''' entries from the latest run.
    ''' </summary>
    Private _EDEXLogCollection As New EdexLogCollection
    Private _Validator As EdexMLValidator

    ''' <summary>
    ''' Per-table error counts from the latest CheckBusinessRules run. In the code shown, only Groep
    ''' and Leerling are ever increased.
    ''' </summary>
    Private _AantalFoutenBusinessRules As AantalFouten

    Public Structure AantalFouten
        Public Groep As Integer
        Public Leerling As Integer
        Public Leerkracht As Integer
        Public LeerkrachtGroep As Integer

        Public Sub Reset()
            Groep = 0
            Leerling = 0
            Leerkracht = 0
            LeerkrachtGroep = 0
        End Sub
    End Structure

    ''' <summary>
    ''' The tables must exist before Clear runs, because Clear touches all five and adds the school
    ''' row.
    ''' </summary>
    Sub New()
        _dtSchool = CreateSchool()
        _dtGroep = CreateGroep()
        _dtLeerling = CreateLeerling()
        _dtLeerkracht = CreateLeerkracht()
        _dtLeerkrachtGroep = CreateLeerkrachtGroep()

        ' Leaves exactly one empty school row, which the School property reads as row zero.
        Clear()

        LaadConversieTabellen()

        _Validator = New EdexMLValidator()
    End Sub

    ''' <summary>
    ''' Load calls this first, so loading a second file never mixes its rows with the previous one.
    ''' The new school row has every column DBNull until Load fills it.
    ''' </summary>
    Public Sub Clear()
        _dtSchool.Rows.Clear()
        _dtGroep.Rows.Clear()
        _dtLeerling.Rows.Clear()
        _dtLeerkracht.Rows.Clear()
        _dtLeerkrachtGroep.Rows.Clear()

        _dtSchool.Rows.Add(_dtSchool.NewRow)
    End Sub

    ReadOnly Property EDEXLogCollection() As EdexLogCollection
        Get
            Return _EDEXLogCollection
        End Get
    End Property

    ReadOnly Property Validator() As EdexMLValidator
        Get
            Return _Validator
        End Get
    End Property

    ''' <summary>
    ''' AantalFouten is a structure, so callers receive a copy and changing it does not change the
    ''' stored counters.
    ''' </summary>
    ReadOnly Property AantalFoutenBusinessRules() As AantalFouten
        Get
            Return _AantalFoutenBusinessRules
        End Get
    End Property

    ''' <summary>
    ''' Each node is the parent element of one characteristic's item list in the conversion
    ''' document. GetCode and GetLand search beneath these nodes.
    ''' </summary>
    Private xnJaargroep As XmlNode
    Private xnEtniciteit As XmlNode
    Private xnLrlGewichtNieuw As XmlNode
    Private xnLrlGewicht As XmlNode
    Private xnGeslacht As XmlNode
    Private xnLand As XmlNode

    ''' <summary>
    ''' The resource name is the type's namespace followed by the file name. The whole resource is
    ''' read into a string before parsing. SelectSingleNode leaves a field as Nothing if its element
    ''' is absent from the document.
    ''' </summary>
    Private Sub LaadConversieTabellen()
        Dim xmlStream As New StreamReader(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType.Namespace & ".ConvEdex.xml"))
        Dim xmlDocument As New XmlDocument
        xmlDocument.LoadXml(xmlStream.ReadToEnd)
        xmlStream.Close()

        xnJaargroep = xmlDocument.SelectSingleNode("/Kenmerken/Jaargroep")
        xnEtniciteit = xmlDocument.SelectSingleNode("/Kenmerken/Etniciteit")
        xnLrlGewichtNieuw = xmlDocument.SelectSingleNode("/Kenmerken/LrlGewichtNieuw")
        xnLrlGewicht = xmlDocument.SelectSingleNode("/Kenmerken/LrlGewicht")
        xnGeslacht = xmlDocument.SelectSingleNode("/Kenmerken/Geslacht")
        xnLand = xmlDocument.SelectSingleNode("/Kenmerken/Land")
    End Sub

    Private Function GetCode(ByVal xnKenmerk As XmlNode, ByVal codeFrom As Code, ByVal codeTo As Code, ByVal code As String) As String
        Dim xn As XmlNode = xnKenmerk.SelectSingleNode(String.Format("item[@{0} = '{1}']/@{2}", codeFrom.ToString, code, codeTo.ToString))
        If xn IsNot Nothing Then
            Return xn.InnerText
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Does the same attribute lookup as GetCode and also returns an empty string when nothing is
    ''' found.
    ''' </summary>
    Private Function GetLand(ByVal xnKenmerk As XmlNode, ByVal codeFrom As Code, ByVal codeTo As Code, ByVal code As String) As String
        Dim xn As XmlNode = xnKenmerk.SelectSingleNode(String.Format("item[@{0} = '{1}']/@{2}", codeFrom.ToString, code, codeTo.ToString))
        If xn IsNot Nothing Then
            Return xn.InnerText
        End If
        Return ""
    End Function

#Region "Checks"

    ''' <summary>
    ''' Removes spaces and upper-cases the value, then accepts it only when it has exactly four
    ''' characters; the pattern then has to cover the whole value, so two digits followed by two
    ''' letters. For example, " 12 ab" returns "12AB" with dataChanged False. Anything else returns
    ''' DBNull and sets dataChanged True, so the caller knows the value was dropped.
    ''' </summary>
    Private Function CheckBrincode(ByVal value As String, ByRef dataChanged As Boolean) As Object
        dataChanged = False
        value = value.Replace(" ", "").Trim.ToUpper
        If value.Length = 4 Then
            If Regex.IsMatch(value, "([0-9]{2})([A-Z]{2})") Then
                Return value
            End If
            dataChanged = True
            Return DBNull.Value
        End If
        dataChanged = True
        Return DBNull.Value
    End Function

    ''' <summary>
    ''' After normalising, the value is accepted only when it is exactly two characters and both are
    ''' digits. Otherwise the function returns DBNull and sets dataChanged True.
    ''' </summary>
    Private Function CheckDependancecode(ByVal value As String, ByRef dataChanged As Boolean) As Object
        dataChanged = False
        value = value.Replace(" ", "").Trim.ToUpper
        value = Format(value, "00")
        If value.Length = 2 Then
            If Regex.IsMatch(value, "([0-9]{2})") Then
                Return value
            End If
            dataChanged = True
            Return DBNull.Value
        End If
        dataChanged = True
        Return DBNull.Value
    End Function

#End Region

    ''' <summary>
    ''' Loads the file into the tables and returns True when it finishes. Any problem surfaces as an
    ''' exception rather than a False result. The file must contain an /EDEX/school element, and
    ''' every child element name must match a column of the table it is copied into, because the
    ''' DataRow indexer throws for an unknown column.
    ''' </summary>
    Public Function Load(ByVal edexmlBestand As String) As Boolean

        Clear()

        Dim myDocument As New XmlDocument
        ' With no resolver, the document does not fetch external DTDs or entities while loading.
        myDocument.XmlResolver = Nothing
        myDocument.Load(edexmlBestand)
        ' The raw text is kept only to work out the line number of each element for the
        ' business-rule log.
        Dim asText As String = File.ReadAllText(edexmlBestand)
        Dim voorgaandeRegels As String()
        Dim searchFor As String

        ' School
        Dim xnSchool As XmlNode = myDocument.SelectSingleNode("/EDEX/school")
        For Each xnField As XmlNode In xnSchool.ChildNodes
            School(xnField.Name) = xnField.InnerText
        Next

        ' Groep
        Dim xnGroepList As XmlNodeList = myDocument.SelectNodes("/EDEX/groepen/groep")
        ' When there are no groups, the loop body never runs and the Groep table stays empty.
        If xnGroepList IsNot Nothing Then
            Dim r As DataRow
            For Each xn As XmlNode In xnGroepList
                r = Groep.NewRow
                r("key") = xn.Attributes("key").InnerText
                For Each xnField As XmlNode In xn.ChildNodes
                    r(xnField.Name) = xnField.InnerText
                Next
                ' Builds the start tag exactly as written in the file. For key="g1" this gives
                ' <groep key="g1">. The tag must appear in that exact form, or IndexOf returns -1
                ' and Substring throws.
                searchFor = "<groep " & xn.Attributes("key").OuterXml & ">"
                voorgaandeRegels = asText.Substring(0, asText.IndexOf(searchFor)).Split(CChar(vbLf))
                r("h_regelnr") = voorgaandeRegels.Length
                Groep.Rows.Add(r)
            Next
        End If

        ' Leerling
        Dim xnLeerlingList As XmlNodeList = myDocument.SelectNodes("/EDEX/leerlingen/leerling")
        Dim rLrl As DataRow
        For Each xn As XmlNode In xnLeerlingList
            rLrl = Leerling.NewRow
            rLrl("key") = xn.Attributes("key").InnerText
            For Each xnField As XmlNode In xn.ChildNodes
                ' There is no toevoegingen column, so that element is skipped. For groep, the key
                ' attribute is stored rather than the text, so it matches Groep.key, which
                ' RemoveGroep and CheckBusinessRules look up.
                Select Case xnField.Name.ToLower
                    Case "toevoegingen"
                    Case "groep"
                        rLrl(xnField.Name) = xnField.Attributes("key").InnerText
                    Case Else
                        rLrl(xnField.Name) = xnField.InnerText
                End Select
            Next
            searchFor = "<leerling " & xn.Attributes("key").OuterXml & ">"
            voorgaandeRegels = asText.Substring(0, asText.IndexOf(searchFor)).Split(CChar(vbLf))
            rLrl("h_regelnr") = voorgaandeRegels.Length
            Leerling.Rows.Add(rLrl)
        Next

        ' Each teacher's groepen element is expanded into rows of the link table instead of being
        ' stored in the teacher's groepen column, which stays empty.
        Dim xnLeerkrachtList As XmlNodeList = myDocument.SelectNodes("/EDEX/leerkrachten/leerkracht")
        If xnLeerkrachtList IsNot Nothing Then
            Dim rLerkr As DataRow
            Dim rLerkrGrp As DataRow
            For Each xn As XmlNode In xnLeerkrachtList
                rLerkr = Leerkracht.NewRow
                rLerkr("key") = xn.Attributes("key").InnerText
                For Each xnField As XmlNode In xn.ChildNodes
                    Select Case xnField.Name.ToLower
                        Case "groepen"
                            For Each xnGroep As XmlNode In xnField.ChildNodes
                                rLerkrGrp = LeerkrachtGroep.NewRow
                                ' Link rows are added before the teacher row itself, using the key
                                ' already written to the new teacher row.
                                rLerkrGrp("key_leerkracht") = rLerkr("key")
                                rLerkrGrp("key_groep") = xnGroep.Attributes("key").InnerText
                                LeerkrachtGroep.Rows.Add(rLerkrGrp)
                            Next
                        Case Else
                            rLerkr(xnField.Name) = xnField.InnerText
                    End Select
                Next
                searchFor = "<leerkracht " & xn.Attributes("key").OuterXml & ">"
                voorgaandeRegels = asText.Substring(0, asText.IndexOf(searchFor)).Split(CChar(vbLf))
                rLerkr("h_regelnr") = voorgaandeRegels.Length
                Leerkracht.Rows.Add(rLerkr)
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True only for six characters after removing spaces and upper-casing, made of four
    ''' digits followed by two letters. For example, "1234 ab" becomes "1234AB" and passes.
    ''' </summary>
    Private Function CheckPostcode(ByVal value As String) As Boolean
        value = value.Replace(" ", "").Trim.ToUpper
        If value.Length = 6 Then
            Return Regex.IsMatch(value, "([0-9]{4})([A-Z]{2})")
        End If
        Return False
    End Function

    ''' <summary>
    ''' When dummy is True, only pupils without a group are deleted: those with an empty jaargroep
    ''' as well, or those in the given jaargroep; key is ignored, and groups and links are
    ''' untouched. When dummy is False, the pupils in group key, its teacher links and the group row
    ''' itself are all deleted.
    ''' </summary>
    Public Sub RemoveGroep(ByVal key As String, ByVal jaargroep As String, ByVal dummy As Boolean)
        Dim where As String
        If dummy Then
            If jaargroep.Length = 0 Then
                where = "(groep = '' or groep is null) and (jaargroep = '' or jaargroep is null)"
            Else
                where = String.Format("(groep = '' or groep is null) and jaargroep = '{0}'", jaargroep)
            End If
        Else
            where = String.Format("groep = '{0}'", key)
        End If

        Dim LeerlingRow As DataRow
        For Each LeerlingRow In Leerling.Select(where)
            LeerlingRow.Delete()
        Next
        ' Committing the deletions removes the rows from Rows. Otherwise they would stay in
        ' Deleted state, and reading their values later would throw.
        Leerling.AcceptChanges()

        If Not dummy Then
            Dim LeerkrachtGroepRow As DataRow
            For Each LeerkrachtGroepRow In LeerkrachtGroep.Select(String.Format("key_groep = '{0}'", key))
                LeerkrachtGroepRow.Delete()
            Next
            LeerkrachtGroep.AcceptChanges()

            Dim GroepRow As DataRow
            For Each GroepRow In Groep.Select(String.Format("key = '{0}'", key))
                GroepRow.Delete()
            Next
            Groep.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Runs the per-pupil checks and then the duplicate group name check. Each failure increases a
    ''' counter and adds a log entry with the source line. The result is False if any rule failed.
    ''' The log is framed by timestamped start and stop entries.
    ''' </summary>
    Public Function CheckBusinessRules() As Boolean
        _AantalFoutenBusinessRules.Reset()
        EDEXLogCollection.Clear()
        EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.StartBusinessRules, EdexLog.EDEXTabelEnum.Onbekend, 0, 0, "[" & Format(DateTime.Now, Algemeen.LvsDbDatumTijdFormaat) & "]"))
        Dim result As Boolean = True
        Dim msg As String

        Dim Geboortedatum As Date
        Dim Uitstroomdatum As Date

        For Each LeerlingRow As DataRow In Leerling.Rows
            ' An empty geboortedatum skips both the birth-date range check and the age check.
            ' Non-empty text is converted with CType, so text that cannot be parsed as a date
            ' throws.
            If LeerlingRow("geboortedatum").ToString.Length > 0 Then
                Geboortedatum = CType(LeerlingRow("geboortedatum"), Date)
                If Geboortedatum < #1/1/1980# OrElse Geboortedatum > Date.Now Then
                    _AantalFoutenBusinessRules.Leerling += 1
                    result = False
                    msg = String.Format("Geboortedatum '{0}' ligt niet binnen 1980 en nu.", Format(Geboortedatum, Algemeen.LvsGUIDatumFormaat))
                    EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.Bedrijfsregel, EdexLog.EDEXTabelEnum.Leerling, CInt(LeerlingRow("h_regelnr")), 0, msg))
                Else
                    Dim jaargroep As String = LeerlingRow("jaargroep").ToString
                    If jaargroep.Length = 0 AndAlso LeerlingRow("groep").ToString.Length > 0 Then
                        ' When the pupil has no jaargroep of its own, it comes from the first
                        ' group row whose key equals the pupil's groep. Without such a row the
                        ' jaargroep stays empty.
                        Dim groepRows As DataRow() = Groep.Select("key = '" & LeerlingRow("groep").ToString & "'")
                        If groepRows.Length > 0 Then jaargroep = groepRows(0)("jaargroep").ToString
                    End If
                    ' The expected age is the numeric jaargroep plus 4, after lowering jaargroep
                    ' 11 and above by 2; so jaargroep 5 gives 9 and jaargroep 12 gives 14. The
                    ' actual age is the first four characters of schooljaar minus the birth year
                    ' plus 1, so schooljaar must start with a four-digit year. For a schooljaar
                    ' starting in year Y and a birth year of Y-8, the age is 9, so jaargroep 5
                    ' passes. More than 2 years apart is an error.
                    If jaargroep.Length > 0 AndAlso IsNumeric(jaargroep) Then
                        Dim baseNum As Integer = CInt(jaargroep)
                        If baseNum >= 11 Then baseNum -= 2
                        Dim vLeeftijd As Integer = baseNum + 4
                        Dim leeftijd As Integer = CInt(School("schooljaar").ToString.Substring(0, 4)) - Geboortedatum.Year + 1
                        If Math.Abs(vLeeftijd - leeftijd) > 2 Then
                            _AantalFoutenBusinessRules.Leerling += 1
                            result = False
                            msg = String.Format("Geboortedatum '{0}' verschilt meer dan 2 jaar met verwachte leetijd in opgegeven jaargroep '{1}'.", Format(Geboortedatum, Algemeen.LvsGUIDatumFormaat), jaargroep)
                            EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.Bedrijfsregel, EdexLog.EDEXTabelEnum.Leerling, CInt(LeerlingRow("h_regelnr")), 0, msg))
                        End If
                    End If
                End If
            End If
            ' The outflow date is invalid when its year is before 1990 or it lies more than 365
            ' days after now. The birth-date comparison only runs when this row has its own
            ' geboortedatum, so a date left over from an earlier row is never used.
            If LeerlingRow("uitstroomdatum").ToString.Length > 0 Then
                Uitstroomdatum = CType(LeerlingRow("uitstroomdatum"), Date)
                If Uitstroomdatum.Year < 1990 Or Uitstroomdatum > Date.Now.AddDays(365) Then
                    _AantalFoutenBusinessRules.Leerling += 1
                    result = False
                    msg = String.Format("Uitstroomdatum '{0}' ongeldig.", Format(Uitstroomdatum, Algemeen.LvsGUIDatumFormaat))
                    EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.Bedrijfsregel, EdexLog.EDEXTabelEnum.Leerling, CInt(LeerlingRow("h_regelnr")), 0, msg))
                ElseIf LeerlingRow("geboortedatum").ToString.Length > 0 AndAlso Uitstroomdatum < Geboortedatum Then
                    _AantalFoutenBusinessRules.Leerling += 1
                    result = False
                    msg = String.Format("Uitstroomdatum '{0}' eerder dan Geboortedatum '{1}'.", Format(Uitstroomdatum, Algemeen.LvsGUIDatumFormaat), Format(Geboortedatum, Algemeen.LvsGUIDatumFormaat))
                    EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.Bedrijfsregel, EdexLog.EDEXTabelEnum.Leerling, CInt(LeerlingRow("h_regelnr")), 0, msg))
                End If
            End If
            ' sofinummer and onderwijsnummer are only validated when present, by the Algemeen
            ' helpers.
            If LeerlingRow("sofinummer").ToString.Length > 0 Then
                If Not Algemeen.IsSofinummer(LeerlingRow("sofinummer").ToString) Then
                    _AantalFoutenBusinessRules.Leerling += 1
                    result = False
                    msg = String.Format("Sofinummer '{0}' is ongeldig.", LeerlingRow("sofinummer").ToString)
                    EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.Bedrijfsregel, EdexLog.EDEXTabelEnum.Leerling, CInt(LeerlingRow("h_regelnr")), 0, msg))
                End If
            End If
            If LeerlingRow("onderwijsnummer").ToString.Length > 0 Then
                If Not Algemeen.IsOnderwijsnummer(LeerlingRow("onderwijsnummer").ToString) Then
                    _AantalFoutenBusinessRules.Leerling += 1
                    result = False
                    msg = String.Format("Onderwijsnummer '{0}' is ongeldig.", LeerlingRow("onderwijsnummer").ToString)
                    EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.Bedrijfsregel, EdexLog.EDEXTabelEnum.Leerling, CInt(LeerlingRow("h_regelnr")), 0, msg))
                End If
            End If
        Next

        ' teControle holds the keys of groups already renamed, so each set of duplicates is
        ' handled once. Rows are matched by name with single quotes doubled for the filter and
        ' sorted by h_regelnr, so the numbering follows file order. Every member of a duplicate
        ' set is counted as an error, including the first.
        Dim teControle As New ArrayList
        For Each GroepRow As DataRow In Groep.Rows
            If Not teControle.Contains(GroepRow("key")) Then
                Dim ctlrows As DataRow() = Groep.Select(String.Format("naam = '{0}'", GroepRow("naam").ToString.Replace("'", "''")), "h_regelnr")
                If ctlrows.Length > 1 Then
                    Dim oldNaam As String = GroepRow("naam").ToString
                    Dim i As Integer = 0
                    For Each r As DataRow In ctlrows
                        teControle.Add(r("key"))
                        _AantalFoutenBusinessRules.Groep += 1
                        result = False
                        Dim nSuffix As String = ""
                        ' The suffix comes from jaargroep. Below 10 gives [n], 10 and above gives
                        ' [Vo(n-10)], and a non-numeric value gives [value + running index]. For
                        ' example, two groups named A with jaargroep 3 and 12 become A[3] and
                        ' A[Vo2], and two with an empty jaargroep become A[1] and A[2].
                        If IsNumeric(r("jaargroep")) Then
                            If CInt(r("jaargroep")) < 10 Then
                                nSuffix = String.Format("[{0}]", r("jaargroep"))
                            Else
                                nSuffix = String.Format("[{0}]", "Vo" & (CInt(r("jaargroep")) - 10).ToString)
                            End If
                        Else
                            i = i + 1
                            nSuffix = String.Format("[{0}]", r("jaargroep").ToString & i.ToString)
                        End If
                        ' The new name is written into the row itself, so GetXml outputs it
                        ' afterwards.
                        r("naam") = String.Format("{0}{1}", r("naam"), nSuffix)

                        msg = String.Format("Groepsnaam '{0}' komt vaker voor. Groepsnaam gewijzigd in '{1}'", oldNaam, r("naam").ToString)
                        EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.Bedrijfsregel, EdexLog.EDEXTabelEnum.Groep, CInt(r("h_regelnr")), 0, msg))
                    Next
                End If
            End If
        Next

        EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.StopBusinessRules, EdexLog.EDEXTabelEnum.Onbekend, 0, 0, "[" & Format(DateTime.Now, Algemeen.LvsDbDatumTijdFormaat) & "]"))
        Return result
    End Function

    ''' <summary>
    ''' Builds the EDEX XML from the current table contents. Attribute columns become key
    ''' attributes, and hidden h_regelnr columns are left out. Empty tables contribute nothing. The
    ''' sections are joined in a fixed order: school, groups, pupils, teachers, links.
    ''' </summary>
    Public Function GetXml() As String
        Dim ds As DataSet
        Dim s As String
        Dim strSchool As String = ""
        Dim strGroep As String = ""
        Dim strLeerkracht As String = ""
        Dim strLeerling As String = ""
        Dim strLeerkrachtGroep As String = ""

        ds = New DataSet("scholen")

        ' A copy is added because a DataTable can belong to only one DataSet at a time. Copying
        ' keeps the live table free for the next call.
        ds.Tables.Add(_dtSchool.Copy())
        strSchool = ds.GetXml
        Dim xdSchool As New XmlDocument
        xdSchool.LoadXml(strSchool)
        ' Keeps only the school element by dropping the scholen wrapper that the DataSet adds. The
        ' other sections keep their plural wrapper, such as groepen.
        strSchool = xdSchool("scholen").InnerXml

        If _dtGroep.Rows.Count > 0 Then
            ds = New DataSet("groepen")
            ds.Tables.Add(_dtGroep.Copy())
            strGroep = ds.GetXml
        End If
        If _dtLeerling.Rows.Count > 0 Then
            ds = New DataSet("leerlingen")
            ds.Tables.Add(_dtLeerling.Copy())
            strLeerling = ds.GetXml
        End If
        If _dtLeerkracht.Rows.Count > 0 Then
            ds = New DataSet("leerkrachten")
            ds.Tables.Add(_dtLeerkracht.Copy())
            strLeerkracht = ds.GetXml
        End If
        If _dtLeerkrachtGroep.Rows.Count > 0 Then
            ds = New DataSet("leerkracht_groepen")
            ds.Tables.Add(_dtLeerkrachtGroep.Copy())
            strLeerkrachtGroep = ds.GetXml
        End If

        s = "<?xml version=""1.0"" encoding=""UTF-8""?>" & _
            "<EDEX xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xsi:noNamespaceSchemaLocation=""EDEXML.structuur.xsd"">" & _
            strSchool & strGroep & strLeerling & strLeerkracht & strLeerkrachtGroep & _
            "</EDEX>"

        Dim writer As XmlTextWriter
        Dim myDocument As XPathDocument
        Dim transform As XslTransform
        Dim mstream As MemoryStream

        ' The stylesheet is unpacked from a zip and read as UTF-8 text.
        Dim z As Zip.Zip = EdexMLSchema.Unzip("EdexML.xsl")

        Dim xsl As New XmlDocument
        xsl.LoadXml(z.ZippedItems("EdexML.xsl").GetContent(System.Text.Encoding.UTF8))

        transform = New XslTransform
        transform.Load(xsl, Nothing, Nothing)
        mstream = New MemoryStream
        ' Passing Nothing as the encoding makes XmlTextWriter write UTF-8. The XML declaration is
        ' added by hand to the transformed text afterwards.
        writer = New XmlTextWriter(mstream, Nothing)
        writer.Formatting = Formatting.Indented
        myDocument = New XPathDocument(New XmlTextReader(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(s))))
        transform.Transform(myDocument, Nothing, writer, Nothing)
        writer.Close()
        s = "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & System.Text.Encoding.UTF8.GetString(mstream.ToArray())

        ' Turns a groep element that contains only a line break and indentation into a
        ' self-closing tag. The indent is 3 or 4 levels, each level being Indentation copies of
        ' IndentChar; with the defaults of 2 spaces, that is 6 or 8 spaces.
        s = s.Replace(">" & vbCrLf & Space(3).Replace(" ", StrDup(writer.Indentation, writer.IndentChar)) & "</groep>", "/>")
        s = s.Replace(">" & vbCrLf & Space(4).Replace(" ", StrDup(writer.Indentation, writer.IndentChar)) & "</groep>", "/>")

        Return s
    End Function

    ''' <summary>
    ''' Writes the same text that GetXml returns to fileName, encoded as UTF-8.
    ''' </summary>
    Public Sub WriteXml(ByVal fileName As String)
        FileIO.WriteFile(fileName, GetXml, False, System.Text.Encoding.UTF8)
    End Sub

#Region "DataTables"

    ''' <summary>
    ''' Column names match the child elements of school, because Load copies them by name and GetXml
    ''' writes them back under the same names.
    ''' </summary>
    Public Shared Function CreateSchool() As DataTable
        Dim dt As DataTable
        dt = New DataTable("school")
        dt.Columns.Add("schooljaar", GetType(System.String))
        dt.Columns.Add("brincode", GetType(System.String))
        dt.Columns.Add("dependancecode", GetType(System.String))
        dt.Columns.Add("schoolkey", GetType(System.String))
        dt.Columns.Add("aanmaakdatum", GetType(System.String))
        dt.Columns.Add("auteur", GetType(System.String))
        dt.Columns.Add("xsdversie", GetType(System.String))
        dt.Columns.Add("commentaar", GetType(System.String))
        Return dt
    End Function

    ''' <summary>
    ''' Because key maps to an attribute, it is written as &lt;groep key="..."&gt;. Because
    ''' h_regelnr is hidden, the line number is never written to XML and serves only the
    ''' business-rule log.
    ''' </summary>
    Public Shared Function CreateGroep() As DataTable
        Dim dt As DataTable
        dt = New DataTable("groep")
        dt.Columns.Add("key", GetType(System.String))
        dt.Columns.Add("naam", GetType(System.String))
        dt.Columns.Add("jaargroep", GetType(System.String))
        dt.Columns.Add("mutatiedatum", GetType(System.String))
        dt.Columns.Add("schooljaar", GetType(System.String))
        dt.Columns.Add("h_regelnr", GetType(System.Int32))
        dt.Columns("key").ColumnMapping = MappingType.Attribute
        dt.Columns("h_regelnr").ColumnMapping = MappingType.Hidden
        Return dt
    End Function

    ''' <summary>
    ''' Every child element name that Load copies for a pupil must exist here, or Load throws.
    ''' toevoegingen has no column and is skipped there.
    ''' </summary>
    Public Shared Function CreateLeerling() As DataTable
        Dim dt As DataTable
        dt = New DataTable("leerling")
        dt.Columns.Add("key", GetType(System.String))
        dt.Columns.Add("achternaam", GetType(System.String))
        dt.Columns.Add("voorvoegsel", GetType(System.String))
        dt.Columns.Add("voorletters-1", GetType(System.String))
        dt.Columns.Add("roepnaam", GetType(System.String))
        dt.Columns.Add("geboortedatum", GetType(System.String))
        dt.Columns.Add("geslacht", GetType(System.String))
        dt.Columns.Add("groep", GetType(System.String))
        dt.Columns.Add("jaargroep", GetType(System.String))
        dt.Columns.Add("etniciteit", GetType(System.String))
        dt.Columns.Add("land", GetType(System.String))
        dt.Columns.Add("land_vader", GetType(System.String))
        dt.Columns.Add("land_moeder", GetType(System.String))
        dt.Columns.Add("sofinummer", GetType(System.String))
        dt.Columns.Add("onderwijsnummer", GetType(System.String))
        dt.Columns.Add("gewicht_nieuw", GetType(System.String))
        dt.Columns.Add("gewicht", GetType(System.String))
        dt.Columns.Add("postcodenl", GetType(System.String))
        dt.Columns.Add("postcodeoverig", GetType(System.String))
        dt.Columns.Add("instroomdatum", GetType(System.String))
        dt.Columns.Add("uitstroomdatum", GetType(System.String))
        dt.Columns.Add("mutatiedatum", GetType(System.String))
        dt.Columns.Add("schooljaar", GetType(System.String))
        dt.Columns.Add("h_regelnr", GetType(System.Int32))
        dt.Columns("key").ColumnMapping = MappingType.Attribute
        dt.Columns("h_regelnr").ColumnMapping = MappingType.Hidden
        Return dt
    End Function

    ''' <summary>
    ''' The groepen column stays empty after Load, because teacher-group links are stored in the
    ''' LeerkrachtGroep table.
    ''' </summary>
    Public Shared Function CreateLeerkracht() As DataTable
        Dim dt As DataTable
        dt = New DataTable("leerkracht")
        dt.Columns.Add("key", GetType(System.String))
        dt.Columns.Add("achternaam", GetType(System.String))
        dt.Columns.Add("voorvoegsel", GetType(System.String))
        dt.Columns.Add("voorletters-1", GetType(System.String))
        dt.Columns.Add("roepnaam", GetType(System.String))
        dt.Columns.Add("groepen", GetType(System.String))
        dt.Columns.Add("mutatiedatum", GetType(System.String))
        dt.Columns.Add("h_regelnr", GetType(System.Int32))
        dt.Columns("key").ColumnMapping = MappingType.Attribute
        dt.Columns("h_regelnr").ColumnMapping = MappingType.Hidden
        Return dt
    End Function

    ''' <summary>
    ''' Both keys are written as child elements instead of attributes. Load does not set schooljaar
    ''' or h_regelnr for link rows.
    ''' </summary>
    Public Shared Function CreateLeerkrachtGroep() As DataTable
        Dim dt As DataTable
        dt = New DataTable("leerkracht_groep")
        dt.Columns.Add("key_leerkracht", GetType(System.String))
        dt.Columns.Add("key_groep", GetType(System.String))
        dt.Columns.Add("schooljaar", GetType(System.String))
        dt.Columns.Add("h_regelnr", GetType(System.Int32))
        dt.Columns("key_leerkracht").ColumnMapping = MappingType.Element
        dt.Columns("key_groep").ColumnMapping = MappingType.Element
        dt.Columns("h_regelnr").ColumnMapping = MappingType.Hidden
        Return dt
    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' Always returns row zero, which exists because Clear adds it.
    ''' </summary>
    Public Overridable ReadOnly Property School() As DataRow
        Get
            Return _dtSchool.Rows(0)
        End Get
    End Property

    ''' <summary>
    ''' Returns the live table, not a copy, so changes made by callers show up in CheckBusinessRules
    ''' and GetXml.
    ''' </summary>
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

#End Region

End Class
