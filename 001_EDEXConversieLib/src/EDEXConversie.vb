Imports System.Xml
Imports System.Text.RegularExpressions
Imports EDEXConversieLib.EdexLog

Public Class EdexConversie

    ''' <summary>
    ''' Structuur om aantallen in op te slaan
    ''' </summary>
    Public Structure Aantal
        Public Oud As Integer
        Public Nieuw As Integer
        Public Info As Integer
        Public Waarschuwing As Integer
        Public Fout As Integer

        Public Sub Reset()
            Oud = 0
            Nieuw = 0
            Info = 0
            Waarschuwing = 0
            Fout = 0
        End Sub
    End Structure

#Region "Declarations"

    ' Variable to store exceptionmessage to
    Private _ExceptionMessage As String

    ' Variable to hold the logging collection
    Private _EDEXLogCollection As New EdexLogCollection

    ' Value meaning wether the XSD files must be copied or not
    Private _CopyXSDs As Boolean = False

    ' Variable to store EDEX2000 data in
    Private _edex2000Data As New Edex2000Data

    ' Variable to store EDEXML data in
    Private _edexMLData As New EdexMLData

    ' Counters for number of entries in all source and target tables
    Private _AantalLL As Aantal
    Private _AantalGR As Aantal
    Private _AantalLK As Aantal
    Private _AantalLG As Aantal

    ' Holds the output of the conversion in XML format
    Private _EdexMLOutput As String

#End Region

#Region "List of Edex XSD types that need data type checking"

    ' Schooljaar
    Private schooljaarArr As String()

    ' Etniciteit codes
    Private etniciteitArr As String()

    ' LrlGewicht codes
    Private lrlgewichtArr As String()

    ' Jaargroep codes
    Private jaargroepArr As String()

    ' Land codes
    Private landArr As String()

    ' Geslacht codes
    Private geslachtArr As String()

#End Region

#Region "Lookup lists for PK and FK's"

    ' List containing all group keys 
    Private grKeyList As New ArrayList

    ' List containing all leerkracht keys
    Private lkKeyList As New ArrayList

#End Region

#Region "Lookup lists for all Schooljaar, Brincode and Dependancecodes"

    Private schooljaarFilter As String

    ' List containing all found schooljaren
    Private schooljaarList As New ArrayList

    ' List containing all found brincodes
    Private brincodeList As New ArrayList

    ' List containing all found dependancecodes
    Private dependancecodeList As New ArrayList

#End Region

#Region "XmlNodes for quick key Coding/Decoding"

    Private xnJaargroep As XmlNode
    Private xnEtniciteit As XmlNode
    Private xnLrlGewicht As XmlNode
    Private xnGeslacht As XmlNode
    Private xnLand As XmlNode

#End Region

#Region "Properties"

    ''' <summary>
    ''' Exceptionmessage
    ''' </summary>
    ''' <value>The last message text of the Exception</value>
    Public ReadOnly Property ExceptionMessage() As String
        Get
            Return _ExceptionMessage
        End Get
    End Property

    ''' <summary>
    ''' Log information
    ''' </summary>
    Public ReadOnly Property EDEXLogCollection() As EdexLogCollection
        Get
            Return _EDEXLogCollection
        End Get
    End Property

    ''' <summary>
    ''' Value meaning wether the XSD files must be copied or not
    ''' </summary>
    Public Property CopyXSDs() As Boolean
        Get
            Return _CopyXSDs
        End Get

        Set(ByVal Value As Boolean)
            _CopyXSDs = Value
        End Set
    End Property

    ''' <summary>
    ''' Get the present EDEXML data
    ''' </summary>
    ''' <value>EDEXMLData object</value>
    ''' <remarks>Only Read-Only.
    ''' The EDEXML data is generated and filled
    ''' when calling the Convert method</remarks>
    Public ReadOnly Property EdexMLData() As EdexMLData
        Get
            Return _edexMLData
        End Get
    End Property

    ''' <summary>
    ''' Get the Edex2000 data
    ''' </summary>
    ''' <value>Edex2000Data object</value>
    ''' <remarks>Only Read-Only
    ''' Edex2000 data should be added to the EdexObject
    ''' directly by calling the FillLeeringlingTabel or other
    ''' table specific methods 
    ''' </remarks>
    Public ReadOnly Property Edex2000Data() As Edex2000Data
        Get
            Return _edex2000Data
        End Get
    End Property

    Public ReadOnly Property AantalLL() As Aantal
        Get
            Return _AantalLL
        End Get
    End Property

    Public ReadOnly Property AantalGR() As Aantal
        Get
            Return _AantalGR
        End Get
    End Property

    Public ReadOnly Property AantalLK() As Aantal
        Get
            Return _AantalLK
        End Get
    End Property

    Public ReadOnly Property AantalLG() As Aantal
        Get
            Return _AantalLG
        End Get
    End Property

    ''' <summary>
    ''' Get the output of the conversion
    ''' </summary>
    ''' <value>XML string with EDEXML content</value>
    ''' <remarks>Only Read-Only. Filled after calling the Convert method</remarks>
    Public ReadOnly Property EdexMLOutput() As String
        Get
            Return _EdexMLOutput
        End Get
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Public Sub New()

        ' Load the enumeration values of EDEX types befor they are used in loading conversion tables
        LoadEnumValuesOfEdexTypes()

        ' Load the conversion tables
        LaadConversieTabellen()

        ' This needs schooljaarArr, which is filled by LoadEnumValuesOfEdexTypes above.
        _edex2000Data.GeldigeSchooljaren = schooljaarArr

    End Sub

#End Region

