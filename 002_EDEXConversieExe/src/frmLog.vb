''' <summary>
''' A form that lists the entries of an EdexLogCollection in a list view, one row per entry. The
''' detailed constructor loads three icons, builds the form, then fills the list. AddLogRegels gives
''' each entry a label text and an icon index by its kind, then adds its table, line number and
''' message as further columns. GetResBitmap turns embedded resources into icons.
''' </summary>
Public Class frmLog

    Private title As String
    Private logCollection As EDEXConversieLib.EdexLogCollection

    Enum LogType
        Conversie
        Validatie
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal title As String, ByVal logSoort As LogType)
        MyBase.New()
        InitializeComponent()
        ' The order of these three adds fixes the image indexes used in AddLogRegels: 0 info, 1
        ' warning, 2 error.
        imgDetails.Images.Add(GetResBitmap("Melding_info.mbmp"))
        imgDetails.Images.Add(GetResBitmap("Melding_waarschuwing.mbmp"))
        imgDetails.Images.Add(GetResBitmap("Melding_fout.mbmp"))
        lblTitle.Text = title
    End Sub
    Public Sub New(ByVal title As String, ByVal edexLogCollection As EDEXConversieLib.EdexLogCollection, ByVal logSoort As LogType)
        ' Chains to the two-argument constructor first, so the icons exist before any rows refer
        ' to them.
        Me.New(title, logSoort)
        AddLogRegels(edexLogCollection)
    End Sub

    ''' <summary>
    ''' Appends rows without clearing existing ones, so repeated calls add to the list.
    ''' </summary>
    Public Sub AddLogRegels(ByVal edexLogCollection As EDEXConversieLib.EdexLogCollection)
        Dim item As ListViewItem
        Dim edexLog As EDEXConversieLib.EdexLog
        For Each edexLog In edexLogCollection
            Select Case edexLog.Log
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.StartConversie
                    item = lvwDetails.Items.Add("Start conversie", 0)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.StartWellFormed
                    item = lvwDetails.Items.Add("Start controle syntax", 0)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.StartValidation
                    item = lvwDetails.Items.Add("Start controle structuur", 0)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.StartBusinessRules
                    item = lvwDetails.Items.Add("Start controle bedrijfsregels", 0)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.RegelVerwijderd
                    ' For example, RegelVerwijderd gets index 2 and so the error icon, while
                    ' KeyOngelding gets index 1, the warning icon.
                    item = lvwDetails.Items.Add("Regel verwijderd", 2)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.KeyOngelding
                    item = lvwDetails.Items.Add("Key ongeldig", 1)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.WaardeOngeldig
                    item = lvwDetails.Items.Add("Waarde ongeldig", 0)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.XmlSyntax
                    item = lvwDetails.Items.Add("XML syntax", 2)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.XmlSchema
                    item = lvwDetails.Items.Add("XML structuur", 2)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.Bedrijfsregel
                    item = lvwDetails.Items.Add("Bedrijfsregel", 1)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.StopConversie
                    item = lvwDetails.Items.Add("Stop conversie", 0)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.StopWellFormed
                    item = lvwDetails.Items.Add("Stop controle syntax", 0)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.StopValidation
                    item = lvwDetails.Items.Add("Stop controle structuur", 0)
                Case EDEXConversieLib.EdexLog.EDEXLogEnum.StopBusinessRules
                    item = lvwDetails.Items.Add("Stop controle bedrijfsregels", 0)
            End Select

            ' Sub items fill the columns after the label in this order: table, line number,
            ' message.
            item.SubItems.Add(edexLog.Tabel.ToString)
            item.SubItems.Add(edexLog.RegelNr.ToString)
            item.SubItems.Add(edexLog.Melding)
        Next
    End Sub

    Private Function GetResBitmap(ByVal resourceName As String) As Bitmap
        ' resource opvragen (wordt geretourneerd als stream)
        Dim bronStream As IO.Stream = Me.GetType().Assembly.GetManifestResourceStream(Me.GetType().Namespace & "." & resourceName)
        ' A Bitmap made from a stream needs that stream for its lifetime, so the image is copied
        ' into a separate bitmap before the stream is closed.
        Dim bronBitmap As Bitmap = New Bitmap(bronStream)
        GetResBitmap = New Bitmap(bronBitmap.Width, bronBitmap.Height)

        Dim g As Graphics = Graphics.FromImage(GetResBitmap)
        Dim brush As New SolidBrush(SystemColors.Window)
        ' Filling with the window colour first means transparent parts of the source take on the
        ' list's background colour once drawn over it.
        g.FillRectangle(brush, 0, 0, bronBitmap.Width, bronBitmap.Height)
        g.DrawImage(bronBitmap, 0, 0)
        brush.Dispose()
        g.Dispose()
        bronBitmap.Dispose()
        bronStream.Close()

    End Function

End Class
