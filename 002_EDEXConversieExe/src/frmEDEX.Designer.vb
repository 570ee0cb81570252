Partial Class frmEDEX
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl2 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl3 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents rbValidation As System.Windows.Forms.RadioButton
    Friend WithEvents rbConversion As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtEdexmlBestand As System.Windows.Forms.TextBox
    Friend WithEvents btnBladerenEdexmlBestand As System.Windows.Forms.Button
    Friend WithEvents lblEdexmlBestand As System.Windows.Forms.Label
    Friend WithEvents lblEdexMap As System.Windows.Forms.Label
    Friend WithEvents txtEdexMap As System.Windows.Forms.TextBox
    Friend WithEvents btnBladerenEdexMap As System.Windows.Forms.Button
    Friend WithEvents btnVolgende As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents tabWizard As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents lblVerwerkConvUitleg As System.Windows.Forms.Label
    Friend WithEvents pnlVerwerkConv As System.Windows.Forms.Panel
    Friend WithEvents lblConverteren As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBladerenEdexmlBestandConv As System.Windows.Forms.Button
    Friend WithEvents txtEdexmlBestandConv As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbSchooljaar As System.Windows.Forms.ComboBox
    Friend WithEvents UltraTabPageControl4 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents rbConvLrl As System.Windows.Forms.RadioButton
    Friend WithEvents rbConvLrlEnGrp As System.Windows.Forms.RadioButton
    Friend WithEvents rbConvAlles As System.Windows.Forms.RadioButton
    Friend WithEvents lblVerwerkConvVolgende As System.Windows.Forms.Label
    Friend WithEvents btnVoltooien As System.Windows.Forms.Button
    Friend WithEvents btnVorige As System.Windows.Forms.Button
    Friend WithEvents lblResultaatConvUitleg As System.Windows.Forms.Label
    Friend WithEvents lblVerwerkValidUitleg As System.Windows.Forms.Label
    Friend WithEvents pnlVerwerkValid As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkNiveau3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkNiveau2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkNiveau1 As System.Windows.Forms.CheckBox
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl6 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlResultaatConv As System.Windows.Forms.Panel
    Friend WithEvents btnDetailsConv As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnDetailsValid As System.Windows.Forms.Button
    Friend WithEvents lblResultaatValidUitleg As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents rtfResultaatConv1 As System.Windows.Forms.RichTextBox
    Friend WithEvents rtfResultaatValid1 As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlResultaatValid As System.Windows.Forms.Panel
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents pnlNavigatie As System.Windows.Forms.Panel
    Friend WithEvents picNavigatie As System.Windows.Forms.PictureBox
    Friend WithEvents sep2 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlResultaatValid1 As System.Windows.Forms.Panel
    Friend WithEvents pnlResultaatConv1 As System.Windows.Forms.Panel
    Friend WithEvents lblResultaatValid2 As System.Windows.Forms.Label
    Friend WithEvents lblResultaatConv2 As System.Windows.Forms.Label
    Friend WithEvents picLetOp As System.Windows.Forms.PictureBox
    Friend WithEvents pnlOpenUitleg As System.Windows.Forms.Panel
    Friend WithEvents rtfOpenUitleg As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlVerwerkValidUitleg As System.Windows.Forms.Panel
    Friend WithEvents rtfVerwerkValidUitleg As System.Windows.Forms.RichTextBox
    Friend WithEvents pnlVerwerkConvUitleg As System.Windows.Forms.Panel
    Friend WithEvents rtfVerwerkConvUitleg As System.Windows.Forms.RichTextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents rtfInfo As System.Windows.Forms.RichTextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEDEX))
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab4 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab5 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Dim UltraTab6 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab
        Me.UltraTabPageControl3 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.txtEdexMap = New System.Windows.Forms.TextBox
        Me.pnlOpenUitleg = New System.Windows.Forms.Panel
        Me.rtfOpenUitleg = New System.Windows.Forms.RichTextBox
        Me.btnBladerenEdexMap = New System.Windows.Forms.Button
        Me.lblEdexMap = New System.Windows.Forms.Label
        Me.txtEdexmlBestand = New System.Windows.Forms.TextBox
        Me.btnBladerenEdexmlBestand = New System.Windows.Forms.Button
        Me.lblEdexmlBestand = New System.Windows.Forms.Label
        Me.sep2 = New System.Windows.Forms.GroupBox
        Me.rbConversion = New System.Windows.Forms.RadioButton
        Me.rbValidation = New System.Windows.Forms.RadioButton
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.pnlVerwerkValidUitleg = New System.Windows.Forms.Panel
        Me.rtfVerwerkValidUitleg = New System.Windows.Forms.RichTextBox
        Me.pnlVerwerkValid = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkNiveau3 = New System.Windows.Forms.CheckBox
        Me.chkNiveau2 = New System.Windows.Forms.CheckBox
        Me.chkNiveau1 = New System.Windows.Forms.CheckBox
        Me.lblVerwerkValidUitleg = New System.Windows.Forms.Label
        Me.UltraTabPageControl2 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.pnlVerwerkConvUitleg = New System.Windows.Forms.Panel
        Me.rtfVerwerkConvUitleg = New System.Windows.Forms.RichTextBox
        Me.pnlVerwerkConv = New System.Windows.Forms.Panel
        Me.picLetOp = New System.Windows.Forms.PictureBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblVerwerkConvVolgende = New System.Windows.Forms.Label
        Me.cbSchooljaar = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnBladerenEdexmlBestandConv = New System.Windows.Forms.Button
        Me.txtEdexmlBestandConv = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblConverteren = New System.Windows.Forms.Label
        Me.rbConvLrl = New System.Windows.Forms.RadioButton
        Me.rbConvLrlEnGrp = New System.Windows.Forms.RadioButton
        Me.rbConvAlles = New System.Windows.Forms.RadioButton
        Me.lblVerwerkConvUitleg = New System.Windows.Forms.Label
        Me.UltraTabPageControl5 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.pnlResultaatValid1 = New System.Windows.Forms.Panel
        Me.rtfResultaatValid1 = New System.Windows.Forms.RichTextBox
        Me.pnlResultaatValid = New System.Windows.Forms.Panel
        Me.lblResultaatValid2 = New System.Windows.Forms.Label
        Me.btnDetailsValid = New System.Windows.Forms.Button
        Me.lblResultaatValidUitleg = New System.Windows.Forms.Label
        Me.UltraTabPageControl4 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.pnlResultaatConv1 = New System.Windows.Forms.Panel
        Me.rtfResultaatConv1 = New System.Windows.Forms.RichTextBox
        Me.pnlResultaatConv = New System.Windows.Forms.Panel
        Me.lblResultaatConv2 = New System.Windows.Forms.Label
        Me.btnDetailsConv = New System.Windows.Forms.Button
        Me.lblResultaatConvUitleg = New System.Windows.Forms.Label
        Me.UltraTabPageControl6 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.rtfInfo = New System.Windows.Forms.RichTextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.tabWizard = New Infragistics.Win.UltraWinTabControl.UltraTabControl
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
        Me.pnlNavigatie = New System.Windows.Forms.Panel
        Me.btnVorige = New System.Windows.Forms.Button
        Me.btnVoltooien = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnVolgende = New System.Windows.Forms.Button
        Me.btnInfo = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.picNavigatie = New System.Windows.Forms.PictureBox
        Me.UltraTabPageControl3.SuspendLayout()
        Me.pnlOpenUitleg.SuspendLayout()
        Me.UltraTabPageControl1.SuspendLayout()
        Me.pnlVerwerkValidUitleg.SuspendLayout()
        Me.pnlVerwerkValid.SuspendLayout()
        Me.UltraTabPageControl2.SuspendLayout()
        Me.pnlVerwerkConvUitleg.SuspendLayout()
        Me.pnlVerwerkConv.SuspendLayout()
        CType(Me.picLetOp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl5.SuspendLayout()
        Me.pnlResultaatValid1.SuspendLayout()
        Me.pnlResultaatValid.SuspendLayout()
        Me.UltraTabPageControl4.SuspendLayout()
        Me.pnlResultaatConv1.SuspendLayout()
        Me.pnlResultaatConv.SuspendLayout()
        Me.UltraTabPageControl6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tabWizard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabWizard.SuspendLayout()
        Me.pnlNavigatie.SuspendLayout()
        CType(Me.picNavigatie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraTabPageControl3
        '
        Me.UltraTabPageControl3.Controls.Add(Me.txtEdexMap)
        Me.UltraTabPageControl3.Controls.Add(Me.pnlOpenUitleg)
        Me.UltraTabPageControl3.Controls.Add(Me.btnBladerenEdexMap)
        Me.UltraTabPageControl3.Controls.Add(Me.lblEdexMap)
        Me.UltraTabPageControl3.Controls.Add(Me.txtEdexmlBestand)
        Me.UltraTabPageControl3.Controls.Add(Me.btnBladerenEdexmlBestand)
        Me.UltraTabPageControl3.Controls.Add(Me.lblEdexmlBestand)
        Me.UltraTabPageControl3.Controls.Add(Me.sep2)
        Me.UltraTabPageControl3.Controls.Add(Me.rbConversion)
        Me.UltraTabPageControl3.Controls.Add(Me.rbValidation)
        Me.UltraTabPageControl3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl3.Name = "UltraTabPageControl3"
        Me.UltraTabPageControl3.Size = New System.Drawing.Size(507, 411)
        '
        'txtEdexMap
        '
        Me.txtEdexMap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEdexMap.Location = New System.Drawing.Point(32, 374)
        Me.txtEdexMap.Name = "txtEdexMap"
        Me.txtEdexMap.Size = New System.Drawing.Size(353, 20)
        Me.txtEdexMap.TabIndex = 69
        '
        'pnlOpenUitleg
        '
        Me.pnlOpenUitleg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlOpenUitleg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlOpenUitleg.Controls.Add(Me.rtfOpenUitleg)
        Me.pnlOpenUitleg.Location = New System.Drawing.Point(16, 16)
        Me.pnlOpenUitleg.Name = "pnlOpenUitleg"
        Me.pnlOpenUitleg.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlOpenUitleg.Size = New System.Drawing.Size(480, 176)
        Me.pnlOpenUitleg.TabIndex = 74
        '
        'rtfOpenUitleg
        '
        Me.rtfOpenUitleg.BackColor = System.Drawing.SystemColors.Window
        Me.rtfOpenUitleg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfOpenUitleg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfOpenUitleg.Location = New System.Drawing.Point(8, 8)
        Me.rtfOpenUitleg.Name = "rtfOpenUitleg"
        Me.rtfOpenUitleg.ReadOnly = True
        Me.rtfOpenUitleg.Size = New System.Drawing.Size(462, 158)
        Me.rtfOpenUitleg.TabIndex = 11
        Me.rtfOpenUitleg.Text = ""
        '
        'btnBladerenEdexMap
        '
        Me.btnBladerenEdexMap.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBladerenEdexMap.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBladerenEdexMap.Location = New System.Drawing.Point(392, 370)
        Me.btnBladerenEdexMap.Name = "btnBladerenEdexMap"
        Me.btnBladerenEdexMap.Size = New System.Drawing.Size(96, 26)
        Me.btnBladerenEdexMap.TabIndex = 71
        Me.btnBladerenEdexMap.Text = "Bladeren..."
        '
        'lblEdexMap
        '
        Me.lblEdexMap.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEdexMap.BackColor = System.Drawing.Color.Transparent
        Me.lblEdexMap.Location = New System.Drawing.Point(32, 344)
        Me.lblEdexMap.Name = "lblEdexMap"
        Me.lblEdexMap.Size = New System.Drawing.Size(352, 30)
        Me.lblEdexMap.TabIndex = 70
        Me.lblEdexMap.Text = "Selecteer de map waar de EDEX2000 bestanden staan die u wilt converteren."
        '
        'txtEdexmlBestand
        '
        Me.txtEdexmlBestand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEdexmlBestand.Location = New System.Drawing.Point(32, 264)
        Me.txtEdexmlBestand.Name = "txtEdexmlBestand"
        Me.txtEdexmlBestand.Size = New System.Drawing.Size(353, 20)
        Me.txtEdexmlBestand.TabIndex = 66
        '
        'btnBladerenEdexmlBestand
        '
        Me.btnBladerenEdexmlBestand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBladerenEdexmlBestand.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBladerenEdexmlBestand.Location = New System.Drawing.Point(392, 260)
        Me.btnBladerenEdexmlBestand.Name = "btnBladerenEdexmlBestand"
        Me.btnBladerenEdexmlBestand.Size = New System.Drawing.Size(96, 26)
        Me.btnBladerenEdexmlBestand.TabIndex = 68
        Me.btnBladerenEdexmlBestand.Text = "Bladeren..."
        '
        'lblEdexmlBestand
        '
        Me.lblEdexmlBestand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblEdexmlBestand.BackColor = System.Drawing.Color.Transparent
        Me.lblEdexmlBestand.Location = New System.Drawing.Point(32, 248)
        Me.lblEdexmlBestand.Name = "lblEdexmlBestand"
        Me.lblEdexmlBestand.Size = New System.Drawing.Size(336, 16)
        Me.lblEdexmlBestand.TabIndex = 67
        Me.lblEdexmlBestand.Text = "Selecteer EDEXML bestand:"
        '
        'sep2
        '
        Me.sep2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sep2.BackColor = System.Drawing.Color.Transparent
        Me.sep2.Location = New System.Drawing.Point(16, 296)
        Me.sep2.Name = "sep2"
        Me.sep2.Size = New System.Drawing.Size(475, 3)
        Me.sep2.TabIndex = 65
        Me.sep2.TabStop = False
        '
        'rbConversion
        '
        Me.rbConversion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbConversion.BackColor = System.Drawing.Color.Transparent
        Me.rbConversion.Checked = True
        Me.rbConversion.Location = New System.Drawing.Point(16, 312)
        Me.rbConversion.Name = "rbConversion"
        Me.rbConversion.Size = New System.Drawing.Size(456, 16)
        Me.rbConversion.TabIndex = 1
        Me.rbConversion.TabStop = True
        Me.rbConversion.Text = "Converteer set EDEX2000 bestanden naar een EDEXML bestand"
        Me.rbConversion.UseVisualStyleBackColor = False
        '
        'rbValidation
        '
        Me.rbValidation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.rbValidation.BackColor = System.Drawing.Color.Transparent
        Me.rbValidation.Location = New System.Drawing.Point(16, 216)
        Me.rbValidation.Name = "rbValidation"
        Me.rbValidation.Size = New System.Drawing.Size(456, 16)
        Me.rbValidation.TabIndex = 0
        Me.rbValidation.Text = "Controleer EDEXML bestand"
        Me.rbValidation.UseVisualStyleBackColor = False
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.pnlVerwerkValidUitleg)
        Me.UltraTabPageControl1.Controls.Add(Me.pnlVerwerkValid)
        Me.UltraTabPageControl1.Controls.Add(Me.lblVerwerkValidUitleg)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(507, 411)
        '
        'pnlVerwerkValidUitleg
        '
        Me.pnlVerwerkValidUitleg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlVerwerkValidUitleg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlVerwerkValidUitleg.Controls.Add(Me.rtfVerwerkValidUitleg)
        Me.pnlVerwerkValidUitleg.Location = New System.Drawing.Point(16, 16)
        Me.pnlVerwerkValidUitleg.Name = "pnlVerwerkValidUitleg"
        Me.pnlVerwerkValidUitleg.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlVerwerkValidUitleg.Size = New System.Drawing.Size(480, 192)
        Me.pnlVerwerkValidUitleg.TabIndex = 75
        '
        'rtfVerwerkValidUitleg
        '
        Me.rtfVerwerkValidUitleg.BackColor = System.Drawing.SystemColors.Window
        Me.rtfVerwerkValidUitleg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfVerwerkValidUitleg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfVerwerkValidUitleg.Location = New System.Drawing.Point(8, 8)
        Me.rtfVerwerkValidUitleg.Name = "rtfVerwerkValidUitleg"
        Me.rtfVerwerkValidUitleg.ReadOnly = True
        Me.rtfVerwerkValidUitleg.Size = New System.Drawing.Size(462, 174)
        Me.rtfVerwerkValidUitleg.TabIndex = 11
        Me.rtfVerwerkValidUitleg.Text = ""
        '
        'pnlVerwerkValid
        '
        Me.pnlVerwerkValid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlVerwerkValid.BackColor = System.Drawing.Color.Transparent
        Me.pnlVerwerkValid.Controls.Add(Me.Label6)
        Me.pnlVerwerkValid.Controls.Add(Me.Label3)
        Me.pnlVerwerkValid.Controls.Add(Me.chkNiveau3)
        Me.pnlVerwerkValid.Controls.Add(Me.chkNiveau2)
        Me.pnlVerwerkValid.Controls.Add(Me.chkNiveau1)
        Me.pnlVerwerkValid.Location = New System.Drawing.Point(8, 248)
        Me.pnlVerwerkValid.Name = "pnlVerwerkValid"
        Me.pnlVerwerkValid.Size = New System.Drawing.Size(489, 160)
        Me.pnlVerwerkValid.TabIndex = 72
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(8, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(296, 16)
        Me.Label6.TabIndex = 77
        Me.Label6.Text = "Druk op Voltooien om de controle te starten."
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(296, 16)
        Me.Label3.TabIndex = 76
        Me.Label3.Text = "Selecteer het niveau  van EDEXML controle:"
        '
        'chkNiveau3
        '
        Me.chkNiveau3.BackColor = System.Drawing.Color.Transparent
        Me.chkNiveau3.Checked = True
        Me.chkNiveau3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNiveau3.Location = New System.Drawing.Point(40, 80)
        Me.chkNiveau3.Name = "chkNiveau3"
        Me.chkNiveau3.Size = New System.Drawing.Size(296, 16)
        Me.chkNiveau3.TabIndex = 75
        Me.chkNiveau3.Text = "Niveau 3: Business rules (bedrijfsregels)"
        Me.chkNiveau3.UseVisualStyleBackColor = False
        '
        'chkNiveau2
        '
        Me.chkNiveau2.BackColor = System.Drawing.Color.Transparent
        Me.chkNiveau2.Checked = True
        Me.chkNiveau2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNiveau2.Location = New System.Drawing.Point(40, 56)
        Me.chkNiveau2.Name = "chkNiveau2"
        Me.chkNiveau2.Size = New System.Drawing.Size(296, 16)
        Me.chkNiveau2.TabIndex = 74
        Me.chkNiveau2.Text = "Niveau 2: Valid (structuur)"
        Me.chkNiveau2.UseVisualStyleBackColor = False
        '
        'chkNiveau1
        '
        Me.chkNiveau1.BackColor = System.Drawing.Color.Transparent
        Me.chkNiveau1.Checked = True
        Me.chkNiveau1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNiveau1.Location = New System.Drawing.Point(40, 32)
        Me.chkNiveau1.Name = "chkNiveau1"
        Me.chkNiveau1.Size = New System.Drawing.Size(296, 16)
        Me.chkNiveau1.TabIndex = 73
        Me.chkNiveau1.Text = "Niveau 1: Well-formed (syntax)"
        Me.chkNiveau1.UseVisualStyleBackColor = False
        '
        'lblVerwerkValidUitleg
        '
        Me.lblVerwerkValidUitleg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVerwerkValidUitleg.BackColor = System.Drawing.Color.Transparent
        Me.lblVerwerkValidUitleg.Location = New System.Drawing.Point(16, 16)
        Me.lblVerwerkValidUitleg.Name = "lblVerwerkValidUitleg"
        Me.lblVerwerkValidUitleg.Size = New System.Drawing.Size(480, 32)
        Me.lblVerwerkValidUitleg.TabIndex = 3
        Me.lblVerwerkValidUitleg.Text = "Uitleg..."
        '
        'UltraTabPageControl2
        '
        Me.UltraTabPageControl2.Controls.Add(Me.pnlVerwerkConvUitleg)
        Me.UltraTabPageControl2.Controls.Add(Me.pnlVerwerkConv)
        Me.UltraTabPageControl2.Controls.Add(Me.lblVerwerkConvUitleg)
        Me.UltraTabPageControl2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl2.Name = "UltraTabPageControl2"
        Me.UltraTabPageControl2.Size = New System.Drawing.Size(507, 411)
        '
        'pnlVerwerkConvUitleg
        '
        Me.pnlVerwerkConvUitleg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlVerwerkConvUitleg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlVerwerkConvUitleg.Controls.Add(Me.rtfVerwerkConvUitleg)
        Me.pnlVerwerkConvUitleg.Location = New System.Drawing.Point(16, 16)
        Me.pnlVerwerkConvUitleg.Name = "pnlVerwerkConvUitleg"
        Me.pnlVerwerkConvUitleg.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlVerwerkConvUitleg.Size = New System.Drawing.Size(480, 192)
        Me.pnlVerwerkConvUitleg.TabIndex = 76
        '
        'rtfVerwerkConvUitleg
        '
        Me.rtfVerwerkConvUitleg.BackColor = System.Drawing.SystemColors.Window
        Me.rtfVerwerkConvUitleg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfVerwerkConvUitleg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfVerwerkConvUitleg.Location = New System.Drawing.Point(8, 8)
        Me.rtfVerwerkConvUitleg.Name = "rtfVerwerkConvUitleg"
        Me.rtfVerwerkConvUitleg.ReadOnly = True
        Me.rtfVerwerkConvUitleg.Size = New System.Drawing.Size(462, 174)
        Me.rtfVerwerkConvUitleg.TabIndex = 11
        Me.rtfVerwerkConvUitleg.Text = ""
        '
        'pnlVerwerkConv
        '
        Me.pnlVerwerkConv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlVerwerkConv.BackColor = System.Drawing.Color.Transparent
        Me.pnlVerwerkConv.Controls.Add(Me.picLetOp)
        Me.pnlVerwerkConv.Controls.Add(Me.Label12)
        Me.pnlVerwerkConv.Controls.Add(Me.lblVerwerkConvVolgende)
        Me.pnlVerwerkConv.Controls.Add(Me.cbSchooljaar)
        Me.pnlVerwerkConv.Controls.Add(Me.Label2)
        Me.pnlVerwerkConv.Controls.Add(Me.btnBladerenEdexmlBestandConv)
        Me.pnlVerwerkConv.Controls.Add(Me.txtEdexmlBestandConv)
        Me.pnlVerwerkConv.Controls.Add(Me.Label1)
        Me.pnlVerwerkConv.Controls.Add(Me.lblConverteren)
        Me.pnlVerwerkConv.Controls.Add(Me.rbConvLrl)
        Me.pnlVerwerkConv.Controls.Add(Me.rbConvLrlEnGrp)
        Me.pnlVerwerkConv.Controls.Add(Me.rbConvAlles)
        Me.pnlVerwerkConv.Location = New System.Drawing.Point(8, 216)
        Me.pnlVerwerkConv.Name = "pnlVerwerkConv"
        Me.pnlVerwerkConv.Size = New System.Drawing.Size(491, 192)
        Me.pnlVerwerkConv.TabIndex = 3
        '
        'picLetOp
        '
        Me.picLetOp.Location = New System.Drawing.Point(230, 18)
        Me.picLetOp.Name = "picLetOp"
        Me.picLetOp.Size = New System.Drawing.Size(16, 16)
        Me.picLetOp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLetOp.TabIndex = 81
        Me.picLetOp.TabStop = False
        '
        'Label12
        '
        Me.Label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(248, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(232, 42)
        Me.Label12.TabIndex = 80
        Me.Label12.Text = "Kies zorgvuldig het schooljaar welke voor de set EDEX2000 bestanden van toepassing" & _
            " is"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVerwerkConvVolgende
        '
        Me.lblVerwerkConvVolgende.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVerwerkConvVolgende.BackColor = System.Drawing.Color.Transparent
        Me.lblVerwerkConvVolgende.Location = New System.Drawing.Point(8, 168)
        Me.lblVerwerkConvVolgende.Name = "lblVerwerkConvVolgende"
        Me.lblVerwerkConvVolgende.Size = New System.Drawing.Size(473, 16)
        Me.lblVerwerkConvVolgende.TabIndex = 79
        Me.lblVerwerkConvVolgende.Text = "Druk op Voltooien om de conversie te starten"
        '
        'cbSchooljaar
        '
        Me.cbSchooljaar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSchooljaar.Location = New System.Drawing.Point(88, 16)
        Me.cbSchooljaar.Name = "cbSchooljaar"
        Me.cbSchooljaar.Size = New System.Drawing.Size(128, 21)
        Me.cbSchooljaar.TabIndex = 76
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 75
        Me.Label2.Text = "Schooljaar:"
        '
        'btnBladerenEdexmlBestandConv
        '
        Me.btnBladerenEdexmlBestandConv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBladerenEdexmlBestandConv.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnBladerenEdexmlBestandConv.Location = New System.Drawing.Point(384, 136)
        Me.btnBladerenEdexmlBestandConv.Name = "btnBladerenEdexmlBestandConv"
        Me.btnBladerenEdexmlBestandConv.Size = New System.Drawing.Size(96, 26)
        Me.btnBladerenEdexmlBestandConv.TabIndex = 74
        Me.btnBladerenEdexmlBestandConv.Text = "Bladeren..."
        '
        'txtEdexmlBestandConv
        '
        Me.txtEdexmlBestandConv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEdexmlBestandConv.Location = New System.Drawing.Point(8, 136)
        Me.txtEdexmlBestandConv.Name = "txtEdexmlBestandConv"
        Me.txtEdexmlBestandConv.Size = New System.Drawing.Size(369, 20)
        Me.txtEdexmlBestandConv.TabIndex = 73
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(385, 16)
        Me.Label1.TabIndex = 72
        Me.Label1.Text = "Selecteer de bestandsnaam voor het EDEXML bestand"
        '
        'lblConverteren
        '
        Me.lblConverteren.BackColor = System.Drawing.Color.Transparent
        Me.lblConverteren.Location = New System.Drawing.Point(8, 56)
        Me.lblConverteren.Name = "lblConverteren"
        Me.lblConverteren.Size = New System.Drawing.Size(72, 16)
        Me.lblConverteren.TabIndex = 70
        Me.lblConverteren.Text = "Converteren:"
        '
        'rbConvLrl
        '
        Me.rbConvLrl.BackColor = System.Drawing.Color.Transparent
        Me.rbConvLrl.Location = New System.Drawing.Point(88, 88)
        Me.rbConvLrl.Name = "rbConvLrl"
        Me.rbConvLrl.Size = New System.Drawing.Size(264, 16)
        Me.rbConvLrl.TabIndex = 69
        Me.rbConvLrl.Text = "Leerlingen"
        Me.rbConvLrl.UseVisualStyleBackColor = False
        '
        'rbConvLrlEnGrp
        '
        Me.rbConvLrlEnGrp.BackColor = System.Drawing.Color.Transparent
        Me.rbConvLrlEnGrp.Location = New System.Drawing.Point(88, 72)
        Me.rbConvLrlEnGrp.Name = "rbConvLrlEnGrp"
        Me.rbConvLrlEnGrp.Size = New System.Drawing.Size(256, 16)
        Me.rbConvLrlEnGrp.TabIndex = 68
        Me.rbConvLrlEnGrp.Text = "Leerlingen en Groepen"
        Me.rbConvLrlEnGrp.UseVisualStyleBackColor = False
        '
        'rbConvAlles
        '
        Me.rbConvAlles.BackColor = System.Drawing.Color.Transparent
        Me.rbConvAlles.Checked = True
        Me.rbConvAlles.Location = New System.Drawing.Point(88, 56)
        Me.rbConvAlles.Name = "rbConvAlles"
        Me.rbConvAlles.Size = New System.Drawing.Size(256, 16)
        Me.rbConvAlles.TabIndex = 67
        Me.rbConvAlles.TabStop = True
        Me.rbConvAlles.Text = "Leerlingen, Groepen en Leerkrachten"
        Me.rbConvAlles.UseVisualStyleBackColor = False
        '
        'lblVerwerkConvUitleg
        '
        Me.lblVerwerkConvUitleg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVerwerkConvUitleg.BackColor = System.Drawing.Color.Transparent
        Me.lblVerwerkConvUitleg.Location = New System.Drawing.Point(16, 16)
        Me.lblVerwerkConvUitleg.Name = "lblVerwerkConvUitleg"
        Me.lblVerwerkConvUitleg.Size = New System.Drawing.Size(480, 32)
        Me.lblVerwerkConvUitleg.TabIndex = 2
        Me.lblVerwerkConvUitleg.Text = "Onderstaande EDEX2000 bestanden zijn gevonden"
        '
        'UltraTabPageControl5
        '
        Me.UltraTabPageControl5.Controls.Add(Me.pnlResultaatValid1)
        Me.UltraTabPageControl5.Controls.Add(Me.pnlResultaatValid)
        Me.UltraTabPageControl5.Controls.Add(Me.lblResultaatValidUitleg)
        Me.UltraTabPageControl5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl5.Name = "UltraTabPageControl5"
        Me.UltraTabPageControl5.Size = New System.Drawing.Size(507, 411)
        '
        'pnlResultaatValid1
        '
        Me.pnlResultaatValid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlResultaatValid1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlResultaatValid1.Controls.Add(Me.rtfResultaatValid1)
        Me.pnlResultaatValid1.Location = New System.Drawing.Point(16, 16)
        Me.pnlResultaatValid1.Name = "pnlResultaatValid1"
        Me.pnlResultaatValid1.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlResultaatValid1.Size = New System.Drawing.Size(480, 152)
        Me.pnlResultaatValid1.TabIndex = 13
        '
        'rtfResultaatValid1
        '
        Me.rtfResultaatValid1.BackColor = System.Drawing.SystemColors.Window
        Me.rtfResultaatValid1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfResultaatValid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfResultaatValid1.Location = New System.Drawing.Point(8, 8)
        Me.rtfResultaatValid1.Name = "rtfResultaatValid1"
        Me.rtfResultaatValid1.ReadOnly = True
        Me.rtfResultaatValid1.Size = New System.Drawing.Size(462, 134)
        Me.rtfResultaatValid1.TabIndex = 11
        Me.rtfResultaatValid1.Text = ""
        '
        'pnlResultaatValid
        '
        Me.pnlResultaatValid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlResultaatValid.BackColor = System.Drawing.Color.Transparent
        Me.pnlResultaatValid.Controls.Add(Me.lblResultaatValid2)
        Me.pnlResultaatValid.Controls.Add(Me.btnDetailsValid)
        Me.pnlResultaatValid.Location = New System.Drawing.Point(8, 352)
        Me.pnlResultaatValid.Name = "pnlResultaatValid"
        Me.pnlResultaatValid.Size = New System.Drawing.Size(489, 56)
        Me.pnlResultaatValid.TabIndex = 12
        '
        'lblResultaatValid2
        '
        Me.lblResultaatValid2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblResultaatValid2.Location = New System.Drawing.Point(8, 8)
        Me.lblResultaatValid2.Name = "lblResultaatValid2"
        Me.lblResultaatValid2.Size = New System.Drawing.Size(344, 64)
        Me.lblResultaatValid2.TabIndex = 77
        '
        'btnDetailsValid
        '
        Me.btnDetailsValid.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDetailsValid.Location = New System.Drawing.Point(360, 8)
        Me.btnDetailsValid.Name = "btnDetailsValid"
        Me.btnDetailsValid.Size = New System.Drawing.Size(120, 26)
        Me.btnDetailsValid.TabIndex = 76
        Me.btnDetailsValid.Text = "Inzien details"
        '
        'lblResultaatValidUitleg
        '
        Me.lblResultaatValidUitleg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblResultaatValidUitleg.BackColor = System.Drawing.Color.Transparent
        Me.lblResultaatValidUitleg.Location = New System.Drawing.Point(16, 16)
        Me.lblResultaatValidUitleg.Name = "lblResultaatValidUitleg"
        Me.lblResultaatValidUitleg.Size = New System.Drawing.Size(481, 48)
        Me.lblResultaatValidUitleg.TabIndex = 6
        Me.lblResultaatValidUitleg.Text = "Uitleg..."
        '
        'UltraTabPageControl4
        '
        Me.UltraTabPageControl4.Controls.Add(Me.pnlResultaatConv1)
        Me.UltraTabPageControl4.Controls.Add(Me.pnlResultaatConv)
        Me.UltraTabPageControl4.Controls.Add(Me.lblResultaatConvUitleg)
        Me.UltraTabPageControl4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl4.Name = "UltraTabPageControl4"
        Me.UltraTabPageControl4.Size = New System.Drawing.Size(507, 411)
        '
        'pnlResultaatConv1
        '
        Me.pnlResultaatConv1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlResultaatConv1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlResultaatConv1.Controls.Add(Me.rtfResultaatConv1)
        Me.pnlResultaatConv1.Location = New System.Drawing.Point(16, 16)
        Me.pnlResultaatConv1.Name = "pnlResultaatConv1"
        Me.pnlResultaatConv1.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlResultaatConv1.Size = New System.Drawing.Size(480, 152)
        Me.pnlResultaatConv1.TabIndex = 5
        '
        'rtfResultaatConv1
        '
        Me.rtfResultaatConv1.BackColor = System.Drawing.SystemColors.Window
        Me.rtfResultaatConv1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfResultaatConv1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfResultaatConv1.Location = New System.Drawing.Point(8, 8)
        Me.rtfResultaatConv1.Name = "rtfResultaatConv1"
        Me.rtfResultaatConv1.ReadOnly = True
        Me.rtfResultaatConv1.Size = New System.Drawing.Size(462, 134)
        Me.rtfResultaatConv1.TabIndex = 1
        Me.rtfResultaatConv1.Text = ""
        '
        'pnlResultaatConv
        '
        Me.pnlResultaatConv.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlResultaatConv.BackColor = System.Drawing.Color.Transparent
        Me.pnlResultaatConv.Controls.Add(Me.lblResultaatConv2)
        Me.pnlResultaatConv.Controls.Add(Me.btnDetailsConv)
        Me.pnlResultaatConv.Location = New System.Drawing.Point(8, 352)
        Me.pnlResultaatConv.Name = "pnlResultaatConv"
        Me.pnlResultaatConv.Size = New System.Drawing.Size(489, 56)
        Me.pnlResultaatConv.TabIndex = 4
        '
        'lblResultaatConv2
        '
        Me.lblResultaatConv2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblResultaatConv2.Location = New System.Drawing.Point(8, 8)
        Me.lblResultaatConv2.Name = "lblResultaatConv2"
        Me.lblResultaatConv2.Size = New System.Drawing.Size(344, 64)
        Me.lblResultaatConv2.TabIndex = 78
        '
        'btnDetailsConv
        '
        Me.btnDetailsConv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDetailsConv.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDetailsConv.Location = New System.Drawing.Point(360, 8)
        Me.btnDetailsConv.Name = "btnDetailsConv"
        Me.btnDetailsConv.Size = New System.Drawing.Size(120, 26)
        Me.btnDetailsConv.TabIndex = 76
        Me.btnDetailsConv.Text = "Inzien details"
        '
        'lblResultaatConvUitleg
        '
        Me.lblResultaatConvUitleg.BackColor = System.Drawing.Color.Transparent
        Me.lblResultaatConvUitleg.Location = New System.Drawing.Point(16, 16)
        Me.lblResultaatConvUitleg.Name = "lblResultaatConvUitleg"
        Me.lblResultaatConvUitleg.Size = New System.Drawing.Size(481, 48)
        Me.lblResultaatConvUitleg.TabIndex = 3
        Me.lblResultaatConvUitleg.Text = "Uitleg..."
        '
        'UltraTabPageControl6
        '
        Me.UltraTabPageControl6.Controls.Add(Me.Panel2)
        Me.UltraTabPageControl6.Location = New System.Drawing.Point(0, 0)
        Me.UltraTabPageControl6.Name = "UltraTabPageControl6"
        Me.UltraTabPageControl6.Size = New System.Drawing.Size(507, 411)
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.SystemColors.Info
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.rtfInfo)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Location = New System.Drawing.Point(16, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(472, 376)
        Me.Panel2.TabIndex = 0
        '
        'rtfInfo
        '
        Me.rtfInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtfInfo.BackColor = System.Drawing.SystemColors.Info
        Me.rtfInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfInfo.Location = New System.Drawing.Point(80, 32)
        Me.rtfInfo.Name = "rtfInfo"
        Me.rtfInfo.ReadOnly = True
        Me.rtfInfo.Size = New System.Drawing.Size(376, 288)
        Me.rtfInfo.TabIndex = 3
        Me.rtfInfo.Text = ""
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(16, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(419, 327)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'tabWizard
        '
        Me.tabWizard.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.tabWizard.Controls.Add(Me.UltraTabPageControl1)
        Me.tabWizard.Controls.Add(Me.UltraTabPageControl2)
        Me.tabWizard.Controls.Add(Me.UltraTabPageControl3)
        Me.tabWizard.Controls.Add(Me.UltraTabPageControl4)
        Me.tabWizard.Controls.Add(Me.UltraTabPageControl5)
        Me.tabWizard.Controls.Add(Me.UltraTabPageControl6)
        Me.tabWizard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabWizard.Location = New System.Drawing.Point(205, 0)
        Me.tabWizard.Name = "tabWizard"
        Me.tabWizard.SharedControlsPage = Me.UltraTabSharedControlsPage1
        Me.tabWizard.Size = New System.Drawing.Size(507, 411)
        Me.tabWizard.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Wizard
        Me.tabWizard.TabIndex = 12
        UltraTab1.Key = "Open"
        UltraTab1.TabPage = Me.UltraTabPageControl3
        UltraTab1.Text = "Open"
        UltraTab2.Key = "VerwerkValid"
        UltraTab2.TabPage = Me.UltraTabPageControl1
        UltraTab2.Text = "Verwerk Validatie"
        UltraTab3.Key = "VerwerkConv"
        UltraTab3.TabPage = Me.UltraTabPageControl2
        UltraTab3.Text = "Verwerk Conversie"
        UltraTab4.Key = "ResultaatValid"
        UltraTab4.TabPage = Me.UltraTabPageControl5
        UltraTab4.Text = "Resultaat Validatie"
        UltraTab5.Key = "ResultaatConv"
        UltraTab5.TabPage = Me.UltraTabPageControl4
        UltraTab5.Text = "Resultaat Conversie"
        UltraTab6.Key = "Info"
        UltraTab6.TabPage = Me.UltraTabPageControl6
        UltraTab6.Text = "Info"
        Me.tabWizard.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3, UltraTab4, UltraTab5, UltraTab6})
        '
        'UltraTabSharedControlsPage1
        '
        Me.UltraTabSharedControlsPage1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        Me.UltraTabSharedControlsPage1.Size = New System.Drawing.Size(507, 411)
        '
        'pnlNavigatie
        '
        Me.pnlNavigatie.Controls.Add(Me.btnVorige)
        Me.pnlNavigatie.Controls.Add(Me.btnVoltooien)
        Me.pnlNavigatie.Controls.Add(Me.btnHelp)
        Me.pnlNavigatie.Controls.Add(Me.btnVolgende)
        Me.pnlNavigatie.Controls.Add(Me.btnInfo)
        Me.pnlNavigatie.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlNavigatie.Location = New System.Drawing.Point(0, 413)
        Me.pnlNavigatie.Name = "pnlNavigatie"
        Me.pnlNavigatie.Size = New System.Drawing.Size(712, 40)
        Me.pnlNavigatie.TabIndex = 38
        '
        'btnVorige
        '
        Me.btnVorige.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVorige.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVorige.Location = New System.Drawing.Point(400, 8)
        Me.btnVorige.Name = "btnVorige"
        Me.btnVorige.Size = New System.Drawing.Size(96, 26)
        Me.btnVorige.TabIndex = 4
        Me.btnVorige.Text = "Vorige"
        '
        'btnVoltooien
        '
        Me.btnVoltooien.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVoltooien.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVoltooien.Location = New System.Drawing.Point(600, 8)
        Me.btnVoltooien.Name = "btnVoltooien"
        Me.btnVoltooien.Size = New System.Drawing.Size(96, 26)
        Me.btnVoltooien.TabIndex = 3
        Me.btnVoltooien.Text = "Voltooien"
        '
        'btnHelp
        '
        Me.btnHelp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnHelp.Location = New System.Drawing.Point(8, 8)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(96, 26)
        Me.btnHelp.TabIndex = 2
        Me.btnHelp.Text = "Help"
        '
        'btnVolgende
        '
        Me.btnVolgende.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVolgende.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnVolgende.Location = New System.Drawing.Point(496, 8)
        Me.btnVolgende.Name = "btnVolgende"
        Me.btnVolgende.Size = New System.Drawing.Size(96, 26)
        Me.btnVolgende.TabIndex = 1
        Me.btnVolgende.Text = "Volgende"
        '
        'btnInfo
        '
        Me.btnInfo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnInfo.Location = New System.Drawing.Point(112, 8)
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.Size = New System.Drawing.Size(96, 26)
        Me.btnInfo.TabIndex = 2
        Me.btnInfo.Text = "Info"
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 411)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(712, 2)
        Me.GroupBox1.TabIndex = 64
        Me.GroupBox1.TabStop = False
        '
        'picNavigatie
        '
        Me.picNavigatie.Dock = System.Windows.Forms.DockStyle.Left
        Me.picNavigatie.Location = New System.Drawing.Point(0, 0)
        Me.picNavigatie.Name = "picNavigatie"
        Me.picNavigatie.Size = New System.Drawing.Size(205, 411)
        Me.picNavigatie.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picNavigatie.TabIndex = 25
        Me.picNavigatie.TabStop = False
        '
        'frmEDEX
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(712, 453)
        Me.Controls.Add(Me.tabWizard)
        Me.Controls.Add(Me.picNavigatie)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pnlNavigatie)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frmEDEX"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edex2XML toolkit"
        Me.UltraTabPageControl3.ResumeLayout(False)
        Me.UltraTabPageControl3.PerformLayout()
        Me.pnlOpenUitleg.ResumeLayout(False)
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.pnlVerwerkValidUitleg.ResumeLayout(False)
        Me.pnlVerwerkValid.ResumeLayout(False)
        Me.UltraTabPageControl2.ResumeLayout(False)
        Me.pnlVerwerkConvUitleg.ResumeLayout(False)
        Me.pnlVerwerkConv.ResumeLayout(False)
        Me.pnlVerwerkConv.PerformLayout()
        CType(Me.picLetOp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl5.ResumeLayout(False)
        Me.pnlResultaatValid1.ResumeLayout(False)
        Me.pnlResultaatValid.ResumeLayout(False)
        Me.UltraTabPageControl4.ResumeLayout(False)
        Me.pnlResultaatConv1.ResumeLayout(False)
        Me.pnlResultaatConv.ResumeLayout(False)
        Me.UltraTabPageControl6.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tabWizard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabWizard.ResumeLayout(False)
        Me.pnlNavigatie.ResumeLayout(False)
        CType(Me.picNavigatie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