#Region "Other Public methods"

    ''' <summary>
    ''' Get the Groepstabel from Edex2000 file
    ''' </summary>
    ''' <remarks>
    ''' The calling program can use this to create a webpage
    ''' to let the user assign a new schooljaar to the data
    ''' </remarks>
    Public Sub GetGroepen()
        ' The rows are filtered against the schooljaarFilter left by the last CleanEdexData call.
        _edex2000Data.Groep.Rows.Clear()
        _edexMLData.Groep.Rows.Clear()
        _AantalGR.Reset()

        If Not _edex2000Data.EdexGRBestand Is Nothing Then
            _edex2000Data.FillGroep()
        End If

        ' Fill a "new version" of the Edex2000 data table with GR rows
        FillTypedDatatableGR()

    End Sub

    ''' <summary>
    ''' Converts the Edex2000 data tables into EdexMLData datatables and
    ''' creates the output string
    ''' </summary>
    ''' <param name="schooljaar">Schooljaar</param>
    Public Function Converteer(ByVal schooljaar As String) As Boolean

        ' Clear log collection
        _EDEXLogCollection.Clear()
        _EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.StartConversie, EdexLog.EDEXTabelEnum.Onbekend, 0, 0, "Set EDEX2000 bestanden in map '" & _edex2000Data.EDEXMapNaam & "' [" & Format(Date.Now, LvsDbDatumTijdFormaat) & "]"))

        ' Load all Edex2000 data
        _edex2000Data.ReadEDEXOud()

        ' Now convert the data
        If Not CleanEdexData(schooljaar) Then Return False

        ' Get the XML output
        _EdexMLOutput = _edexMLData.GetXml()

        ' Get the counters of converted values
        Dim xd As New XmlDocument
        xd.LoadXml(_EdexMLOutput)
        ' The counts are taken from the generated XML, so they reflect exactly what was written,
        ' including renamed keys. Teacher-group links sit under each leerkracht.
        _AantalLL.Nieuw = xd.SelectNodes("/EDEX/leerlingen/leerling").Count
        _AantalGR.Nieuw = xd.SelectNodes("/EDEX/groepen/groep").Count
        _AantalLK.Nieuw = xd.SelectNodes("/EDEX/leerkrachten/leerkracht").Count
        _AantalLG.Nieuw = xd.SelectNodes("/EDEX/leerkrachten/leerkracht/groepen/groep").Count

        _EDEXLogCollection.Add(New EdexLog(EdexLog.EDEXLogEnum.StopConversie, EdexLog.EDEXTabelEnum.Onbekend, 0, 0, "[" & Format(Date.Now, LvsDbDatumTijdFormaat) & "]"))

        Return True

    End Function

    Public Function CleanEdexData(ByVal schooljaar As String) As Boolean

        ' Clear class variables
        _ExceptionMessage = ""
        _edexMLData = New EdexMLData
        _AantalLL.Reset()
        _AantalGR.Reset()
        _AantalLK.Reset()
        _AantalLG.Reset()
        _EdexMLOutput = Nothing
        schooljaarList.Clear()
        brincodeList.Clear()
        dependancecodeList.Clear()

        ' Get the given school year
        Dim isValid As Boolean = False
        ' CheckSchooljaar sets the flag only for a non-blank year that is not in the schema's
        ' schooljaar list. That case is rejected here.
        CheckSchooljaar(schooljaar, isValid)
        If isValid Then
            _ExceptionMessage = "Opgegeven schooljaar is niet geldig"
            Return False
        End If
        schooljaarFilter = schooljaar

        ' First clear the key arraylist used for PKey and FKey checking
        grKeyList.Clear()
        lkKeyList.Clear()

        ' Create a typed Datatable object for GR
        FillTypedDatatableGR()

        ' Create a typed Datatable object for LL
        FillTypedDatatableLL()

        ' Create a typed Datatable object for LK
        FillTypedDatatableLK()

        ' Create a typed Datatable object for LG
        FillTypedDatatableLG()

        ' Create a node for SCH info
        FillTypedDatatableSCH()

        Return True

    End Function

#End Region

#Region "Private methods"

