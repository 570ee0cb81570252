' Drives a wizard window for two jobs on EDEX school data: checking an EDEXML file at up to three
' levels, or converting a folder of EDEX2000 files into an EDEXML file. An Infragistics tab
' control holds the steps Open, one Verwerk tab per job, one Resultaat tab per job, and Info. The
' Vorige, Volgende and Voltooien buttons and clickable regions of a navigation picture only change
' the selected tab, while the real work runs in the ActiveTabChanging handler: leaving Open
' prepares a Verwerk tab, and leaving a Verwerk tab for its Resultaat tab starts validation or
' conversion. The library objects in the fields keep their state between these steps, and
' isResultaat makes a return to Open ask before earlier results are discarded.
Imports System.ComponentModel
Imports System.Reflection

Public Class frmEDEX

    ' Opmaak van 'Resultaat' schermen
    Const goedRtf As String = "\cf1\f1\fs28\'fc\cf0\f0\fs16"
    Const foutRtf As String = "\cf2\f1\fs28\'fb\cf0\f0\fs16"

    ' Lib objecten aanmaken
    Private edexConv As New EDEXConversieLib.EdexConversie
    Private edexValid As New EDEXConversieLib.EdexMLValidator
    ''' <summary>
    ''' Replaced by a new instance at the start of every validation run, so its log and the Details
    ''' window only reflect the last run.
    ''' </summary>
    Private edexMLData As New EDEXConversieLib.EdexMLData

    ' Status resultaat en actieve gebieden van de navigatie afbeelding
    Private isResultaat As Boolean
    ''' <summary>
    ''' These three flags are recomputed on every mouse move over the navigation picture and read on
    ''' click, so a click acts on the region under the last reported pointer position.
    ''' </summary>
    Private isOpenActive As Boolean
    Private isVerwerkActive As Boolean
    Private isResultaatActive As Boolean

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#Region " FORM CODE "

    '****************************************************************************
    'Subs en Functions
    '****************************************************************************

    'Form Load
    Private Sub frmEDEX_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim perms As System.Security.Permissions.FileIOPermission

        ' Runs both handlers once so the font weight and text colours of the two choices match
        ' their initial checked state; the handlers ignore sender and e.
        rbValidation_CheckedChanged(Me, Nothing)
        rbConversion_CheckedChanged(Me, Nothing)

        ' Inladen RTF parts
        isResultaat = False
        ' Each explanation text comes from an embedded RTF resource through LoadRtf.
        LoadRtf(rtfOpenUitleg, "UitlegOpen.rtf")
        LoadRtf(rtfVerwerkValidUitleg, "UitlegValidatie.rtf")

        ' Fills 29 school years, '1991-1992' at index 0 up to '2019-2020' at index 28;
        ' OpenConversie relies on this order to turn a year into an index.
        For i = 1991 To 2019
            cbSchooljaar.Items.Add(i.ToString & "-" & (i + 1).ToString())
        Next

        ' Set status page 'Verwerk' and 'Resultaat'
        ResetStatusVerwerkEnResultaat()

        ' Images Embedded Resources toekennen aan controls Open en Verwerk page
        btnHelp.Image = GetResBitmap("Help.mbmp")
        ' Button images come from embedded .mbmp resources via GetResBitmap; the Voltooien image
        ' is swapped again in tabWizard_ActiveTabChanged.
        btnInfo.Image = GetResBitmap("Info.mbmp")
        btnVorige.Image = GetResBitmap("Vorige.mbmp")
        btnVolgende.Image = GetResBitmap("Volgende.mbmp")
        btnVoltooien.Image = GetResBitmap("Voltooien.mbmp")
        btnBladerenEdexMap.Image = GetResBitmap("Bladeren.mbmp")
        btnBladerenEdexmlBestand.Image = GetResBitmap("Bladeren.mbmp")
        btnBladerenEdexmlBestandConv.Image = GetResBitmap("Bladeren.mbmp")
        btnDetailsConv.Image = GetResBitmap("Details.mbmp")
        btnDetailsValid.Image = GetResBitmap("Details.mbmp")
        picLetOp.Image = GetResBitmap("Let_op.mbmp")

        ' 3D look
        tabWizard.Appearance.BackColor = SystemColors.Window
        ' The tabs get a vertical gradient from the window colour to a lightened control colour;
        ' the form, navigation panel and browse and details buttons share one slightly lighter
        ' control colour, while explanation panels and their RTF boxes use the plain window
        ' colour.
        tabWizard.Appearance.BackColor2 = ControlPaint.Light(SystemColors.Control)
        tabWizard.Appearance.BorderColor = SystemColors.ControlDark
        tabWizard.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        BackColor = ControlPaint.Light(SystemColors.Control, 0.2)
        pnlNavigatie.BackColor = ControlPaint.Light(SystemColors.Control, 0.2)
        btnBladerenEdexMap.BackColor = ControlPaint.Light(SystemColors.Control, 0.2)
        btnBladerenEdexmlBestand.BackColor = ControlPaint.Light(SystemColors.Control, 0.2)
        btnBladerenEdexmlBestandConv.BackColor = ControlPaint.Light(SystemColors.Control, 0.2)
        btnDetailsConv.BackColor = ControlPaint.Light(SystemColors.Control, 0.2)
        btnDetailsValid.BackColor = ControlPaint.Light(SystemColors.Control, 0.2)
        pnlOpenUitleg.BackColor = SystemColors.Window
        rtfOpenUitleg.BackColor = SystemColors.Window
        pnlVerwerkValidUitleg.BackColor = SystemColors.Window
        rtfVerwerkValidUitleg.BackColor = SystemColors.Window
        pnlVerwerkConvUitleg.BackColor = SystemColors.Window
        rtfVerwerkConvUitleg.BackColor = SystemColors.Window
        pnlResultaatConv1.BackColor = SystemColors.Window
        rtfResultaatConv1.BackColor = SystemColors.Window
        pnlResultaatValid1.BackColor = SystemColors.Window
        rtfResultaatValid1.BackColor = SystemColors.Window

        ' Info
        LoadRtf(rtfInfo, "Info.rtf")
        ' The Info text carries a %versie% placeholder that is replaced in the RTF markup with the
        ' application's product version.
        rtfInfo.Rtf = rtfInfo.Rtf.Replace("%versie%", Application.ProductVersion)

        ' Demand file permission
        Try
            ' Demanding unrestricted file access throws a security exception when .NET code access
            ' security grants only partial trust; the form is then shown so the message appears
            ' over it, and closed straight after.
            perms = New System.Security.Permissions.FileIOPermission(System.Security.Permissions.PermissionState.Unrestricted)
            perms.Demand()
        Catch ex As Exception
            Me.Show()
            MessageBox.Show("Om voldoende rechten te hebben dient u de Edex2XML toolkit lokaal te installeren." & _
                vbCrLf & vbCrLf & _
                "Het programma wordt afgesloten.", _
                "Edex2XML toolkit...", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End Try

    End Sub

    ' Vorige wizard scherm
    Private Sub btnVorige_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVorige.Click

        ' Back goes one step along the path of the chosen job, Verwerk to Open and Resultaat to
        ' its own Verwerk tab; from Info it returns to the tab whose key was stored in the Info
        ' tab's Tag on entry.
        Dim page As String = tabWizard.SelectedTab.Key
        Select Case page
            Case "VerwerkValid", "VerwerkConv"
                tabWizard.SelectedTab = tabWizard.Tabs("Open")
            Case "ResultaatValid"
                tabWizard.SelectedTab = tabWizard.Tabs("VerwerkValid")
            Case "ResultaatConv"
                tabWizard.SelectedTab = tabWizard.Tabs("VerwerkConv")
            Case "Info"
                ' For example, Info opened from 'VerwerkConv' has Tag 'VerwerkConv' and goes back
                ' there.
                tabWizard.SelectedTab = tabWizard.Tabs(tabWizard.Tabs("Info").Tag.ToString)
        End Select

    End Sub

    ' Volgende wizard scherm
    Private Sub btnVolgende_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVolgende.Click

        ' Next is only enabled on Open; it selects the Verwerk tab of the chosen job, and that tab
        ' change triggers OpenValidatie or OpenConversie in tabWizard_ActiveTabChanging.
        Dim page As String = tabWizard.SelectedTab.Key
        Select Case page
            Case "Open"
                If rbValidation.Checked Then
                    tabWizard.SelectedTab = tabWizard.Tabs("VerwerkValid")
                Else
                    tabWizard.SelectedTab = tabWizard.Tabs("VerwerkConv")
                End If
        End Select

    End Sub

    ' Voltooien wizard scherm
    Private Sub btnVoltooien_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVoltooien.Click

        ' On a Verwerk tab Voltooien moves to the matching Resultaat tab, which starts the work in
        ' tabWizard_ActiveTabChanging; on a Resultaat tab the button reads 'Sluiten' and closes
        ' the form.
        Dim page As String = Me.tabWizard.SelectedTab.Key
        Select Case page
            Case "VerwerkValid"
                tabWizard.SelectedTab = tabWizard.Tabs("ResultaatValid")
            Case "VerwerkConv"
                tabWizard.SelectedTab = tabWizard.Tabs("ResultaatConv")
            Case "ResultaatValid", "ResultaatConv"
                Me.Close()

        End Select

    End Sub

    ' Info wizard scherm
    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click

        ' Entering Info makes tabWizard_ActiveTabChanging record the current tab key in the Info
        ' tab's Tag, which btnVorige_Click uses to go back.
        Me.tabWizard.SelectedTab = tabWizard.Tabs("Info")

    End Sub

    ' Navigatie o.b.v. muispositie
    Private Sub picNavigatie_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picNavigatie.MouseMove

        Dim sc As Single
        ' Hotspots are given for a picture 1708 units high and scaled to the control height.
        ' Example: at 427 pixels sc is 0.25, so the Open region becomes x 10 to 81.5 and y 6.75 to
        ' 79.
        sc = picNavigatie.Height / 1708


        ' The three rectangles for Open, Verwerk and Resultaat have disjoint y ranges, so at most
        ' one flag is True.
        isOpenActive = (e.X >= 40 * sc) And (e.X <= 326 * sc) And (e.Y >= 27 * sc) And (e.Y <= 316 * sc)
        isVerwerkActive = (e.X >= 40 * sc) And (e.X <= 330 * sc) And (e.Y >= 609 * sc) And (e.Y <= 897 * sc)
        isResultaatActive = (e.X >= 536 * sc) And (e.X <= 826 * sc) And (e.Y >= 1388 * sc) And (e.Y <= 1676 * sc)

        If isOpenActive OrElse isVerwerkActive OrElse isResultaatActive Then
            picNavigatie.Cursor = Cursors.Hand
        Else
            picNavigatie.Cursor = Cursors.Default
        End If

    End Sub

    Private Sub picNavigatie_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picNavigatie.Click

        ' Verwerk and Resultaat follow rbValidation. Clicking Resultaat while on Open runs no
        ' work, because tabWizard_ActiveTabChanging only starts it when coming from the matching
        ' Verwerk tab.
        If isOpenActive Then
            tabWizard.SelectedTab = tabWizard.Tabs("Open")
        ElseIf isVerwerkActive Then
            If rbValidation.Checked Then
                tabWizard.SelectedTab = tabWizard.Tabs("VerwerkValid")
            Else
                tabWizard.SelectedTab = tabWizard.Tabs("VerwerkConv")
            End If
        ElseIf isResultaatActive Then
            If rbValidation.Checked Then
                tabWizard.SelectedTab = tabWizard.Tabs("ResultaatValid")
            Else
                tabWizard.SelectedTab = tabWizard.Tabs("ResultaatConv")
            End If
        End If

    End Sub

    Private Sub tabWizard_ActiveTabChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangingEventArgs) Handles tabWizard.ActiveTabChanging

        ' Runs before the switch, while tabWizard.SelectedTab is still the tab being left; setting
        ' e.Cancel keeps that tab.
        Select Case e.Tab.Key

            Case "Open"
                ' With results present, going to Open asks first: Yes clears isResultaat and
                ' resets the Verwerk and Resultaat tabs, No leaves isResultaat True so the second
                ' test cancels the switch. Without results the switch simply goes ahead.
                If isResultaat Then
                    ' Zelfde action als wel op 'Open' stappen
                    If MessageBox.Show("Weet u zeker dat u terug wilt naar het 'Open' scherm? Hierbij " & _
                                        "zullen eerdere resultaten verloren gaan.", _
                                        Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        isResultaat = False
                        ResetStatusVerwerkEnResultaat()
                    End If
                End If
                If isResultaat Then
                    ' Zet actie op cancel als 'Nee' pas
                    e.Cancel = True
                End If

            Case "VerwerkValid"
                ' Work only starts when arriving from the previous step, so returning from Info or
                ' stepping back from a Resultaat tab does not redo it.
                Select Case tabWizard.SelectedTab.Key
                    Case "Open"
                        OpenValidatie()
                End Select

            Case "VerwerkConv"
                Select Case tabWizard.SelectedTab.Key
                    Case "Open"
                        OpenConversie()
                End Select

            Case "ResultaatValid"
                Select Case tabWizard.SelectedTab.Key
                    Case "VerwerkValid"
                        ' Validation and conversion run here, inside the changing event, so the
                        ' Resultaat tab is already filled when it appears.
                        StartValidatie()
                End Select

            Case "ResultaatConv"
                Select Case tabWizard.SelectedTab.Key
                    Case "VerwerkConv"
                        StartConversie()
                End Select

            Case "Info"
                ' Remembers where Info was opened from; btnVorige_Click reads this Tag.
                e.Tab.Tag = tabWizard.SelectedTab.Key

        End Select

    End Sub

    Private Sub tabWizard_ActiveTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.ActiveTabChangedEventArgs) Handles tabWizard.ActiveTabChanged

        ' Sets the buttons for the tab now shown. This also re-enables Voltooien after
        ' StartValidatie or StartConversie disabled it, since those run in the changing event just
        ' before this one.
        Select Case e.Tab.Key

            Case "Open"
                btnVorige.Enabled = False
                btnVolgende.Enabled = True
                btnVoltooien.Enabled = False
                btnVoltooien.Text = "Voltooien"
                btnVoltooien.Image = GetResBitmap("Voltooien.mbmp")
                picNavigatie.Image = GetResBitmap("Edex2Xml_open.png")

            Case "VerwerkValid", "VerwerkConv"
                btnVorige.Enabled = True
                btnVolgende.Enabled = False
                btnVoltooien.Enabled = True
                btnVoltooien.Text = "Voltooien"
                btnVoltooien.Image = GetResBitmap("Voltooien.mbmp")
                picNavigatie.Image = GetResBitmap("Edex2Xml_work.png")

            Case "ResultaatValid", "ResultaatConv"
                btnVorige.Enabled = True
                btnVolgende.Enabled = False
                btnVoltooien.Enabled = True
                ' On a Resultaat tab Voltooien becomes 'Sluiten', matching btnVoltooien_Click
                ' closing the form there.
                btnVoltooien.Text = "Sluiten"
                btnVoltooien.Image = GetResBitmap("Sluiten.mbmp")
                picNavigatie.Image = GetResBitmap("Edex2Xml_resultaat.png")

            Case "Info"
                btnVorige.Enabled = True
                btnVolgende.Enabled = False
                btnVoltooien.Enabled = False
                btnVoltooien.Text = "Voltooien"
                btnVoltooien.Image = GetResBitmap("Voltooien.mbmp")
                picNavigatie.Image = GetResBitmap("Edex2Xml_start.png")
        End Select

    End Sub

    ''' <summary>
    ''' Returns both Verwerk and both Resultaat tabs to their empty state: work panels hidden, dark
    ''' red hints shown, no school year selected, conversion scope set to all files and output path
    ''' emptied. With no year selected StartConversie does nothing until one is chosen. Called at
    ''' load and after a confirmed return to Open.
    ''' </summary>
    Private Sub ResetStatusVerwerkEnResultaat()

        ' Controle Verwerk validatie
        lblVerwerkValidUitleg.Visible = True
        lblVerwerkValidUitleg.ForeColor = Color.DarkRed
        pnlVerwerkValidUitleg.Visible = False
        pnlVerwerkValid.Visible = False
        lblVerwerkValidUitleg.Text = "Er is geen (geldig) EDEXML bestand opgegeven." & vbCrLf & _
                 "U dient op het 'Open' scherm eerst een EDEXML bestand op te geven."

        ' Conversie Verwerk conversie
        cbSchooljaar.SelectedIndex = -1
        rbConvAlles.Checked = True
        txtEdexmlBestandConv.Text = ""
        lblVerwerkConvUitleg.Visible = True
        lblVerwerkConvUitleg.ForeColor = Color.DarkRed
        pnlVerwerkConvUitleg.Visible = False
        pnlVerwerkConv.Visible = False
        lblVerwerkConvUitleg.Text = "Er is geen (geldige) map met EDEX2000 bestanden opgegeven." & vbCrLf & _
                "U dient op het 'Open' scherm eerst de map met EDEX2000 bestanden op te geven."

        ' Resultaat validatie
        lblResultaatValidUitleg.ForeColor = Color.DarkRed
        lblResultaatValidUitleg.Text = "Er is nog geen 'Resultaat'." & vbCrLf & _
                "Volg de stappen 'Open' en 'Verwerk'."
        lblResultaatValidUitleg.Visible = True
        pnlResultaatValid1.Visible = False
        pnlResultaatValid.Visible = False

        ' Resultaat conversie
        lblResultaatConvUitleg.ForeColor = Color.DarkRed
        lblResultaatConvUitleg.Text = "Er is nog geen 'Resultaat'." & vbCrLf & _
                "Volg de stappen 'Open' en 'Verwerk'."
        lblResultaatConvUitleg.Visible = True
        pnlResultaatConv1.Visible = False
        pnlResultaatConv.Visible = False

    End Sub

    Private Sub rbValidation_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbValidation.CheckedChanged

        Dim newColor As Color
        Dim newFontStyle As FontStyle

        ' The checked choice is shown in bold with normal text colour for its file fields, the
        ' other in regular weight with grey text.
        If rbValidation.Checked Then
            newFontStyle = FontStyle.Bold
            newColor = SystemColors.ControlText
        Else
            newFontStyle = FontStyle.Regular
            newColor = SystemColors.GrayText
        End If
        ' New Font(existing, style) keeps the family and size and only changes the style.
        rbValidation.Font = New Font(rbValidation.Font, newFontStyle)
        lblEdexmlBestand.ForeColor = newColor
        txtEdexmlBestand.ForeColor = newColor
        btnBladerenEdexmlBestand.ForeColor = newColor

    End Sub

    Private Sub rbConversion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbConversion.CheckedChanged

        Dim newColor As Color
        Dim newFontStyle As FontStyle

        ' Same styling as rbValidation_CheckedChanged, applied to the conversion choice and its
        ' folder fields.
        If rbConversion.Checked Then
            newFontStyle = FontStyle.Bold
            newColor = SystemColors.ControlText
        Else
            newFontStyle = FontStyle.Regular
            newColor = SystemColors.GrayText
        End If
        rbConversion.Font = New Font(rbConversion.Font, newFontStyle)
        lblEdexMap.ForeColor = newColor
        txtEdexMap.ForeColor = newColor
        btnBladerenEdexMap.ForeColor = newColor

    End Sub

    ' Bladeren naar de map met de EDEX bestanden
    Private Sub btnBladerenEdexMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBladerenEdexMap.Click

        Dim openFolder As New FolderBrowserDialog

        ' Browsing for a folder selects the conversion job; the dialog starts at the current text
        ' or, when that is empty, at the folder of the running executable.
        rbConversion.Checked = True
        openFolder.Description = "Selecteer de map met EDEX2000 bestanden."
        If Len(txtEdexMap.Text) > 0 Then
            openFolder.SelectedPath = txtEdexMap.Text
        Else
            openFolder.SelectedPath = System.IO.Path.GetDirectoryName([Assembly].GetEntryAssembly.Location)
        End If
        ' Only OK updates the text, which in turn raises txtEdexMap_TextChanged.
        If openFolder.ShowDialog() = DialogResult.OK Then
            txtEdexMap.Text = openFolder.SelectedPath
        End If

    End Sub

    Private Sub txtEdexMap_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEdexMap.TextChanged

        ' Typing a folder also switches the job to conversion.
        rbConversion.Checked = True

    End Sub

    ' Bladeren naar het te verwerken EDEXML bestand
    Private Sub btnBladerenEdexmlBestand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBladerenEdexmlBestand.Click

        Dim openXml As New OpenFileDialog

        ' Browsing for a file selects the validation job; the dialog starts in the folder of the
        ' current path or else in the executable's folder.
        rbValidation.Checked = True
        openXml.Filter = "XML bestanden (*.xml)|*.xml|Alle bestanden (*.*)|*.*"
        If Len(txtEdexmlBestand.Text) > 0 Then
            openXml.InitialDirectory = System.IO.Path.GetDirectoryName(txtEdexmlBestand.Text)
        Else
            openXml.InitialDirectory = System.IO.Path.GetDirectoryName([Assembly].GetEntryAssembly.Location)
        End If

        If openXml.ShowDialog() = DialogResult.OK Then
            txtEdexmlBestand.Text = openXml.FileName
        End If

    End Sub

    Private Sub txtEdexmlBestand_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEdexmlBestand.TextChanged

        ' Editing the file path switches the job to validation.
        rbValidation.Checked = True

    End Sub

    Private Function OpenConversie() As Boolean

        ' Prepares the conversion Verwerk tab: checks the folder, lets edexConv search it,
        ' proposes a school year and output file, and fills the explanation text. On a failure the
        ' dark red hint gets a reason and the work panels stay hidden.
        Dim edexMap As String = txtEdexMap.Text
        Dim schooljaar As String
        Dim jaar As Integer

        lblVerwerkConvUitleg.Visible = True
        lblVerwerkConvUitleg.ForeColor = Color.DarkRed
        pnlVerwerkConvUitleg.Visible = False
        pnlVerwerkConv.Visible = False

        ' Or evaluates both sides; Directory.Exists returns False for an empty string, so an empty
        ' text fails either way.
        If edexMap.Length = 0 Or Not System.IO.Directory.Exists(edexMap) Then
            lblVerwerkConvUitleg.Text = "Er is geen (geldige) map met EDEX2000 bestanden opgegeven." & vbCrLf & _
                    "U dient op het 'Open' scherm eerst de map met EDEX2000 bestanden op te geven."
            Return False
        End If

        ' Check de Edex2000data
        edexConv.Edex2000Data.EDEXMapNaam = edexMap
        ' The search always looks for every file type; the scope chosen on the Verwerk tab is
        ' applied later in StartConversie.
        edexConv.Edex2000Data.EDEXBestanden = EDEXConversieLib.Edex2000Data.EDEXBestandenEnum.Alles
        If Not edexConv.Edex2000Data.SearchEDEXBestanden() Then
            lblVerwerkConvUitleg.Text = "Er staan geen EDEX2000 bestanden in de opgegeven map '" & edexMap & "'."
            Return False
        End If

        ' Details wizard scherm zetten
        schooljaar = edexConv.Edex2000Data.GetSchooljaar
        If schooljaar.Length > 0 Then
            ' Schooljaar uit lln-yy bestand
            cbSchooljaar.Text = schooljaar
        Else
            ' File Write time (alleen wel als er ook echt een lln-yy bestand is)
            jaar = System.IO.File.GetLastWriteTime(edexConv.Edex2000Data.EdexLLBestand).Year
            ' Example: a file last written in March 2005 gives jaar 2004, index 13, item
            ' '2004-2005'; one written in September 2005 gives index 14, '2005-2006'.
            If System.IO.File.GetLastWriteTime(edexConv.Edex2000Data.EdexLLBestand).Month < 8 Then
                jaar -= 1
            End If
            ' Index 0 is "1991-1992", so the index is year minus 1991. Only years 1991..2019 map
            ' to an item in the list; a later year leaves no year selected.
            If jaar - 1991 < cbSchooljaar.Items.Count Then cbSchooljaar.SelectedIndex = jaar - 1991
        End If

        ' Only a successful search gets here: the work panels appear, the scope resets to all
        ' files and the output defaults to EDEXML.xml inside the chosen folder.
        lblVerwerkConvUitleg.Visible = False
        pnlVerwerkConvUitleg.Visible = True
        pnlVerwerkConv.Visible = True
        rbConvAlles.Checked = True
        txtEdexmlBestandConv.Text = System.IO.Path.Combine(edexMap, "EDEXML.xml")

        ' De uitleg in RTF
        LoadRtf(Me.rtfVerwerkConvUitleg, "UitlegConversie.rtf")
        ' Backslashes are doubled because a backslash starts a control word in RTF; each file
        ' placeholder becomes the file name, or '-' when no file of that type was found.
        rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf _
            .Replace("%edexMap%", Replace(edexMap, "\", "\\"))
        If Not edexConv.Edex2000Data.EdexLLBestand Is Nothing Then
            rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf _
                .Replace("%EdexLLBestand%", System.IO.Path.GetFileName(edexConv.Edex2000Data.EdexLLBestand))
        Else
            rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf.Replace("%EdexLLBestand%", "-")
        End If
        If Not edexConv.Edex2000Data.EdexGRBestand Is Nothing Then
            rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf _
                .Replace("%EdexGRBestand%", System.IO.Path.GetFileName(edexConv.Edex2000Data.EdexGRBestand))
        Else
            rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf.Replace("%EdexGRBestand%", "-")
        End If
        If Not edexConv.Edex2000Data.EdexLKBestand Is Nothing Then
            rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf _
                .Replace("%EdexLKBestand%", System.IO.Path.GetFileName(edexConv.Edex2000Data.EdexLKBestand))
        Else
            rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf.Replace("%EdexLKBestand%", "-")
        End If
        If Not edexConv.Edex2000Data.EdexLGBestand Is Nothing Then
            rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf _
                .Replace("%EdexLGBestand%", System.IO.Path.GetFileName(edexConv.Edex2000Data.EdexLGBestand))
        Else
            rtfVerwerkConvUitleg.Rtf = rtfVerwerkConvUitleg.Rtf.Replace("%EdexLGBestand%", "-")
        End If

        Return False
    End Function

    Private Function OpenValidatie() As Boolean

        ' Only checks that the path names an existing file before showing the validation work
        ' panels; the content is examined later in StartValidatie.
        Dim edexmlBestand As String = txtEdexmlBestand.Text
        lblVerwerkValidUitleg.Visible = True
        lblVerwerkValidUitleg.ForeColor = Color.DarkRed
        pnlVerwerkValidUitleg.Visible = False
        pnlVerwerkValid.Visible = False

        If edexmlBestand.Length = 0 Or Not System.IO.File.Exists(edexmlBestand) Then
            lblVerwerkValidUitleg.Text = "Er is geen (geldig) EDEXML bestand opgegeven." & vbCrLf & _
                  "U dient op het 'Open' scherm eerst een EDEXML bestand op te geven."
            Return False
        End If

        lblVerwerkValidUitleg.Visible = False
        pnlVerwerkValidUitleg.Visible = True
        pnlVerwerkValid.Visible = True

        Return False
    End Function

    Private Sub StartConversie()

        ' Runs the conversion set up on the Verwerk tab and fills the conversion Resultaat tab.
        ' Finally restores the cursor on every exit, including the early Exit Sub; an exception is
        ' shown as a message and leaves isResultaat unchanged.
        Dim edexLogBestand As String

        Try
            Me.Cursor = Cursors.WaitCursor
            Me.btnVoltooien.Enabled = False

            ' Conversie opstarten
            If cbSchooljaar.SelectedIndex = -1 Then
                ' Without a school year nothing runs and the Resultaat tab keeps its 'no result
                ' yet' text.
                lblResultaatConvUitleg.Visible = True
                lblResultaatConvUitleg.ForeColor = Color.DarkRed
                lblResultaatConvUitleg.Text = "Er is nog geen 'Resultaat'." & vbCrLf & _
                        "Volg de stappen 'Open' en 'Verwerk'."
                Exit Sub
            End If

            ' Maps the radio buttons to the set of files to convert; if none is checked, the
            ' all-files scope set by OpenConversie stays.
            If rbConvAlles.Checked Then
                edexConv.Edex2000Data.EDEXBestanden = EDEXConversieLib.Edex2000Data.EDEXBestandenEnum.Alles
            ElseIf rbConvLrlEnGrp.Checked Then
                edexConv.Edex2000Data.EDEXBestanden = EDEXConversieLib.Edex2000Data.EDEXBestandenEnum.LeerlingEnGroep
            ElseIf rbConvLrl.Checked Then
                edexConv.Edex2000Data.EDEXBestanden = EDEXConversieLib.Edex2000Data.EDEXBestandenEnum.Leerling
            End If

            ' The item text, e.g. '2004-2005', is passed to the conversion. The EDEXML file is
            ' written only when Converteer returns True, while the counters and log below are
            ' shown either way.
            If edexConv.Converteer(cbSchooljaar.SelectedItem.ToString()) Then
                ' Schrijf het EDEXML bestand
                edexConv.EdexMLData.WriteXml(txtEdexmlBestandConv.Text)
            End If

            ' Resultaat wizard scherm zetten
            LoadRtf(Me.rtfResultaatConv1, "ResultaatConversie1.rtf")
            ' The template gets the output path and then 20 counters: Oud, Nieuw, Info,
            ' Waarschuwing and Fout for each of the groups LL, GR, LK and LG.
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("%edexmlbestand%", Replace(Me.txtEdexmlBestandConv.Text, "\", "\\"))
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLLold#", edexConv.AantalLL.Oud.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalGRold#", edexConv.AantalGR.Oud.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLKold#", edexConv.AantalLK.Oud.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLGold#", edexConv.AantalLG.Oud.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLLnew#", edexConv.AantalLL.Nieuw.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalGRnew#", edexConv.AantalGR.Nieuw.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLKnew#", edexConv.AantalLK.Nieuw.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLGnew#", edexConv.AantalLG.Nieuw.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLLinfo#", edexConv.AantalLL.Info.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalGRinfo#", edexConv.AantalGR.Info.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLKinfo#", edexConv.AantalLK.Info.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLGinfo#", edexConv.AantalLG.Info.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLLwaarschuwing#", edexConv.AantalLL.Waarschuwing.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalGRwaarschuwing#", edexConv.AantalGR.Waarschuwing.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLKwaarschuwing#", edexConv.AantalLK.Waarschuwing.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLGwaarschuwing#", edexConv.AantalLG.Waarschuwing.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLLfout#", edexConv.AantalLL.Fout.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalGRfout#", edexConv.AantalGR.Fout.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLKfout#", edexConv.AantalLK.Fout.ToString)
            rtfResultaatConv1.Rtf = rtfResultaatConv1.Rtf.Replace("#AantalLGfout#", edexConv.AantalLG.Fout.ToString)

            lblResultaatConvUitleg.Visible = False
            pnlResultaatConv1.Visible = True
            ' A log file is written beside the output only when there are log entries; for output
            ' D:\edex\EDEXML.xml it is D:\edex\EDEXML_conversie.log.
            If Me.edexConv.EDEXLogCollection.Count > 0 Then
                edexLogBestand = IO.Path.Combine(IO.Path.GetDirectoryName(txtEdexmlBestandConv.Text), _
                        IO.Path.GetFileNameWithoutExtension(txtEdexmlBestandConv.Text) & "_conversie.log")
                edexConv.EDEXLogCollection.WriteLog(edexLogBestand)
                pnlResultaatConv.Visible = True
                lblResultaatConv2.Text = "Details van de conversie zijn vastgelegd in het logbestand:" & vbCrLf & edexLogBestand
            Else
                pnlResultaatConv.Visible = False
            End If

            ' Set only after the whole result is shown, so a run that threw does not make a return
            ' to Open ask for confirmation.
            isResultaat = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnDetailsConv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetailsConv.Click

        ' Opens a non-modal log window over the conversion log kept in edexConv.
        Dim logForm As New frmLog(String.Format("Loggegevens conversie naar EDEXML bestand '{0}'", txtEdexmlBestandConv.Text), _
                                 edexConv.EDEXLogCollection, frmLog.LogType.Conversie)
        logForm.Show()

    End Sub

    ' Bladeren naar het EDEXML bestand
    Private Sub btnBladerenEdexmlBestandConv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBladerenEdexmlBestandConv.Click

        Dim saveXml As New SaveFileDialog

        ' The dialog result is not checked; a cancelled dialog leaves FileName empty, so the text
        ' keeps its value.
        saveXml.Title = "Selecteer de bestandsnaam voor het EDEXML bestand"
        saveXml.DefaultExt = "xml"
        saveXml.Filter = "XML bestanden|*.xml"
        ' Starts in the folder of the current output path, by default the EDEX folder proposed by
        ' OpenConversie.
        saveXml.InitialDirectory = System.IO.Path.GetDirectoryName(txtEdexmlBestandConv.Text)
        saveXml.ShowDialog()
        If saveXml.FileName.Length > 0 Then
            txtEdexmlBestandConv.Text = saveXml.FileName
        End If

    End Sub

    Private Sub StartValidatie()

        ' Checks the chosen EDEXML file at the levels ticked and builds the validation Resultaat
        ' tab from an RTF template. Level 1 asks for well-formedness, level 2 for validity, and
        ' level 3 also loads the file into the new EdexMLData and runs its business rules, but
        ' only when the validator check passed.
        Dim metBedrijfsregels As Boolean
        Dim isGoed As Boolean
        Dim edexmlBestand As String
        Dim cNiveau As EDEXConversieLib.EdexMLValidator.ControleNiveau
        Dim resultaat As String
        Dim result As String
        Dim edexLogBestand As String

        Try

            Me.Cursor = Cursors.WaitCursor
            Me.btnVoltooien.Enabled = False

            ' A new EdexMLData per run keeps business-rule log entries from earlier runs out of
            ' this result and the Details window.
            edexMLData = New EDEXConversieLib.EdexMLData
            edexmlBestand = txtEdexmlBestand.Text
            edexValid.XmlFile = edexmlBestand
            metBedrijfsregels = False
            ' Levels 2 and 3 both ask the validator for Valid. Level 3 only adds the business-rule
            ' check through metBedrijfsregels.
            If chkNiveau3.Checked Then
                cNiveau = EDEXConversieLib.EdexMLValidator.ControleNiveau.Valid
                metBedrijfsregels = True
            ElseIf chkNiveau2.Checked Then
                cNiveau = EDEXConversieLib.EdexMLValidator.ControleNiveau.Valid
            ElseIf chkNiveau1.Checked Then
                cNiveau = EDEXConversieLib.EdexMLValidator.ControleNiveau.WellFormed
            End If
            ' Business rules run only on a file that passed Controleer, and their outcome replaces
            ' isGoed.
            isGoed = edexValid.Controleer(cNiveau)
            If isGoed Then
                If metBedrijfsregels Then
                    edexMLData.Load(edexmlBestand)
                    isGoed = edexMLData.CheckBusinessRules
                End If
            End If


            ' Resultaat wizard scherm zetten
            resultaat = GetResString("ResultaatValidatie1.rtf")
            ' One RTF line per checked level is built, each prefixed by goedRtf or foutRtf; since
            ' the checkboxes keep lower levels checked, level 3 yields three lines. A file failing
            ' the schema with level 3 checked shows both the Valid and the Business rules line as
            ' failed.
            If chkNiveau1.Checked Then
                If edexValid.IsWellFormed Then
                    result = result & goedRtf
                Else
                    result = result & foutRtf
                End If
                result = result & "\tab Well-formed\par"
            End If
            If chkNiveau2.Checked Then
                If edexValid.IsValid Then
                    result = result & goedRtf
                Else
                    result = result & foutRtf
                End If
                result = result & "\tab Valid\par"
            End If
            If chkNiveau3.Checked Then
                ' isGoed holds the combined outcome, so a schema failure also shows the
                ' business-rules line as failed.
                If isGoed Then
                    result = result & goedRtf
                Else
                    result = result & foutRtf
                End If
                result = result & "\tab Business rules\par"
            End If
            ' The template's %edexmlbestand% gets the path with doubled backslashes and %result%
            ' the lines built above; the finished text is assigned as RTF.
            resultaat = resultaat.Replace("%edexmlbestand%", Replace(edexmlBestand, "\", "\\"))
            resultaat = resultaat.Replace("%result%", result)
            rtfResultaatValid1.Rtf = resultaat

            lblResultaatValidUitleg.Visible = False
            pnlResultaatValid1.Visible = True
            ' On any failure both logs are written to the same file name beside the input, e.g.
            ' school.xml gives school_controle.log, and the panel naming that file is shown.
            If Not isGoed Then
                edexLogBestand = IO.Path.Combine( _
                    IO.Path.GetDirectoryName(edexmlBestand), _
                    IO.Path.GetFileNameWithoutExtension(edexmlBestand) & "_controle.log")
                edexValid.EDEXLogCollection.WriteLog(edexLogBestand)
                edexMLData.EDEXLogCollection.WriteLog(edexLogBestand)
                pnlResultaatValid.Visible = True
                lblResultaatValid2.Text = "Details van de controle zijn vastgelegd in het logbestand:" & vbCrLf & edexLogBestand
            Else
                pnlResultaatValid.Visible = False
            End If

            isResultaat = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub chkNiveau1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNiveau1.CheckedChanged

        ' The three levels nest: 1 cannot be unchecked while 2 is checked, 3 forces 2 and 2 forces
        ' 1. Setting Checked to its current value raises no event, so the chained handlers stop
        ' after one round.
        If chkNiveau2.Checked Then
            chkNiveau1.Checked = True
        End If

    End Sub

    Private Sub chkNiveau2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNiveau2.CheckedChanged

        ' Unchecking 2 while 3 is checked puts it back; a checked 2 then keeps 1 checked.
        If chkNiveau3.Checked Then
            chkNiveau2.Checked = True
        End If
        If chkNiveau2.Checked Then
            chkNiveau1.Checked = True
        End If

    End Sub

    Private Sub chkNiveau3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNiveau3.CheckedChanged

        ' Checking 3 sets 2, whose handler then sets 1.
        If chkNiveau3.Checked Then
            chkNiveau2.Checked = True
        End If

    End Sub

    Private Sub btnDetailsValid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDetailsValid.Click

        ' This log window gets lines from two sources, the validator and the business-rule data of
        ' the last run, in that order.
        Dim logForm As New frmLog(String.Format("Loggegevens controle EDEXML bestand '{0}'", txtEdexmlBestand.Text), _
                                 frmLog.LogType.Validatie)
        logForm.AddLogRegels(edexValid.EDEXLogCollection)
        logForm.AddLogRegels(edexMLData.EDEXLogCollection)
        logForm.Show()

    End Sub

    ' Laad de RTB text uit embedded resources
    Private Sub LoadRtf(ByVal rtf As RichTextBox, ByVal resourceName As String)

        ' A resource name is the form type's namespace, a dot and the file name, so 'Info.rtf' is
        ' looked up as the namespace followed by '.Info.rtf'; the stream is read as RTF.
        rtf.LoadFile(Me.GetType.Assembly.GetManifestResourceStream( _
              Me.GetType.Namespace & "." & resourceName), RichTextBoxStreamType.RichText)

    End Sub

    ' Lees de embedded resource en return string
    Private Function GetResString(ByVal resourceName As String) As String

        ' Returns the raw resource text; StartValidatie edits it as RTF markup before assigning it
        ' to a control.
        Dim sr As New System.IO.StreamReader( _
           Me.GetType.Assembly.GetManifestResourceStream( _
           Me.GetType.Namespace & "." & resourceName))
        GetResString = sr.ReadToEnd
        sr.Close()

    End Function

    ' Lees een bitmap embedded resource
    Private Function GetResBitmap(ByVal resourceName As String) As System.Drawing.Bitmap

        ' The bitmap is built straight from the resource stream and serves both the .mbmp and the
        ' .png resources.
        Return New System.Drawing.Bitmap(Me.GetType.Assembly.GetManifestResourceStream( _
           Me.GetType.Namespace & "." & resourceName))

    End Function

    Private Sub frmEDEX_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' Keeps the navigation picture twice as high as wide, so the hotspot scale derived from
        ' the height alone also fits the width.
        picNavigatie.Width = picNavigatie.Height / 2

    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Dim helpUrl As String
        Dim processInfo As System.Diagnostics.ProcessStartInfo

        ' The manual is a PDF next to the executable; Process.Start opens it with the program
        ' associated with the file type, and any failure, such as a missing file, shows a warning
        ' instead.
        helpUrl = IO.Path.Combine(Application.StartupPath, "Edex2XML_Toolkit_handleiding.pdf")

        Try
            processInfo = New ProcessStartInfo(helpUrl)
            processInfo.WindowStyle = ProcessWindowStyle.Maximized
            System.Diagnostics.Process.Start(processInfo)
        Catch ex As Exception
            MessageBox.Show("Het help bestand '" & helpUrl & "' kon niet worden geopend", _
                    "Edex2XML toolkit", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

#End Region

End Class
