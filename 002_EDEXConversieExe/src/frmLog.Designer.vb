Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    Friend WithEvents ColTabel As System.Windows.Forms.ColumnHeader
    Friend WithEvents colMelding As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents colRegelNr As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwDetails As System.Windows.Forms.ListView
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents imgDetails As System.Windows.Forms.ImageList
    Friend WithEvents colLog As System.Windows.Forms.ColumnHeader
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLog))
        Me.lvwDetails = New System.Windows.Forms.ListView
        Me.colLog = New System.Windows.Forms.ColumnHeader
        Me.ColTabel = New System.Windows.Forms.ColumnHeader
        Me.colRegelNr = New System.Windows.Forms.ColumnHeader
        Me.colMelding = New System.Windows.Forms.ColumnHeader
        Me.imgDetails = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwDetails
        '
        Me.lvwDetails.BackColor = System.Drawing.SystemColors.Window
        Me.lvwDetails.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colLog, Me.ColTabel, Me.colRegelNr, Me.colMelding})
        Me.lvwDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwDetails.FullRowSelect = True
        Me.lvwDetails.Location = New System.Drawing.Point(0, 40)
        Me.lvwDetails.Name = "lvwDetails"
        Me.lvwDetails.Size = New System.Drawing.Size(712, 413)
        Me.lvwDetails.SmallImageList = Me.imgDetails
        Me.lvwDetails.TabIndex = 3
        Me.lvwDetails.View = System.Windows.Forms.View.Details
        '
        'colLog
        '
        Me.colLog.Text = "Log"
        Me.colLog.Width = 120
        '
        'ColTabel
        '
        Me.ColTabel.Text = "Tabel"
        Me.ColTabel.Width = 100
        '
        'colRegelNr
        '
        Me.colRegelNr.Text = "Regelnr"
        Me.colRegelNr.Width = 50
        '
        'colMelding
        '
        Me.colMelding.Text = "Melding"
        Me.colMelding.Width = 420
        '
        'imgDetails
        '
        Me.imgDetails.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgDetails.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgDetails.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Panel1.Controls.Add(Me.lblTitle)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(712, 40)
        Me.Panel1.TabIndex = 5
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblTitle.Location = New System.Drawing.Point(14, 10)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(686, 16)
        Me.lblTitle.TabIndex = 5
        Me.lblTitle.Text = "Title"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmLog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(712, 453)
        Me.Controls.Add(Me.lvwDetails)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLog"
        Me.Text = "Edex2XML toolkit - Loggegevens"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