#Region "Routines for filling the typed Datatables"

    Private Sub FillTypedDatatableLL()

        Dim doRow As Boolean
        Dim postcodenlChanged As Boolean = False

        If _edex2000Data.Leerling.Rows.Count = 0 Then Exit Sub

        ' LAP all rows and try to convert the values into EDEXML data types
        ' and insert the values into the typed Datatable
        Dim drw As DataRow
        Dim regelnr As Integer
        Dim schooljaar As Object
        Dim orgValue As String
        Dim oldRow As DataRow
        Dim newValue As Object

        For Each oldRow In _edex2000Data.Leerling.Rows
            regelnr = CType(oldRow.Item("h_edex_regelnr"), Integer)
            _AantalLL.Oud += 1

            ' only process the row when it has the requested schooljaar
            doRow = True
            ' logChanges False keeps an invalid schooljaar from being logged here and again when
            ' the column is filled below.
            schooljaar = ConvValue("edex_schooljaar", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL, , orgValue, False)
            ' A missing or unknown schooljaar converts to DBNull, so that row is not filtered out.
            ' Only a valid year that differs from the requested one excludes the row.
            If Not schooljaar Is DBNull.Value Then
                If Not schooljaar.ToString = schooljaarFilter Then doRow = False
            End If
            If doRow Then
                ' Rows flagged as duplicates in the source are skipped without a log entry, but
                ' they are still counted in Oud.
                If CType(oldRow.Item("h_edex_dubbel"), Boolean) Then doRow = False
            End If

            If doRow Then
                drw = _edexMLData.Leerling.NewRow

                ' Key
                drw.Item("key") = CheckPKey(oldRow.Item("edex_leerlingkey").ToString, regelnr)

                ' Achternaam
                drw.Item("achternaam") = ConvValue("edex_achternaam", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Voorvoegsel
                drw.Item("voorvoegsel") = ConvValue("edex_voorvoegsel", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Roepnaam
                drw.Item("roepnaam") = ConvValue("edex_roepnaam", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Geboortedatum
                drw.Item("geboortedatum") = ConvValue("edex_geboortedatum", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Geslacht
                drw.Item("geslacht") = ConvValue("edex_geslacht", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Groep
                drw.Item("groep") = ConvValue("edex_groepskey", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Etniciteit
                drw.Item("etniciteit") = ConvValue("edex_etniciteit", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Land
                drw.Item("land") = ConvValue("edex_land", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' SoFiNummer
                drw.Item("sofinummer") = ConvValue("edex_sofinummer", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Gewicht
                drw.Item("gewicht") = ConvValue("edex_gewicht", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Postcodenl
                newValue = ConvValue("edex_postcodenl", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL, postcodenlChanged)
                ' An invalid postcodenl is kept as raw trimmed text in postcodeoverig instead of
                ' being lost.
                If Not postcodenlChanged Then
                    drw.Item("postcodenl") = newValue
                Else
                    drw.Item("postcodeoverig") = oldRow.Item("edex_postcodenl").ToString.Trim
                End If

                ' Postcodeoverig, PeilDatum en PeilLeerjaar zijn niet gevuld

                ' Instoomdatum
                drw.Item("instroomdatum") = ConvValue("edex_instroomdatum", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' UitStroomDatum
                drw.Item("uitstroomdatum") = ConvValue("edex_uitstroomdatum", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL)

                ' Schooljaar
                drw("schooljaar") = ConvValue("edex_schooljaar", oldRow, EDEXTabelEnum.Leerling, regelnr, _AantalLL, , orgValue)

                ' Remember Schooljaar and Brincode for generating SCH info
                CheckSchooljaarAndBrincode(drw("schooljaar"), oldRow("edex_brincode"), oldRow("edex_dependancecode"))

                drw("h_regelnr") = oldRow("h_edex_regelnr")

                ' Check if either achternaam or roepnaam is filled
                If drw("achternaam") Is DBNull.Value And drw("roepnaam") Is DBNull.Value Then
                    _AantalLL.Fout += 1
                    _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.RegelVerwijderd, EDEXTabelEnum.Leerling, regelnr, 0, "Roepnaam en Achternaam beiden niet ingevuld"))
                    doRow = False
                End If

                ' Check if Groep exists in the Groep table
                ' But ignore empty groups and groups that do not exist 
                If doRow AndAlso drw("groep").ToString.Length > 0 Then
                    ' Group keys went through CheckKey on both sides, so "007" here matches "7" in
                    ' the Groep table. Only keys that were unique for this year are in grKeyList.
                    If grKeyList.IndexOf(drw("groep")) < 0 Then

                        _AantalLL.Waarschuwing += 1
                        _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.KeyOngelding, EDEXTabelEnum.Leerling, regelnr, 0, "Ongeldige Groepskey is gewist: '" & drw("groep").ToString & "'"))
                        drw("groep") = DBNull.Value
                    End If
                Else
                    drw("groep") = DBNull.Value
                End If


                If doRow Then
                    _edexMLData.Leerling.Rows.Add(drw)
                End If

            End If

        Next

        ' Passing Nothing means pupil keys are made unique but not collected, because no other
        ' table refers to pupils.
        RemoveDoubleKeys(_edexMLData.Leerling, EDEXTabelEnum.Leerling, Nothing, _AantalLL)

    End Sub

    Private Sub FillTypedDatatableGR()

        Dim doRow As Boolean
        Dim drw As DataRow
        Dim jaargroep As String
        Dim regelnr As Integer
        Dim schooljaar As Object
        Dim orgValue As String

        If _edex2000Data.Groep.Rows.Count = 0 Then Exit Sub

        For Each oldRow As DataRow In _edex2000Data.Groep.Rows
            regelnr = CType(oldRow.Item("h_edex_regelnr"), Integer)
            _AantalGR.Oud += 1

            ' only process the row when it has the requested schooljaar
            doRow = True
            schooljaar = ConvValue("edex_schooljaar", oldRow, EDEXTabelEnum.Groep, regelnr, _AantalGR, , orgValue, False)
            If Not schooljaar Is DBNull.Value Then
                If Not schooljaar.ToString = schooljaarFilter Then doRow = False
            End If
            If doRow Then
                If CType(oldRow.Item("h_edex_dubbel"), Boolean) Then doRow = False
            End If

            If doRow Then
                drw = _edexMLData.Groep.NewRow

                ' Key
                drw.Item("key") = CheckPKey(oldRow.Item("edex_groepskey").ToString, regelnr)

                ' Naam
                drw.Item("naam") = ConvValue("edex_naam", oldRow, EDEXTabelEnum.Groep, regelnr, _AantalGR)

                ' Jaargroep
                drw.Item("jaargroep") = ConvValue("edex_jaargroep", oldRow, EDEXTabelEnum.Groep, regelnr, _AantalGR, , jaargroep, True)

                ' Schooljaar
                drw.Item("schooljaar") = ConvValue("edex_schooljaar", oldRow, EDEXTabelEnum.Groep, regelnr, _AantalGR, , orgValue)

                ' Remember Schooljaar and Brincode for generating SCH info
                CheckSchooljaarAndBrincode(drw("schooljaar"), oldRow("edex_brincode"), oldRow("edex_dependancecode"))

                drw.Item("h_regelnr") = oldRow.Item("h_edex_regelnr")

                ' Check for not-null constraints
                doRow = True
                If drw.Item("naam") Is DBNull.Value Then
                    _AantalGR.Fout += 1
                    _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.RegelVerwijderd, EDEXTabelEnum.Groep, regelnr, 0, "Naam niet gevuld"))
                    doRow = False
                End If
                If doRow Then
                    ' An unknown jaargroep converts to DBNull, so such a group is removed here
                    ' rather than given a default.
                    If drw.Item("jaargroep") Is DBNull.Value Then
                        _AantalGR.Fout += 1
                        _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.RegelVerwijderd, EDEXTabelEnum.Groep, regelnr, 0, "Jaargroep niet gevuld"))
                        doRow = False
                    End If
                End If

                If doRow Then
                    _edexMLData.Groep.Rows.Add(drw)
                End If

            End If

        Next

        ' Now remove double keys
        RemoveDoubleKeys(_edexMLData.Groep, EDEXTabelEnum.Groep, grKeyList, _AantalGR)


    End Sub

    Private Sub FillTypedDatatableLK()

        Dim doRow As Boolean
        Dim drw As DataRow
        Dim regelnr As Integer

        If _edex2000Data.Leerkracht.Rows.Count = 0 Then Exit Sub

        ' LAP all rows and try to convert the values into EDEXML data types
        ' and insert the values into the typed Datatable
        For Each oldRow As DataRow In _edex2000Data.Leerkracht.Rows
            regelnr = CType(oldRow.Item("h_edex_regelnr"), Integer)
            _AantalLK.Oud += 1

            ' only process when it is not a double row
            doRow = True
            ' Teachers are not filtered on schooljaar. Every non-duplicate row is processed.
            If CType(oldRow.Item("h_edex_dubbel"), Boolean) Then doRow = False

            If doRow Then
                drw = _edexMLData.Leerkracht.NewRow

                ' Key
                drw.Item("key") = CheckPKey(oldRow.Item("edex_leerkrachtkey").ToString, regelnr)

                ' Achternaam
                drw.Item("achternaam") = ConvValue("edex_achternaam", oldRow, EDEXTabelEnum.Leerkracht, regelnr, _AantalLK)

                ' Voorvoegsel
                drw.Item("voorvoegsel") = ConvValue("edex_voorvoegsel", oldRow, EDEXTabelEnum.Leerkracht, regelnr, _AantalLK)

                ' Roepnaam
                drw.Item("roepnaam") = ConvValue("edex_roepnaam", oldRow, EDEXTabelEnum.Leerkracht, regelnr, _AantalLK)

                ' Remember Schooljaar and Brincode for generating SCH info
                CheckSchooljaarAndBrincode(System.DBNull.Value, oldRow("edex_brincode"), oldRow("edex_dependancecode"))

                drw("h_regelnr") = oldRow("h_edex_regelnr")

                ' Check if either achternaam or roepnaam is filled
                If drw("achternaam") Is DBNull.Value And drw("roepnaam") Is DBNull.Value Then
                    _AantalLK.Fout += 1
                    _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.RegelVerwijderd, EDEXTabelEnum.Leerkracht, regelnr, 0, "Roepnaam en Achternaam beiden niet ingevuld"))
                    doRow = False
                End If

                If doRow Then
                    _edexMLData.Leerkracht.Rows.Add(drw)
                End If

            End If

        Next

        RemoveDoubleKeys(_edexMLData.Leerkracht, EDEXTabelEnum.Leerkracht, lkKeyList, _AantalLK)

    End Sub

    Private Sub FillTypedDatatableLG()

        Dim doRow As Boolean
        Dim drw As DataRow
        Dim schooljaar As Object
        Dim orgValue As String
        Dim regelnr As Integer

        If _edex2000Data.LeerkrachtGroep.Rows.Count = 0 Then Exit Sub

        ' LAP all rows and try to convert the values into EDEXML data types
        ' and insert the values into the typed Datatable
        For Each oldRow As DataRow In _edex2000Data.LeerkrachtGroep.Rows
            regelnr = CType(oldRow.Item("h_edex_regelnr"), Integer)
            _AantalLG.Oud += 1

            ' only process the row when it has the requested schooljaar
            doRow = True
            schooljaar = ConvValue("edex_schooljaar", oldRow, EDEXTabelEnum.LeerkrachtGroep, regelnr, _AantalLG, , orgValue, False)
            If Not schooljaar Is DBNull.Value Then
                If Not schooljaar.ToString = schooljaarFilter Then doRow = False
            End If
            If doRow Then
                ' Unlike the other tables, a duplicate link row is counted as an error and logged.
                If CType(oldRow.Item("h_edex_dubbel"), Boolean) Then
                    _AantalLG.Fout += 1
                    _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.RegelVerwijderd, EDEXTabelEnum.LeerkrachtGroep, regelnr, 0, "Dubbele regel"))
                    doRow = False
                End If
            End If

            If doRow Then
                drw = _edexMLData.LeerkrachtGroep.NewRow

                ' key_leerkracht
                drw.Item("key_leerkracht") = ConvValue("edex_leerkrachtkey", oldRow, EDEXTabelEnum.LeerkrachtGroep, regelnr, _AantalLG)

                ' key_groep
                drw.Item("key_groep") = ConvValue("edex_groepskey", oldRow, EDEXTabelEnum.LeerkrachtGroep, regelnr, _AantalLG)

                ' Schooljaar
                drw.Item("schooljaar") = ConvValue("edex_schooljaar", oldRow, EDEXTabelEnum.LeerkrachtGroep, regelnr, _AantalLG, , orgValue, True)

                ' Remember Schooljaar and Brincode for generating SCH info
                CheckSchooljaarAndBrincode(drw("schooljaar"), oldRow("edex_brincode"), oldRow("edex_dependancecode"))

                drw("h_regelnr") = oldRow("h_edex_regelnr")

                If doRow Then

                    ' Check if Leerkracht exists in the Leerkracht table
                    If lkKeyList.IndexOf(drw.Item("key_leerkracht")) < 0 Then
                        ' Skip rows that do not have a valid Leerkrachtkey
                        _AantalLG.Fout += 1
                        _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.RegelVerwijderd, EDEXTabelEnum.LeerkrachtGroep, regelnr, 0, "Ongeldige Leerkrachtkey '" & drw.Item("key_leerkracht").ToString & "'"))
                        doRow = False
                    End If

                    ' Check if Groep exists in the Groep table
                    If doRow Then
                        If grKeyList.IndexOf(drw.Item("key_groep")) < 0 Then
                            ' Skip rows that do not have a valid Groepskey
                            _AantalLG.Fout += 1
                            _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.RegelVerwijderd, EDEXTabelEnum.LeerkrachtGroep, regelnr, 0, "Ongeldige Groepskey '" & drw.Item("key_groep").ToString & "'"))
                            doRow = False
                        End If
                    End If

                    If doRow Then _edexMLData.LeerkrachtGroep.Rows.Add(drw)

                End If

            End If

        Next

    End Sub

    Private Sub FillTypedDatatableSCH()

        Dim dtm As String
        Dim drw As DataRow

        ' Create new datetime stamp
        dtm = Date.Now.ToString(XMLDatumTijdFormaat)

        ' Create the row
        drw = _edexMLData.School
        ' School is a single row of the EDEXML data, so this writes into it directly.
        drw("schooljaar") = schooljaarFilter

        ' Brincode - only if there is exactly 1 brincode present in the Edex2000 tables
        If brincodeList.Count = 1 Then
            drw("brincode") = CheckBrincode(brincodeList.Item(0).ToString, False)
            ' Dependancecode - only if there is exactly 1 dependancecode present in the Edex2000 tables
            If dependancecodeList.Count = 1 Then
                drw("dependancecode") = CheckDependancecode(dependancecodeList.Item(0).ToString, False)
            End If
        End If

        drw("aanmaakdatum") = dtm
        drw("auteur") = "Edex2XML toolkit"
        drw("xsdversie") = "1.03"
        drw("commentaar") = "Conversie EDEX2000 -> EDEXML V1.03"

    End Sub

