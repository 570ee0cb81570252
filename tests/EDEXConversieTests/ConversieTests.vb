Imports EDEXConversieLib

Public Class ConversieTests
    <Fact>
    Public Sub ConvertsAnEdex2000FolderIntoAValidEdexmlFile()
        Dim conv As New EdexConversie
        conv.Edex2000Data.EDEXMapNaam = Path.Combine(AppContext.BaseDirectory, "Data", "Edex2000")
        Assert.True(conv.Edex2000Data.SearchEDEXBestanden())
        Assert.Equal("2008-2009", conv.Edex2000Data.GetSchooljaar())
        Assert.True(conv.Converteer("2008-2009"))
        Dim bestand As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        conv.EdexMLData.WriteXml(bestand)
        Dim validator As New EdexMLValidator
        Assert.True(validator.Controleer(bestand))
    End Sub
End Class
