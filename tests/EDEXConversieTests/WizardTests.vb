Imports System.Reflection
Imports System.Xml
Imports EDEXConversieExe

Public Class WizardTests
    ''' <summary>
    ''' Copies every file of the Edex2000 test data folder into a new folder from
    ''' ConversieTests.NieuweMap and returns that folder, so the conversions and edits of a test
    ''' write there and leave the shared data untouched.
    ''' </summary>
    Private Shared Function KopieVanEdex2000Map() As String
        Dim map As String = ConversieTests.NieuweMap()
        For Each f As String In Directory.GetFiles(Path.Combine(ConversieTests.DataMap, "Edex2000"))
            File.Copy(f, Path.Combine(map, Path.GetFileName(f)))
        Next
        Return map
    End Function

    ''' <summary>Closes the next message box with this answer, as its user would.</summary>
    Private Shared Function Beantwoord(ByVal antwoord As DialogResult) As Timer
        ' Ticks every 100 ms on the UI thread, and keep firing while a message box runs its own
        ' modal loop and the code that opened it waits.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' The first open modal form is taken as the message box, and
                                   ' setting its DialogResult closes it with that answer.
                                   Dim melding As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Modal)
                                   If melding IsNot Nothing Then
                                       ' Stopping here also records that a box was found: callers
                                       ' read Enabled afterwards to learn whether a message
                                       ' appeared at all.
                                       timer.Stop()
                                       melding.DialogResult = antwoord
                                   End If
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Moves the mouse to a point of the navigation picture, in its 1708-high reference space, and clicks.</summary>
    Private Shared Sub KlikOpNavigatie(ByVal form As frmEDEX, ByVal x As Integer, ByVal y As Integer)
        ' Only the height sets the factor, and x uses it too: at 427 pixels high the factor is
        ' 0.25, so (185, 750) becomes (46, 188), since CInt rounds 187.5 to the even 188.
        Dim schaal As Double = form.picNavigatie.Height / 1708
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        ' OnMouseMove and OnClick are protected members of Control, so reflection raises them
        ' directly; the move is raised first, giving the picture a pointer position before it is
        ' clicked.
        GetType(Control).GetMethod("OnMouseMove", flags).Invoke(form.picNavigatie, {New MouseEventArgs(MouseButtons.None, 0, CInt(x * schaal), CInt(y * schaal), 0)})
        GetType(Control).GetMethod("OnClick", flags).Invoke(form.picNavigatie, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs a whole conversion: fill in the folder, Volgende to the processing page, Voltooien to
    ''' convert, then return the output path the wizard showed.
    ''' </summary>
    Private Shared Function Converteer(ByVal form As frmEDEX, ByVal map As String) As String
        form.txtEdexMap.Text = map
        form.btnVolgende.PerformClick()
        form.btnVoltooien.PerformClick()
        Return form.txtEdexmlBestandConv.Text
    End Function

    <Fact>
    Public Sub ConvertsAFolderOfEdex2000Files()
        Dim map As String = KopieVanEdex2000Map()
        Using form As New frmEDEX
            form.Show()
            Assert.Equal("Open", form.tabWizard.SelectedTab.Key)
            form.txtEdexMap.Text = map
            form.btnVolgende.PerformClick()
            Assert.Equal("VerwerkConv", form.tabWizard.SelectedTab.Key)
            ' With the untouched data the explanation names the file found for pupils and for
            ' teacher-groups.
            Assert.Contains("Leerlingen:" & vbTab & "EdexLLw.txt", form.rtfVerwerkConvUitleg.Text)
            Assert.Contains("Leerkracht-groep:" & vbTab & "EdexLGw.txt", form.rtfVerwerkConvUitleg.Text)
            Assert.Equal("2008-2009", form.cbSchooljaar.Text)
            Assert.True(form.rbConvAlles.Checked)
            ' The default output is EDEXML.xml inside the input folder.
            Assert.Equal(Path.Combine(map, "EDEXML.xml"), form.txtEdexmlBestandConv.Text)

            form.btnVoltooien.PerformClick()
            Assert.Equal("ResultaatConv", form.tabWizard.SelectedTab.Key)
            Assert.True(File.Exists(Path.Combine(map, "EDEXML.xml")))
            ' The pupil row of the result table carries the tab-separated counts 6, 4, 2, 3 and 1.
            Assert.Contains("Leerlingen" & vbTab & "6" & vbTab & "4" & vbTab & "2" & vbTab & "3" & vbTab & "1", form.rtfResultaatConv1.Text)
            ' Blank lines are dropped so the count can be compared with the entries listed in the
            ' details window.
            Dim log As String() = File.ReadAllLines(Path.Combine(map, "EDEXML_conversie.log")).Where(Function(r) r.Length > 0).ToArray()
            Assert.Equal(10, log.Length)

            form.btnDetailsConv.PerformClick()
            ' Single fails unless the details button opened exactly one frmLog; Using closes it
            ' before the form goes.
            Using details As frmLog = Application.OpenForms.OfType(Of frmLog)().Single()
                Assert.Equal(log.Length, details.lvwDetails.Items.Count)
                ' Index 4 is the fifth entry, a removed-line entry.
                Assert.Equal("Regel verwijderd", details.lvwDetails.Items(4).Text)
            End Using
        End Using

        ' Files that give no single school year and were written after the list's last year
        ' leave the year to choose.
        map = KopieVanEdex2000Map()
        Dim groepen As String = Path.Combine(map, "EdexGRw.txt")
        ' Changing the year in the groups file alone makes the files disagree on a single school
        ' year.
        File.WriteAllText(groepen, File.ReadAllText(groepen).Replace("2008-2009", "2007-2008"))
        File.SetLastWriteTime(Path.Combine(map, "EdexLLw.txt"), #9/1/2024#)
        Using form As New frmEDEX
            form.Show()
            form.txtEdexMap.Text = map
            form.btnVolgende.PerformClick()
            Assert.Equal("VerwerkConv", form.tabWizard.SelectedTab.Key)
            Assert.True(form.pnlVerwerkConv.Visible)
            ' No year is selected, yet the processing panel stays visible so one can still be
            ' picked.
            Assert.Equal(-1, form.cbSchooljaar.SelectedIndex)
        End Using
    End Sub

    ''' <summary>
    ''' Runs once per InlineData row: pupils with groups expects 3 groups, pupils only expects none,
    ''' and neither row expects teachers.
    ''' </summary>
    <Theory>
    <InlineData(True, 3, 0)>
    <InlineData(False, 0, 0)>
    Public Sub ConvertsOnlyPupilsAndGroupsOrOnlyPupilsWhenChosen(ByVal metGroepen As Boolean, ByVal groepen As Integer, ByVal leerkrachten As Integer)
        Dim map As String = KopieVanEdex2000Map()
        Using form As New frmEDEX
            form.Show()
            form.txtEdexMap.Text = map
            form.btnVolgende.PerformClick()
            If metGroepen Then form.rbConvLrlEnGrp.Checked = True Else form.rbConvLrl.Checked = True
            form.btnVoltooien.PerformClick()
        End Using
        ' The form is disposed first; the written file is then read back and counted with XPath.
        Dim xml As New XmlDocument
        xml.Load(Path.Combine(map, "EDEXML.xml"))
        ' All 4 pupils are written whichever scope is chosen.
        Assert.Equal(4, xml.SelectNodes("/EDEX/leerlingen/leerling").Count)
        Assert.Equal(groepen, xml.SelectNodes("/EDEX/groepen/groep").Count)
        Assert.Equal(leerkrachten, xml.SelectNodes("/EDEX/leerkrachten/leerkracht").Count)
    End Sub

    <Fact>
    Public Sub SaysSoWhenAFolderHoldsNoPupilFile()
        Dim map As String = KopieVanEdex2000Map()
        ' With only the pupil file gone, the folder counts as holding no EDEX2000 files at all.
        File.Delete(Path.Combine(map, "EdexLLw.txt"))
        Using form As New frmEDEX
            form.Show()
            form.txtEdexMap.Text = map
            form.btnVolgende.PerformClick()
            Assert.Equal("VerwerkConv", form.tabWizard.SelectedTab.Key)
            Assert.Equal("Er staan geen EDEX2000 bestanden in de opgegeven map '" & map & "'.", form.lblVerwerkConvUitleg.Text)
            Assert.False(form.pnlVerwerkConv.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ChecksAnEdexmlFileAtThreeLevels()
        Dim bestand As String
        Using form As New frmEDEX
            form.Show()
            ' First converts the test data to get an EDEXML file that passes all three levels.
            bestand = Converteer(form, KopieVanEdex2000Map())
        End Using
        Using form As New frmEDEX
            form.Show()
            ' Here Volgende leads to the validation page without rbValidation being set.
            form.txtEdexmlBestand.Text = bestand
            form.btnVolgende.PerformClick()
            Assert.Equal("VerwerkValid", form.tabWizard.SelectedTab.Key)
            Assert.True(form.chkNiveau1.Checked AndAlso form.chkNiveau2.Checked AndAlso form.chkNiveau3.Checked)
            form.btnVoltooien.PerformClick()
            Assert.Equal("ResultaatValid", form.tabWizard.SelectedTab.Key)
            ' Each level line starts with the same mark when that level passes.
            Assert.Contains("ü" & vbTab & "Well-formed" & vbLf & "ü" & vbTab & "Valid" & vbLf & "ü" & vbTab & "Business rules", form.rtfResultaatValid1.Text)
            Assert.False(form.pnlResultaatValid.Visible)
        End Using

        ' A file that is valid but breaks the business rules fails at level 3 only.
        bestand = Path.Combine(ConversieTests.NieuweMap(), "school.xml")
        File.Copy(Path.Combine(ConversieTests.DataMap, "Bedrijfsregels.xml"), bestand)
        Using form As New frmEDEX
            form.Show()
            form.txtEdexmlBestand.Text = bestand
            form.btnVolgende.PerformClick()
            form.btnVoltooien.PerformClick()
            ' The third line now carries a different mark from the first two, showing level 3
            ' failed.
            Assert.Contains("ü" & vbTab & "Well-formed" & vbLf & "ü" & vbTab & "Valid" & vbLf & "û" & vbTab & "Business rules", form.rtfResultaatValid1.Text)
            ' The log lies next to the file, named after it without extension plus _controle.log:
            ' school.xml gives school_controle.log.
            Dim log As String() = File.ReadAllLines(Path.ChangeExtension(bestand, Nothing) & "_controle.log").Where(Function(r) r.Length > 0).ToArray()
            Assert.Equal(14, log.Length)
            form.btnDetailsValid.PerformClick()
            Using details As frmLog = Application.OpenForms.OfType(Of frmLog)().Single()
                Assert.Equal(log.Length, details.lvwDetails.Items.Count)
                ' 8 of the 14 log entries are business-rule entries.
                Assert.Equal(8, details.lvwDetails.Items.Cast(Of ListViewItem)().Count(Function(i) i.Text = "Bedrijfsregel"))
            End Using
        End Using

        ' A log that can't be written is said in a message.
        File.Delete(Path.ChangeExtension(bestand, Nothing) & "_controle.log")
        ' A directory with the log's name makes writing the log fail.
        Directory.CreateDirectory(Path.ChangeExtension(bestand, Nothing) & "_controle.log")
        Using form As New frmEDEX
            form.Show()
            form.txtEdexmlBestand.Text = bestand
            form.btnVolgende.PerformClick()
            ' Started before Voltooien, because the message box blocks the click until it is
            ' closed.
            Dim melding As Timer = Beantwoord(DialogResult.OK)
            form.btnVoltooien.PerformClick()
            ' Read before Stop, which would clear Enabled whether or not a box was answered.
            Dim gemeld As Boolean = Not melding.Enabled
            melding.Stop()
            Assert.True(gemeld)
        End Using
    End Sub

    <Fact>
    Public Sub VerwerkPageAsksForAFileWhenNoneOrAMissingOneIsGiven()
        ' Tries an empty path and a path in a fresh folder where no such file exists.
        For Each bestand As String In {"", Path.Combine(ConversieTests.NieuweMap(), "bestaat-niet.xml")}
            Using form As New frmEDEX
                form.Show()
                form.txtEdexmlBestand.Text = bestand
                form.rbValidation.Checked = True
                form.btnVolgende.PerformClick()
                Assert.Equal("VerwerkValid", form.tabWizard.SelectedTab.Key)
                Assert.True(form.lblVerwerkValidUitleg.Visible)
                ' StartsWith, because the message goes on past this sentence.
                Assert.StartsWith("Er is geen (geldig) EDEXML bestand opgegeven.", form.lblVerwerkValidUitleg.Text)
                Assert.False(form.pnlVerwerkValid.Visible)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub NavigatesWithVorigeThePictureAndInfo()
        Using form As New frmEDEX
            form.Show()
            ' Kept to check that the processing page shows a different navigation picture.
            Dim open As Image = form.picNavigatie.Image
            form.btnVolgende.PerformClick()
            Assert.Equal("VerwerkConv", form.tabWizard.SelectedTab.Key)
            ' On a processing page Volgende is off, and Vorige and Voltooien are on.
            Assert.True(form.btnVorige.Enabled AndAlso form.btnVoltooien.Enabled AndAlso Not form.btnVolgende.Enabled)
            Assert.NotSame(open, form.picNavigatie.Image)
            form.btnVorige.PerformClick()
            Assert.Equal("Open", form.tabWizard.SelectedTab.Key)

            ' The three areas of the picture: Verwerk, Resultaat and Open.
            KlikOpNavigatie(form, 185, 750)
            Assert.Equal("VerwerkConv", form.tabWizard.SelectedTab.Key)
            KlikOpNavigatie(form, 680, 1530)
            Assert.Equal("ResultaatConv", form.tabWizard.SelectedTab.Key)
            ' On a result page the Voltooien button reads Sluiten.
            Assert.Equal("Sluiten", form.btnVoltooien.Text)
            ' A click at (400, 450) leaves the result page shown.
            KlikOpNavigatie(form, 400, 450)
            Assert.Equal("ResultaatConv", form.tabWizard.SelectedTab.Key)
            ' With validation chosen, the same Verwerk area leads to the validation page instead.
            form.rbValidation.Checked = True
            KlikOpNavigatie(form, 185, 750)
            Assert.Equal("VerwerkValid", form.tabWizard.SelectedTab.Key)
            KlikOpNavigatie(form, 180, 170)
            Assert.Equal("Open", form.tabWizard.SelectedTab.Key)

            form.btnVolgende.PerformClick()
            ' Info is opened from the validation page; Vorige from Info returns there, not to
            ' Open.
            form.btnInfo.PerformClick()
            Assert.Equal("Info", form.tabWizard.SelectedTab.Key)
            Assert.Contains("Versie " & Application.ProductVersion, form.rtfInfo.Text)
            Assert.False(form.btnVoltooien.Enabled)
            form.btnVorige.PerformClick()
            Assert.Equal("VerwerkValid", form.tabWizard.SelectedTab.Key)
        End Using
    End Sub

    <Fact>
    Public Sub GoingBackToOpenAfterAResultAsksFirstAndSluitenCloses()
        Using form As New frmEDEX
            form.Show()
            Dim map As String = KopieVanEdex2000Map()
            Converteer(form, map)
            ' Set up before the first Vorige, yet still waiting after it: only the second Vorige,
            ' back to Open, raises the question.
            Dim vraag As Timer = Beantwoord(DialogResult.Yes)
            form.btnVorige.PerformClick()
            Assert.Equal("VerwerkConv", form.tabWizard.SelectedTab.Key)
            form.btnVorige.PerformClick()
            Assert.False(vraag.Enabled)
            Assert.Equal("Open", form.tabWizard.SelectedTab.Key)
            ' Answering Yes returns to Open and clears the output path of the finished conversion.
            Assert.Equal("", form.txtEdexmlBestandConv.Text)

            Converteer(form, map)
            ' Answering No, asked here from the picture's Open area, keeps the result page.
            vraag = Beantwoord(DialogResult.No)
            KlikOpNavigatie(form, 180, 170)
            Assert.False(vraag.Enabled)
            Assert.Equal("ResultaatConv", form.tabWizard.SelectedTab.Key)

            form.btnVoltooien.PerformClick()
            ' On the result page Voltooien, reading Sluiten, hides the form.
            Assert.False(form.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub HelpLooksForTheHandleidingNextToTheProgram()
        Using form As New frmEDEX
            form.Show()
            ' Where no viewer takes the PDF, Help says so in a message box.
            Dim melding As Timer = Beantwoord(DialogResult.OK)
            form.btnHelp.PerformClick()
            ' Stopped either way so it can't answer a box from a later test.
            melding.Stop()
        End Using
        Dim handleiding As String = Path.Combine(Application.StartupPath, "Edex2XML_Toolkit_handleiding.pdf")
        ' The manual must sit in the test program's start-up folder, and its content must open
        ' with the PDF header.
        Assert.StartsWith("%PDF", File.ReadAllText(handleiding))
    End Sub
End Class