#End Region

    ''' <summary>
    ''' Checks if datatable contains double keys and removes or replaces them
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="tabel"></param>
    ''' <param name="list">Optional list of keys. Double keys are removed from list</param>
    Private Sub RemoveDoubleKeys(ByVal dt As DataTable, ByVal tabel As EDEXTabelEnum, ByVal list As ArrayList, ByRef aantal As Aantal)

        Dim keyListTmp As New ArrayList
        Dim dubbelKeyList As New ArrayList
        Dim drwV As DataRowView
        Dim drw As DataRow

        ' First make a list of all double keys
        dt.DefaultView.Sort = "key"
        For Each drwV In dt.DefaultView

            ' Check if key appeared earlier in keylist
            If keyListTmp.Contains(drwV("key").ToString) Then

                ' They key has a double, so add it to the double key list
                ' BE AWARE that it is possible there are not just 2 but more than 2 identical
                ' keys. So first check if not already in Dubble keylist
                If Not dubbelKeyList.Contains(drwV("key").ToString) Then
                    dubbelKeyList.Add(drwV("key").ToString)
                    ' Key is no longer unique. Should be removed from the list
                    If Not list Is Nothing Then
                        ' Only the first occurrence was added to the list, so a single Remove
                        ' takes the key out completely. A key seen three or more times is removed
                        ' only once because of the check above.
                        list.Remove(drwV("key").ToString)
                    End If
                End If

            Else
                ' ADD KEY to UniqueKeyList
                keyListTmp.Add(drwV("key").ToString)
                If Not list Is Nothing Then
                    ' Unique key should be added to check list
                    ' The Groepskey is not just the Unique schoolkey alone, but is unique for a school year and Brincode
                    list.Add(drwV("key"))
                End If
            End If

        Next

        ' Now replace double keys with a dummy key
        If dubbelKeyList.Count > 0 Then

            Dim keyOud As String

            For Each drw In dt.Rows
                If dubbelKeyList.Contains(drw("key").ToString) Then

                    keyOud = drw("key").ToString
                    drw("key") = "#" & Format(drw("h_regelnr"), "000")

                    aantal.Waarschuwing += 1
                    _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.KeyOngelding, tabel, CInt(drw("h_regelnr")), 0, "Dubbele key '" & keyOud & "' is omgezet naar dummy key '" & drw("key").ToString & "'."))

                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' Check wether both Schooljaar and Brincode have a value
    ''' Both value are remembered in a arraylist for later use
    ''' </summary>
    ''' <param name="schooljaar"></param>
    ''' <param name="brincode"></param>
    Private Sub CheckSchooljaarAndBrincode(ByVal schooljaar As Object, ByVal brincode As Object, ByVal dependancecode As Object)

        ' Search the array schooljaar
        ' If the schooljaar is not present, add it
        If Not schooljaar Is DBNull.Value Then
            If schooljaarList.IndexOf(schooljaar) < 0 Then
                schooljaarList.Add(schooljaar)
            End If
        End If

        ' Search the array brincode
        ' If the brincode is not present, add it
        If brincode.ToString.Length = 4 Then
            If brincodeList.IndexOf(brincode) < 0 Then
                brincodeList.Add(brincode)
            End If
        End If

        ' Search the array dependancecode
        ' If the dependancecode is not present, add it
        If dependancecode.ToString.Length > 0 Then
            If dependancecodeList.IndexOf(dependancecode) < 0 Then
                dependancecodeList.Add(dependancecode)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Search the XSD files which contain the EDEX types and extract all enumeration 
    ''' values. Put them into a string array for check purposes
    ''' </summary>
    Private Sub LoadEnumValuesOfEdexTypes()

        ' First check the types that can change from year to year
        Dim zip As EDEXConversieLib.Zip.Zip = EdexMLSchema.Unzip("EDEXML.types.variabel.xsd|EDEXML.types.vast.xsd")
        Dim xdVariabel As New XmlDocument
        xdVariabel.LoadXml(zip.ZippedItems("EDEXML.types.variabel.xsd").GetContent(Text.Encoding.UTF8))
        Dim nsmgrVariabel As New XmlNamespaceManager(xdVariabel.NameTable)
        nsmgrVariabel.AddNamespace("xs", "http://www.w3.org/2001/XMLSchema")

        schooljaarArr = GetEnumValues("EDEXSchooljaarType", xdVariabel, nsmgrVariabel)

        etniciteitArr = GetEnumValues("EDEXEtniciteitType", xdVariabel, nsmgrVariabel)
        lrlgewichtArr = GetEnumValues("EDEXLrlGewichtType", xdVariabel, nsmgrVariabel)
        jaargroepArr = GetEnumValues("EDEXJaargroepType", xdVariabel, nsmgrVariabel)
        landArr = GetEnumValues("EDEXLandType", xdVariabel, nsmgrVariabel)

        Dim xdVast As New XmlDocument
        xdVast.LoadXml(zip.ZippedItems("EDEXML.types.vast.xsd").GetContent(Text.Encoding.UTF8))
        Dim nsmgrVast As New XmlNamespaceManager(xdVast.NameTable)
        nsmgrVast.AddNamespace("xs", "http://www.w3.org/2001/XMLSchema")

        geslachtArr = GetEnumValues("EDEXGeslachtType", xdVast, nsmgrVast)

    End Sub

    Private Function GetEnumValues(ByVal edextype As String, ByVal xd As XmlDocument, ByVal nsmgr As XmlNamespaceManager) As String()

        Dim nl As XmlNodeList = xd.SelectNodes("/xs:schema/xs:simpleType[@name = '" & edextype & "']/xs:restriction/xs:enumeration/@value", nsmgr)
        ' When the type has no enumeration values, this gives an empty array, so every non-blank
        ' value then counts as invalid.
        Dim s(nl.Count - 1) As String

        For i As Integer = 0 To nl.Count - 1
            s(i) = nl(i).InnerText
        Next

        Return s

    End Function

    Private Sub LaadConversieTabellen()

        ' Load the conversion tables
        Dim s As System.IO.StreamReader = New System.IO.StreamReader(Me.GetType.Assembly.GetManifestResourceStream(Me.GetType.Namespace & ".ConvEdex.xml"))
        Dim xdKeyConv As New System.Xml.XmlDocument
        xdKeyConv.LoadXml(s.ReadToEnd)
        s.Close()

        ' Load the Xml nodes for all codes that should be translated

        xnJaargroep = xdKeyConv.SelectSingleNode("/Kenmerken/Jaargroep")
        xnEtniciteit = xdKeyConv.SelectSingleNode("/Kenmerken/Etniciteit")
        xnLrlGewicht = xdKeyConv.SelectSingleNode("/Kenmerken/LrlGewicht")
        xnGeslacht = xdKeyConv.SelectSingleNode("/Kenmerken/Geslacht")
        xnLand = xdKeyConv.SelectSingleNode("/Kenmerken/Land")

    End Sub

#Region "Various data conversion methods"

    ' Enumerates possible codes

    Private Enum Code
        code_lvs4
        code_edex2000
        code_edexml
    End Enum

    Private Function GetCode(ByVal xnKenmerk As XmlNode, ByVal codeFrom As Code, ByVal codeTo As Code, ByVal code As String) As String

        ' xnKenmerk = Xml node with code conversion info
        ' codeFrom = the code to convert from
        ' codeTo = the code to convert to
        ' code = the fromcode
        Dim xn As XmlNode

        ' Returns "" when the kenmerk node has no item with this code.
        xn = xnKenmerk.SelectSingleNode(String.Format("item[@" & codeFrom.ToString & " = '{0}']/@" & codeTo.ToString, code))
        If Not xn Is Nothing Then
            Return xn.InnerText
        Else
            Return ""
        End If

    End Function

    Private Function LandCodeFipsToAlpha2(ByVal code As String) As String

        Dim xn As XmlNode

        ' A code without a FIPS mapping is returned unchanged, so a value that is already alpha-2
        ' passes through.
        xn = xnLand.SelectSingleNode(String.Format("item[@lnd_code_fips = '{0}']/@lnd_code_alpha2", code))
        If Not xn Is Nothing Then
            Return xn.InnerText
        Else
            Return code
        End If

    End Function

    Private Function CheckPKey(ByVal value As String, ByVal dummyKeyNr As Integer) As String

        Dim dataChanged As Boolean = False

        If value.Length = 0 Or value = "0" Then
            Return "#" & Format(dummyKeyNr, "000")
        Else
            Return CheckKey(value, dataChanged)
        End If

    End Function

    Private Function CheckKey(ByVal value As String, ByRef dataChanged As Boolean) As String

        ' Called with a Schoolkey or Groepskey or Leerkrachtkey from EDEX2000

        Dim isNumber As Boolean
        Dim orgvalue As String

        ' Convert letters to uppercase
        value = value.ToUpper

        orgvalue = value

        ' Strip the separators from numeric keys
        isNumber = IsNumeric(value)
        ' IsNumeric accepts exponent notation such as "1E5" or "1D5". Those keys are kept as text
        ' instead of being expanded by CLng.
        If isNumber AndAlso value.IndexOf("D") > 0 Then isNumber = False
        If isNumber AndAlso value.IndexOf("E") > 0 Then isNumber = False

        If isNumber Then
            value = value.Replace(",", "")
            value = value.Replace(".", "")
            ' CLng drops leading zeros and the separators were removed first, so "00123" becomes
            ' "123" and "1.234" becomes "1234". Keys written in different ways in different tables
            ' then compare equal.
            value = CStr(CLng(value))
        End If

        ' Key normalisation is never reported as a change.
        dataChanged = False
        Return value

    End Function

    Private Function ConvValue(ByVal columnName As String, ByVal drw As DataRow, ByVal tabel As EDEXTabelEnum, _
                               ByVal regelnr As Integer, ByRef aantal As Aantal, Optional ByRef dataChanged As Boolean = False, _
                               Optional ByRef orgValue As String = "", Optional ByVal logChanges As Boolean = True) As Object

        Dim returnValue As Object
        Dim logLabel As String

        ' The trimmed raw text is passed back through orgValue. Callers use it for the
        ' postcodeoverig fallback and for key checks.
        orgValue = drw.Item(columnName).ToString.Trim

        Select Case columnName

            Case "edex_geboortedatum", "edex_instroomdatum", "edex_uitstroomdatum"
                returnValue = CheckDate(orgValue, dataChanged)

            Case "edex_geslacht"
                returnValue = CheckGeslacht(orgValue, dataChanged)

            Case "edex_etniciteit"
                returnValue = CheckEtniciteit(orgValue, dataChanged)

            Case "edex_land"
                returnValue = CheckLand(orgValue, dataChanged)

            Case "edex_postcodenl"
                returnValue = CheckPostcode(orgValue, dataChanged)
                ' If the postcodenl is invalid then the caller saves it in the postcodeoverig column
                ' and no value is returned
            Case "edex_sofinummer"
                returnValue = CheckSofinummer(orgValue, dataChanged)

            Case "edex_gewicht"
                returnValue = CheckLrlGewicht(orgValue, dataChanged)

            Case "edex_jaargroep"
                returnValue = CheckJaargroep(orgValue, dataChanged)

            Case "edex_schooljaar"
                returnValue = CheckSchooljaar(orgValue, dataChanged)

            Case "edex_leerlingkey", "edex_groepskey", "edex_leerkrachtkey"
                returnValue = CheckKey(orgValue, dataChanged)

            Case Else
                returnValue = CheckString(orgValue)

        End Select

        ' When the data was changed write an info record in the log
        If dataChanged Then
            If logChanges Then
                ' An empty original gives DBNull, whose ToString is "", so nothing is logged and
                ' dataChanged is reset to False. This is why an empty postcodenl stays empty
                ' instead of being moved to postcodeoverig.
                If orgValue <> returnValue.ToString OrElse orgValue.Length > 0 Then
                    Select Case columnName
                        Case "edex_postcodenl"
                            aantal.Info += 1
                            _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.WaardeOngeldig, tabel, regelnr, 0, "Ongeldige Postcodenl '" & orgValue & "' is opgeslagen bij Postcodeoverig"))
                        Case Else
                            aantal.Info += 1
                            logLabel = columnName.Replace("edex_", "")
                            ' This turns the column name into a log label, for example
                            ' "edex_geboortedatum" becomes "Geboortedatum".
                            logLabel = logLabel.Substring(0, 1).ToUpper + logLabel.Substring(1)
                            _EDEXLogCollection.Add(New EdexLog(EDEXLogEnum.WaardeOngeldig, tabel, regelnr, 0, logLabel & " is gecorrigeerd: '" & orgValue & "' -> '" & returnValue.ToString & "'"))
                    End Select
                Else
                    dataChanged = False
                End If
            End If
        End If

        Return returnValue

    End Function

    Private Function CheckString(ByVal value As String) As Object

        If value.Length = 0 Then
            Return DBNull.Value
        Else
            Return value
        End If

    End Function

    Private Function CheckDate(ByVal value As String, ByRef dataChanged As Boolean) As Object

        ' EDEX = DDMMJJJJ
        ' EDEXML = JJJJ-MM-DD

        ' Lvs4 Format = MM/dd/yyyy 

        Dim tempStr As String
        Dim tempYear As String

        dataChanged = False

        If value.Length = 0 Then
            Return DBNull.Value
        End If

        ' Verwijder alle scheidingstekens
        value = value.Replace("-", "")
        value = value.Replace("/", "")

        ' Add or remove the century
        Select Case value.Length
            Case 8
                ' For example, "31-12-2005" becomes "31122005" after the separators are stripped,
                ' and then "2005-12-31".
                tempStr = value.Substring(4) + "-" + value.Substring(2, 2) + "-" + value.Substring(0, 2)
            Case 6
                tempYear = value.Substring(4)
                Try
                    If tempYear.Length = 2 AndAlso IsNumeric(tempYear) Then
                        ' Two-digit years below 30 go to the 2000s, the rest to the 1900s. For
                        ' example, "150685" becomes "1985-06-15" and "010305" becomes
                        ' "2005-03-01".
                        If CInt(tempYear) < 30 Then
                            tempYear = "20" & tempYear
                        Else
                            tempYear = "19" & tempYear
                        End If
                    End If
                Catch ex As Exception
                End Try
                tempStr = tempYear + "-" + value.Substring(2, 2) + "-" + value.Substring(0, 2)

            ' Any length other than 8 or 6 digits after stripping is dropped and counted as a
            ' change.
            Case Else
                ' Illegal length
                dataChanged = True
                Return DBNull.Value
        End Select

        ' Check if it is a correct date
        Try
            Date.Parse(tempStr)
        Catch ex As Exception
            dataChanged = True
            Return DBNull.Value
        End Try

        ' Return the value (now saved as yyyy-mm-dd)
        Select Case value.Length
            Case 8
                Return value.Substring(4, 4) + "-" + value.Substring(2, 2) + "-" + value.Substring(0, 2)
            Case 6
                ' Reached only with a numeric year, because Date.Parse above has already rejected
                ' a non-numeric one. The century rule must stay the same as in the 6-digit branch
                ' above.
                If CInt(value.Substring(4, 2)) < 30 Then
                    Return "20" + value.Substring(4, 2) + "-" + value.Substring(2, 2) + "-" + value.Substring(0, 2)
                Else
                    Return "19" + value.Substring(4, 2) + "-" + value.Substring(2, 2) + "-" + value.Substring(0, 2)
                End If
            Case Else
                ' Illegal length
                dataChanged = True
                Return DBNull.Value
        End Select

    End Function

    Private Function CheckGeslacht(ByVal value As String, ByRef dataChanged As Boolean) As Object

        ' The legacy letters are mapped to the numeric codes. Any other non-blank value not in the
        ' list becomes "0" and is logged.
        Select Case value.ToUpper.Trim

            Case "J"            ' Oud formaat dat nog wel gebruikt wordt
                value = "1"

            Case "M"            ' Oud formaat dat nog wel gebruikt wordt
                value = "2"

            Case "?"            ' Oud formaat dat nog wel gebruikt wordt
                value = "0"

        End Select

        Return CheckEnumValue(geslachtArr, value.ToUpper, "0", dataChanged)

    End Function

    Private Function CheckEtniciteit(ByVal value As String, ByRef dataChanged As Boolean) As Object

        Dim returnValue As Object

        returnValue = CheckEnumValue(etniciteitArr, value, "9", dataChanged)
        ' Cheat: Als value een "?" is dan wordt die omgezet in "9".
        ' Dat zou gezien moeten worden als een wijziging, maar dat is onzin. Daarom DataChanged = False forceren
        If dataChanged AndAlso (value = "?" And returnValue.ToString = "9") Then dataChanged = False

        Return returnValue

    End Function

    Private Function CheckLand(ByVal value As String, ByRef dataChanged As Boolean) As Object

        '' Convert Fips code
        value = LandCodeFipsToAlpha2(value)

        ' An unknown country becomes "?" and is logged as a correction.
        Return CheckEnumValue(landArr, value.ToUpper, "?", dataChanged)

    End Function

    Private Function CheckPostcode(ByVal value As String, ByRef dataChanged As Boolean) As Object

        ' EDEX = 1234AA (voor lvs5, spaties niet in edex)
        ' EDEXML = 1234 AA ?? (voor lvs5, edexml valid)
        ' Lvs4 = 1234 aa
        dataChanged = False

        value = value.Replace(" ", "").Trim
        value = value.ToUpper()

        If value.Length = 6 Then
            ' Because the length is fixed at 6, this unanchored pattern must still cover the whole
            ' value. For example, "1234 ab" becomes "1234AB".
            If Regex.IsMatch(value, "([0-9]{4})([A-Z]{2})") Then
                Return value
            Else
                dataChanged = True
                Return DBNull.Value
            End If
        Else
            ' Illegal length
            dataChanged = True
            Return DBNull.Value
        End If

    End Function

    Private Function CheckBrincode(ByVal value As String, ByRef dataChanged As Boolean) As Object

        ' EDEX = 99XX

        dataChanged = False

        ' Verwijder alle spaties
        value = value.Replace(" ", "").Trim
        value = value.ToUpper()

        If value.Length = 4 Then
            ' Because the length is fixed at 4, the value must be exactly two digits followed by
            ' two letters, for example "12AB".
            If Regex.IsMatch(value, "([0-9]{2})([A-Z]{2})") Then
                Return value
            Else
                dataChanged = True
                Return DBNull.Value
            End If
        Else
            ' Illegal length
            dataChanged = True
            Return DBNull.Value
        End If

    End Function

    Private Function CheckDependancecode(ByVal value As String, ByRef dataChanged As Boolean) As Object

        ' EDEX = DD  ' 2 cijfers

        dataChanged = False

        ' Verwijder alle spaties
        value = value.Replace(" ", "").Trim
        value = value.ToUpper()
        value = Format(value, "00")

        If value.Length = 2 Then
            If Regex.IsMatch(value, "([0-9]{2})") Then
                Return value
            Else
                dataChanged = True
                Return DBNull.Value
            End If
        Else
            ' Illegal length
            dataChanged = True
            Return DBNull.Value
        End If

    End Function

    Private Function CheckSofinummer(ByVal value As String, ByRef dataChanged As Boolean) As Object

        dataChanged = False

        ' Verwijder de punt
        value = value.Replace(".", "").Trim

        ' Check if only nummeric characters
        ' and convert to EdexML format 999999999
        If value.Length = 9 Then
            ' For example, "123.456.789" becomes "123456789". With the length fixed at 9, all
            ' characters must be digits.
            If Regex.IsMatch(value, "([0-9]{9})") Then
                Return value
            Else
                dataChanged = True
                Return DBNull.Value
            End If
        Else
            ' Illegal length
            dataChanged = True
            Return DBNull.Value
        End If

    End Function

    Private Function CheckLrlGewicht(ByVal value As String, ByRef dataChanged As Boolean) As Object

        dataChanged = False

        If value.Trim.Length > 0 Then

            value = value.Replace(",", ".")
            ' A leading "1" is replaced by "0" before formatting. For example, "1" becomes "0",
            ' then "0.00".
            If value.StartsWith("1") Then value = "0" & value.Substring(1)

            If IsNumeric(value) Then
                ' Val always reads "." as the decimal point. Format may write a comma depending on
                ' the culture, so the comma is replaced again.
                value = Format(Val(value), "0.00").Replace(",", ".")
            End If

            ' Als in EDEX2000 de waarde 1 wordt gebruikt, dan moet die omgezet worden in 01.0

        End If

        ' A non-numeric value is checked as is. An unknown value becomes "?".
        Return CheckEnumValue(lrlgewichtArr, value, "?", dataChanged)

    End Function

    Private Function CheckJaargroep(ByVal value As String, ByRef dataChanged As Boolean) As Object


        ' Unknown or blank values become DBNull, which makes FillTypedDatatableGR drop the group.
        Return CheckEnumValue(jaargroepArr, value.ToUpper, DBNull.Value, dataChanged)

    End Function

    Private Function CheckSchooljaar(ByVal value As String, ByRef dataChanged As Boolean) As Object


        ' Unknown or blank values become DBNull.
        Return CheckEnumValue(schooljaarArr, value, DBNull.Value, dataChanged)

    End Function

    Private Function CheckEnumValue(ByVal arr As String(), ByVal value As String, ByVal defaultValue As Object, ByRef dataChanged As Boolean) As Object

        ' Check if value is in Enumeration, otherwise return default Value
        ' EDEX = Nnn   Edexml = ??
        ' Lvs4  = Nnn   Edexml = ??
        dataChanged = False

        ' A blank value is always returned as DBNull and never counts as a change, whatever
        ' default the caller passes.
        If value.Trim.Length = 0 Then
            Return DBNull.Value
        End If

        If Array.IndexOf(arr, value) >= 0 Then
            Return value
        End If

        ' Only reached with a non-blank value that is not in the list. Matching is exact and
        ' case-sensitive, so callers that need it upper-case the value first.
        dataChanged = (value.Length > 0)
        Return defaultValue

    End Function

#End Region

#End Region

End Class
