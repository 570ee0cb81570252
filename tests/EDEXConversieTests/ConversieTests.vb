Imports System.Text
Imports System.Xml
Imports EDEXConversieLib

''' <summary>
''' The tests read fixed input from DataMap, and each test that writes a file first gets its own
''' empty folder from NieuweMap, so tests can run side by side without touching each other's output.
''' </summary>
Public Class ConversieTests
    ''' <summary>
    ''' The folder is resolved from the test assembly's own directory, so the Data fixtures must be
    ''' copied next to the built tests.
    ''' </summary>
    Friend Shared ReadOnly DataMap As String = Path.Combine(AppContext.BaseDirectory, "Data")

    Friend Shared Function NieuweMap() As String
        ' Format "N" gives 32 hex digits with no hyphens, so the name is a single path segment;
        ' the tests shown do not delete the folder afterwards.
        Dim map As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(map)
        Return map
    End Function

    ''' <summary>The entries of a log without the time-stamped start and stop entries.</summary>
    Friend Shared Function Meldingen(ByVal log As EdexLogCollection) As String()
        ' Both bounds are exclusive, so entries with a Log value of 10 or less, or 90 or more, are
        ' left out; that keeps the expected arrays free of times.
        Return log.Cast(Of EdexLog)().Where(Function(l) l.Log > 10 AndAlso l.Log < 90).Select(Function(l) l.GetEDEXLogRegel()).ToArray()
    End Function

    Private Shared Function Aantallen(ByVal a As EdexConversie.Aantal) As Integer()
        ' The order here fixes how the expected arrays read: {6, 4, 2, 3, 1} for pupils means 6
        ' Oud, 4 Nieuw, 2 Info, 3 Waarschuwing and 1 Fout.
        Return {a.Oud, a.Nieuw, a.Info, a.Waarschuwing, a.Fout}
    End Function

    Private Shared Function Geconverteerd() As EdexConversie
        ' Each caller gets a fresh conversion of the Edex2000 fixture for school year 2008-2009,
        ' and the asserts stop the test at once if the search or the conversion fails.
        Dim conv As New EdexConversie
        conv.Edex2000Data.EDEXMapNaam = Path.Combine(DataMap, "Edex2000")
        Assert.True(conv.Edex2000Data.SearchEDEXBestanden())
        Assert.True(conv.Converteer("2008-2009"))
        Return conv
    End Function

    <Fact>
    Public Sub ConvertsAnEdex2000FolderIntoAValidEdexmlFile()
        Dim conv As EdexConversie = Geconverteerd()
        Assert.Equal("2008-2009", conv.Edex2000Data.GetSchooljaar())
        ' Assert.Equal on arrays compares in order, so the corrections must come out in this
        ' order: row-by-row pupil fixes first, then the duplicate-key renames, then the removed
        ' link rows.
        Assert.Equal({
            "WaardeOngeldig|Leerling|2|Ongeldige Postcodenl '12345' is opgeslagen bij Postcodeoverig",
            "WaardeOngeldig|Leerling|3|Geslacht is gecorrigeerd: 'X' -> '0'",
            "KeyOngelding|Leerling|3|Ongeldige Groepskey is gewist: '77'",
            "RegelVerwijderd|Leerling|4|Roepnaam en Achternaam beiden niet ingevuld",
            "KeyOngelding|Leerling|2|Dubbele key '2' is omgezet naar dummy key '#002'.",
            "KeyOngelding|Leerling|6|Dubbele key '2' is omgezet naar dummy key '#006'.",
            "RegelVerwijderd|LeerkrachtGroep|3|Ongeldige Leerkrachtkey '3'",
            "RegelVerwijderd|LeerkrachtGroep|4|Ongeldige Groepskey '9'"}, Meldingen(conv.EDEXLogCollection))
        Assert.Equal({6, 4, 2, 3, 1}, Aantallen(conv.AantalLL))
        Assert.Equal({3, 3, 0, 0, 0}, Aantallen(conv.AantalGR))
        Assert.Equal({2, 2, 0, 0, 0}, Aantallen(conv.AantalLK))
        Assert.Equal({4, 2, 0, 0, 2}, Aantallen(conv.AantalLG))

        Dim bestand As String = Path.Combine(NieuweMap(), "EDEXML.xml")
        conv.EdexMLData.WriteXml(bestand)
        Dim xml As New XmlDocument
        xml.Load(bestand)
        ' Anna is found by first name because her key is no longer '2': it became '#002' in the
        ' duplicate-key rename logged above.
        Dim anna As XmlNode = xml.SelectSingleNode("/EDEX/leerlingen/leerling[roepnaam='Anna']")
        Assert.Equal("#002", anna.Attributes("key").Value)
        ' The last value, 12345, is the invalid Postcodenl that the log says was saved under
        ' Postcodeoverig; groep/@key reads the key attribute of her groep child.
        Assert.Equal("1999-11-12|2|5|TR|0.25|12345", String.Join("|", {"geboortedatum", "geslacht", "groep/@key", "land", "gewicht", "postcodeoverig"}.Select(Function(x) anna.SelectSingleNode(x).InnerText)))
        Assert.Equal("DE", xml.SelectSingleNode("/EDEX/leerlingen/leerling[roepnaam='Kees']/land").InnerText)
        ' The group keys of teacher 1 are joined in document order, so the test also checks that
        ' order.
        Assert.Equal("1 5", String.Join(" ", xml.SelectNodes("/EDEX/leerkrachten/leerkracht[@key='1']/groepen/groep/@key").Cast(Of XmlNode)().Select(Function(n) n.Value)))
        Assert.Equal("12AB", xml.SelectSingleNode("/EDEX/school/brincode").InnerText)

        ' The written file is checked three ways: against the schema, by loading it back, and by
        ' the business rules. The 4 pupil rows match the Nieuw count in AantalLL.
        Dim validator As New EdexMLValidator
        Assert.True(validator.Controleer(bestand))
        Dim data As New EdexMLData
        data.Load(bestand)
        Assert.True(data.CheckBusinessRules())
        Assert.Equal(4, data.Leerling.Rows.Count)
    End Sub

    <Fact>
    Public Sub FindsTheEdexFilesByNameAndReadsAPlainFileInCodePage850()
        Dim map As String = NieuweMap()
        Dim conv As New EdexConversie
        conv.Edex2000Data.EDEXMapNaam = map
        ' An empty folder makes the search fail and leaves a readable reason in ExceptionMessage.
        Assert.False(conv.Edex2000Data.SearchEDEXBestanden())
        Assert.Equal("Edexbestand met leerlingen is niet aanwezig", conv.Edex2000Data.ExceptionMessage)

        ' The pupil name is padded to 70 characters before the fixed-width fields. The ü is
        ' written in code page 850, so reading back 'Müller' below shows the file was decoded in
        ' that code page.
        Dim leerling As String = "Müller".PadRight(70) & "010120001111   1    2008-2009"
        File.WriteAllText(Path.Combine(map, "EdexLL.txt"), leerling & vbCrLf, Encoding.GetEncoding(850))
        ' Both EdexGR(w).txt and EdexGR.txt are present; the asserts below show the (w) file is
        ' chosen and its 'Groep 1' row is the one converted.
        File.WriteAllText(Path.Combine(map, "EdexGR(w).txt"), "Groep 1".PadRight(30) & "11    2008-2009" & vbCrLf)
        File.WriteAllText(Path.Combine(map, "EdexGR.txt"), "Andere groep".PadRight(30) & "12    2008-2009" & vbCrLf)
        File.WriteAllText(Path.Combine(map, "EdexLG.txt"), "1    1    2008-2009" & vbCrLf)
        Assert.True(conv.Edex2000Data.SearchEDEXBestanden())
        Assert.Equal("EdexGR(w).txt", Path.GetFileName(conv.Edex2000Data.EdexGRBestand))
        ' Without a teacher file the link file is not looked for.
        Assert.Null(conv.Edex2000Data.EdexLGBestand)
        Assert.Equal("2008-2009", conv.Edex2000Data.GetSchooljaar())

        Assert.True(conv.Converteer("2008-2009"))
        Assert.Equal("Müller", conv.EdexMLData.Leerling.Rows(0)("achternaam"))
        Assert.Equal("Groep 1", conv.EdexMLData.Groep.Rows(0)("naam"))
    End Sub

    <Fact>
    Public Sub ValidatorFailsASyntaxErrorAndASchemaBreakWhereTheyStand()
        ' The original text is kept so that each broken variant is made from it with one string
        ' replacement.
        Dim origineel As String = File.ReadAllText(Path.Combine(DataMap, "Bedrijfsregels.xml"))
        Dim validator As New EdexMLValidator
        Assert.True(validator.Controleer(Path.Combine(DataMap, "Bedrijfsregels.xml")))

        Dim syntax As String = Path.Combine(NieuweMap(), "syntax.xml")
        File.WriteAllText(syntax, origineel.Replace("<achternaam>Sofi</achternaam>", "<achternaam>Sofi</achternam>"))
        Assert.False(validator.Controleer(syntax))
        Assert.False(validator.IsWellFormed)
        ' Single fails unless there is exactly one syntax entry, so the validator's log must hold
        ' only the errors of its latest run.
        Dim fout As EdexLog = validator.EDEXLogCollection.Cast(Of EdexLog)().Single(Function(l) l.Log = EdexLog.EDEXLogEnum.XmlSyntax)
        Assert.Equal(EdexLog.EDEXTabelEnum.Leerling, fout.Tabel)
        Assert.Equal(18, fout.RegelNr)

        Dim schema As String = Path.Combine(NieuweMap(), "schema.xml")
        File.WriteAllText(schema, origineel.Replace("<jaargroep>8</jaargroep>", "<jaargroep>9</jaargroep>"))
        Assert.False(validator.Controleer(schema))
        Assert.True(validator.IsWellFormed)
        Assert.False(validator.IsValid)
        fout = validator.EDEXLogCollection.Cast(Of EdexLog)().Single(Function(l) l.Log = EdexLog.EDEXLogEnum.XmlSchema)
        Assert.Equal(EdexLog.EDEXTabelEnum.Groep, fout.Tabel)
        Assert.Equal(11, fout.RegelNr)

        ' The checked file is free again, so its user can mend it and check once more.
        File.WriteAllText(schema, origineel)
        Assert.True(validator.Controleer(schema))
    End Sub

    <Fact>
    Public Sub BusinessRulesCatchBadDatesNumbersAndDuplicateGroupNames()
        Dim data As New EdexMLData
        data.Load(Path.Combine(DataMap, "Bedrijfsregels.xml"))
        Assert.False(data.CheckBusinessRules())
        Assert.Equal({
            "Bedrijfsregel|Leerling|14|Geboortedatum '01-01-1975' ligt niet binnen 1980 en nu.",
            "Bedrijfsregel|Leerling|15|Geboortedatum '01-01-2004' verschilt meer dan 2 jaar met verwachte leetijd in opgegeven jaargroep '8'.",
            "Bedrijfsregel|Leerling|16|Uitstroomdatum '01-01-1985' ongeldig.",
            "Bedrijfsregel|Leerling|17|Uitstroomdatum '01-08-1999' eerder dan Geboortedatum '01-05-2000'.",
            "Bedrijfsregel|Leerling|18|Sofinummer '123456789' is ongeldig.",
            "Bedrijfsregel|Leerling|19|Onderwijsnummer '123456789' is ongeldig.",
            "Bedrijfsregel|Groep|9|Groepsnaam 'Groep 3' komt vaker voor. Groepsnaam gewijzigd in 'Groep 3[3]'",
            "Bedrijfsregel|Groep|10|Groepsnaam 'Groep 3' komt vaker voor. Groepsnaam gewijzigd in 'Groep 3[4]'"}, Meldingen(data.EDEXLogCollection))
        ' The counts match the messages above: six Leerling rule breaks and two Groep ones.
        Assert.Equal(6, data.AantalFoutenBusinessRules.Leerling)
        Assert.Equal(2, data.AantalFoutenBusinessRules.Groep)

        ' A pupil whose group is not in the file has no jaargroep to compare the age with.
        Dim zonderGroep As String = Path.Combine(NieuweMap(), "zondergroep.xml")
        ' Moving the 2004 pupil to group key 9 removes only the age-against-jaargroep message.
        ' Loading into the same EdexMLData then gives 5, not 11, so the counts start again on each
        ' load.
        File.WriteAllText(zonderGroep, File.ReadAllText(Path.Combine(DataMap, "Bedrijfsregels.xml")).Replace("<geboortedatum>2004-01-01</geboortedatum><groep key=""8""/>", "<geboortedatum>2004-01-01</geboortedatum><groep key=""9""/>"))
        data.Load(zonderGroep)
        Assert.False(data.CheckBusinessRules())
        Assert.Equal(5, data.AantalFoutenBusinessRules.Leerling)
    End Sub

    <Fact>
    Public Sub GetGroepenRemoveGroepAndWriteXsd()
        Dim conv As EdexConversie = Geconverteerd()
        conv.GetGroepen()
        Assert.Equal(3, conv.EdexMLData.Groep.Rows.Count)
        Assert.Equal(3, conv.AantalGR.Oud)

        Dim data As EdexMLData = conv.EdexMLData
        ' Group 5 is Anna's group, so removing it also drops Anna and every link row to group 5,
        ' leaving groups 1 and 8.
        data.RemoveGroep("5", "", False)
        Assert.Equal("1 8", String.Join(" ", data.Groep.Rows.Cast(Of DataRow)().Select(Function(r) r("key"))))
        Assert.DoesNotContain(data.Leerling.Rows.Cast(Of DataRow)(), Function(r) r("roepnaam").ToString() = "Anna")
        Assert.Equal("1", String.Join(" ", data.LeerkrachtGroep.Rows.Cast(Of DataRow)().Select(Function(r) r("key_groep"))))
        ' The dummy group holds the pupils without a group.
        data.RemoveGroep("", "", True)
        Assert.Equal("Piet Sanne", String.Join(" ", data.Leerling.Rows.Cast(Of DataRow)().Select(Function(r) r("roepnaam"))))

        Dim map As String = NieuweMap()
        EdexMLSchema.WriteXsd(map)
        ' The names are sorted ordinally, so the test does not depend on the order in which the
        ' file system lists them.
        Assert.Equal({"EDEXML.structuur.xsd", "EDEXML.types.variabel.xsd", "EDEXML.types.vast.xsd"}, Directory.GetFiles(map).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray())
    End Sub
End Class
