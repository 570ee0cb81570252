Imports System.Text
Imports EDEXConversieLib.Zip

''' <summary>
''' Exercises the Compression functions and the Zip class of EDEXConversieLib through round trips
''' via strings, bytes, files and streams.
''' </summary>
Public Class ZipTests
    Private Shared Function Namen(ByVal zip As Zip) As String()
        ' Ordinal sorting lets the expected arrays be written in a fixed order whatever order the
        ' zip keeps its items in.
        Return zip.ZippedItems.Cast(Of ZipItem)().Select(Function(i) i.FullName).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
    End Function

    <Fact>
    Public Sub CompressThenDecompressGivesTheInputBack()
        Dim tekst As String = String.Concat(Enumerable.Repeat("EDEX2000 naar EDEXML ", 200))
        Assert.Equal(tekst, EDEXConversieLib.Compression.Decompress(EDEXConversieLib.Compression.Compress(tekst)))
        ' Non-ASCII text survives when the same encoding is passed both ways.
        Assert.Equal("één", EDEXConversieLib.Compression.Decompress(EDEXConversieLib.Compression.Compress("één", Encoding.UTF8), Encoding.UTF8))
        Dim bytes() As Byte = Encoding.ASCII.GetBytes(tekst)
        Dim gecomprimeerd() As Byte = EDEXConversieLib.Compression.CompressByte(bytes)
        ' The text is 21 characters repeated 200 times, 4200 bytes, so the compressed result must
        ' be under 420 bytes.
        Assert.True(gecomprimeerd.Length < bytes.Length \ 10)
        Assert.Equal(bytes, EDEXConversieLib.Compression.DecompressByte(gecomprimeerd))
    End Sub

    <Fact>
    Public Sub ZipsIntoAProtectedFileAndUnzipsWithFilters()
        Dim map As String = ConversieTests.NieuweMap()
        Dim bron As String = Path.Combine(map, "bron.txt")
        File.WriteAllText(bron, "bestand")
        Dim ds As New DataSet("gegevens")
        ds.Tables.Add("rij").Columns.Add("veld")
        ds.Tables(0).Rows.Add("waarde")

        Dim zip As New Zip
        Dim voortgang As New List(Of Byte)
        Dim items As New List(Of String)
        ' Progress events are collected; the last percent reported must be 100.
        AddHandler zip.ZipProgress, Sub(s, e) voortgang.Add(e.percent)
        AddHandler zip.ZipItemProgress, Sub(s, e) items.Add(e.ItemName)
        ' The data set is stored under its own name plus .xml, giving gegevens.xml.
        Assert.True(zip.AddDataset(ds))
        Assert.True(zip.AddFile(bron, "map"))
        ' Adding the same source again without a folder gives a second entry, bron.txt, beside
        ' map\bron.txt.
        Assert.True(zip.AddFiles({New FileInfo(bron)}))
        Assert.True(zip.AddStream(New MemoryStream(Encoding.UTF8.GetBytes("stroom")), "stroom.bin"))
        Assert.True(zip.AddString("tekst", "tekst.txt", "map"))
        Dim archief As String = Path.Combine(map, "archief.zip")
        Assert.True(zip.ZipToFile(archief, "geheim", "commentaar"))
        Assert.Equal(CByte(100), voortgang.Last())
        Assert.Contains("map\tekst.txt", items)
        Assert.Equal("commentaar", New Zip().GetComment(archief))

        Dim uit As New Zip
        Dim commentaar As String = Nothing
        ' The pattern "*" with the right password extracts every item and returns the archive
        ' comment through the ByRef argument.
        Assert.True(uit.UnZip(archief, "*", "geheim", commentaar))
        Assert.Equal("commentaar", commentaar)
        Assert.Equal({"bron.txt", "gegevens.xml", "map\bron.txt", "map\tekst.txt", "stroom.bin"}, Namen(uit))
        Assert.Equal("tekst", uit.ZippedItems("map\tekst.txt").GetContent())
        Assert.Equal(Encoding.UTF8.GetBytes("stroom"), uit.ZippedItems("stroom.bin").GetByteContent())
        Assert.Equal("waarde", uit.ZippedItems("gegevens.xml").GetDataSet().Tables("rij").Rows(0)("veld"))
        Assert.True(uit.ZippedItems("bron.txt").Verify())

        Dim gefilterd As New Zip
        ' Patterns separated by | are each matched, here one wildcard and one exact name.
        Assert.True(gefilterd.UnZip(archief, "*.xml|stroom.bin", "geheim"))
        Assert.Equal({"gegevens.xml", "stroom.bin"}, Namen(gefilterd))
    End Sub

    <Fact>
    Public Sub ToByteArraySetsTheCommentAndUnzipsFromBytes()
        Dim zip As New Zip
        zip.AddString("a", "a.txt")
        zip.AddString("b", "b.txt")
        zip.AddString("<c/>", "c.xml")
        Dim bytes() As Byte = Nothing
        ' The bytes come back through the ByRef argument; Nothing is passed as the password.
        Assert.True(zip.ToByteArray(bytes, Nothing, "opmerking"))
        ' The items were moved into the zip, so a next zip starts empty.
        Assert.Empty(Namen(zip))

        Dim uit As New Zip
        Dim commentaar As String = Nothing
        ' An empty password string opens an archive written with Nothing as its password.
        Assert.True(uit.UnZip(bytes, "a.txt|*.xml", "", commentaar))
        Assert.Equal("opmerking", commentaar)
        Assert.Equal({"a.txt", "c.xml"}, Namen(uit))
    End Sub

    <Fact>
    Public Sub AWrongPasswordAndAMissingFileEndAsTheZipClassHandlesThem()
        Dim map As String = ConversieTests.NieuweMap()
        Dim archief As String = Path.Combine(map, "archief.zip")
        Dim zip As New Zip
        zip.AddString("inhoud", "a.txt")
        Assert.True(zip.ZipToFile(archief, "goed"))

        Dim uit As New Zip
        Dim fouten As New List(Of Exception)
        ' A wrong password shows up once through the ZipItemException event rather than as a
        ' thrown exception, and nothing is extracted.
        AddHandler uit.ZipItemException, Sub(s, e) fouten.Add(e.Exception)
        uit.UnZip(archief, "*", "fout")
        Assert.Single(fouten)
        Assert.Empty(Namen(uit))

        Dim ontbrekend As New Zip
        ' A missing source makes AddFile return False and keeps the error in LastException.
        Assert.False(ontbrekend.AddFile(Path.Combine(map, "bestaat-niet.txt")))
        Assert.IsType(Of FileNotFoundException)(ontbrekend.LastException)
        Assert.False(ontbrekend.UnZip(Path.Combine(map, "bestaat-niet.zip")))
    End Sub
End Class
