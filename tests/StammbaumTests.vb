''' <summary>Stammbaum: one test a job, through Form1 as the program starts it.</summary>
Public Class StammbaumTests
    Inherits MitBaum

    <Fact>
    Public Sub Start_ListetStammbaumOrdner()
        ' The fixed main folder is expected among ListBox1's entries while the tree list is still
        ' hidden.
        Assert.Contains(Baum.Haupt, Eintraege(B.Liste("ListBox1")))
        Assert.False(B.Liste("ListBox4").Visible)
    End Sub

    <Fact>
    Public Sub HauptordnerKlick_ListetBaeumeMitDatendatei()
        Waehle(B.Liste("ListBox1"), Baum.Haupt)
        Klick(B.F, "Listbox1_Click")
        ' Only StammAlt has a Daten file, so StammLeer is not offered, and the shown name drops
        ' the "Stamm" prefix.
        Assert.Equal({"Alt"}, Eintraege(B.Liste("ListBox4")))
        Assert.True(B.Liste("ListBox4").Visible)
        Assert.Equal("Stammbaum aus obiger Liste wählen", B.Text("Label1"))
    End Sub

    <Fact>
    Public Sub BaumKlick_ListetPersonenUndZeichen()
        B.Oeffne()
        Dim namen() As String = Eintraege(B.Liste("ListBox2"))
        ' 16 of the 17 records appear, because Zoe from 2999 is left out. ListBox2 shows them as
        ' "Name, Vorname".
        Assert.Equal(16, namen.Length)
        Assert.Equal("Ur, Otto", namen(0))
        Assert.DoesNotContain("Zukunft, Zoe", namen)
        ' Both values come from the continuation lines of their records.
        Assert.Equal("Berlin", B.F.HolZei("195001011", ";go="))
        Assert.Equal("1980", B.F.HolZei("196001011", ";mi="))
        ' There is one symbol per Zeichen file, indexed by the two-digit number in its name, with
        ' "10" and "20" taken from the rest of the name.
        Assert.Equal(4, B.F.szmax)
        Assert.Equal({"011020.png", "10", "20"}, {B.F.SZei(1, 0), B.F.SZei(1, 1), B.F.SZei(1, 2)})
        Assert.Equal({"331020.png", "10", "20"}, {B.F.SZei(33, 0), B.F.SZei(33, 1), B.F.SZei(33, 2)})
        Assert.True(B.Liste("ListBox1").Visible And B.Liste("ListBox4").Visible)
        Dim datei As String = NeuerOrdner() & "/Solo.txt"
        Schreibe(datei, "193003031;Solo, Sam;go=Bonn;")
        ' Calling holdat on another data file replaces the person list with that file's single
        ' record.
        Ruf(B.F, "holdat", datei)
        Assert.Equal({"Solo, Sam"}, Eintraege(B.Liste("ListBox2")))
        Directory.Delete(Path.GetDirectoryName(datei), True)
    End Sub

    <Fact>
    Public Sub Namenssuche_EngtListenEin()
        B.Oeffne()
        Dim suche As TextBox = Element(Of TextBox)(B.F, "TextBox1")
        suche.Text = "em"
        ' Matches appear as "Vorname Name", and case is ignored.
        Assert.Equal({"Emil Alt"}, Eintraege(B.Liste("ListBox2")))
        suche.Text = "fr"
        Assert.Equal({"Frida Neu", "Kurt Fremd"}, Eintraege(B.Liste("ListBox2")))
        ' Dora is found by her birth name Lang (gn), not by her name Kurz.
        suche.Text = "lang"
        Assert.Equal({"Dora Kurz"}, Eintraege(B.Liste("ListBox2")))
        ' A single character brings back the full list in "Name, Vorname" form.
        suche.Text = "1"
        Assert.Equal(16, B.Liste("ListBox2").Items.Count)
        Assert.Equal("Ur, Otto", B.Liste("ListBox2").Items(0))
        Element(Of TextBox)(B.F, "TextBox2").Text = "ber"
        ' TextBox2 filters ListBox3 the same way: Eva is found through gn=Berg and Bernd through
        ' his first name.
        Assert.Equal({"Eva Alt", "Bernd Alt"}, Eintraege(B.Liste("ListBox3")))
    End Sub

    <Fact>
    Public Sub PersonKlick_ZeigtPersonPartnerUndKnoepfe()
        B.Personen("Alt, Bernd")
        ' Bernd has his own preview, and his partner Dora has none, so she gets 200000002.
        Assert.Equal("Bernd Alt : 1.1.1920", B.Text("Label1"))
        Assert.EndsWith("/Vorschau/192001011/192001011.jpg", Element(Of PictureBox)(B.F, "PictureBox1").ImageLocation)
        Assert.Equal("Partner", B.Text("Label2"))
        Assert.Equal("Dora Kurz : 6.6.1921", B.Text("Label3"))
        Assert.EndsWith("/Vorschau/200000002/200000002.jpg", Element(Of PictureBox)(B.F, "PictureBox2").ImageLocation)
        Assert.Equal("Stammbaum für Bernd Alt erzeugen", B.Text("Button1"))
        Assert.Equal("Dokumentenübersicht für Bernd Alt erzeugen", B.Text("Button8"))
        ' Button7 leads to the choice of a second person.
        Assert.True(B.Knopf("Button7").Visible And B.Knopf("Button7").Enabled)
        Waehle(B.Liste("ListBox2"), "Fremd, Kurt")
        ' Kurt has no preview of his own and gets 200000001.
        Assert.EndsWith("/Vorschau/200000001/200000001.jpg", Element(Of PictureBox)(B.F, "PictureBox1").ImageLocation)
    End Sub

    <Fact>
    Public Sub ZweitePerson_NenntErstesAhnenpaar()
        B.Personen("Alt, Emil", "Neu, Frida")
        ' Frida's mother Clara is Bernd's sister, so Adam and Eva are grandparents of both.
        Assert.Equal("1. Ahnenpaar: Eva Alt und Adam Alt!", B.Text("Label5"))
        Assert.Equal("Frida Neu", B.Text("Label2"))
    End Sub

    <Fact>
    Public Sub Button1_SchreibtStammbaumblatt()
        B.Personen("Ur, Uwe")
        B.Knopf("Button1").PerformClick()
        Dim seite As String = B.Seite("Personen/Stammbaum/200001021.htm")
        Assert.Equal(6, Anzahl(seite, "<table"))
        Assert.Contains("<a href=""../Beschreibung/197501021.htm"">Toni Ur</a>", seite)
        ' Otto's name stands vertically, one letter per line including the blank, as VerTex writes
        ' it at width 1.
        Assert.Contains("O<br>t<br>t<br>o<br> <br>U<br>r", seite)
        ' explorer.exe is called with "/e," followed by the page's path.
        Assert.Contains("/e," & Baum.Stamm & "/Personen/Stammbaum/200001021.htm", Aufrufe(B.Log))
    End Sub

    <Fact>
    Public Sub Button2_SchreibtBeschreibung()
        ' A preview in Dokumente/Vorschau, named by the ID with last digit 0, is expected to
        ' appear as the birth certificate link.
        Bild(Baum.Stamm & "/Dokumente/Vorschau/192001011/192001010.jpg")
        B.Personen("Alt, Bernd")
        B.Knopf("Button2").PerformClick()
        Dim seite As String = B.Seite("Personen/Beschreibung/192001011.htm")
        Assert.Contains("<a href=""../../Dokumente/Vorschau/192001011/192001010.jpg"">" & vbCrLf & "Geburtsurkunde: 1.1.1920</a><br>", seite)
        ' Each part comes from a key of Bernd's record: td gives the baptism, st gives 1990, av
        ' the adoptive father Otto, pm the foster mother Pia, gi the sister Clara, hd together
        ' with pi the marriage to Dora, and ki the children.
        For Each teil As String In {"1.1.1920<br>", "Köln<br>", "<br>1990", "Getauft am: 10.1.1920",
                                    "Vater<br>", "Adam Alt</a>", "Adoptiv-Vater<br>", "Otto Ur</a>",
                                    "Mutter<br>", "Eva Alt</a>", "Pflegemutter<br>", "Pia Pflege</a>",
                                    "<b>Geschwister</b>", "Clara Alt</a>", "10.6.1945 Dora Kurz<br>",
                                    "<b>Kinder</b>", "Emil Alt</a>", "Hanna Alt</a>"}
            Assert.Contains(teil, seite)
        Next
        Assert.Contains("/e," & Baum.Stamm & "/Personen/Beschreibung/192001011.htm", Aufrufe(B.Log))
    End Sub

    <Fact>
    Public Sub Button3und4_SchreibenAlleSeitenUndVerzeichnis()
        B.Personen("Alt, Emil")
        B.Knopf("Button3").PerformClick()
        B.Knopf("Button4").PerformClick()
        ' Each folder holds 16 person pages plus 0-Alle.htm.
        Assert.Equal(17, Directory.GetFiles(Baum.Stamm & "/Personen/Stammbaum").Length)
        Assert.Equal(17, Directory.GetFiles(Baum.Stamm & "/Personen/Beschreibung").Length)
        Assert.Contains("Wähle einen der <b>16 Stammbäume</b>", B.Seite("Personen/Stammbaum/0-Alle.htm"))
        Assert.Contains("<a href=""192001011.htm"">" & vbCrLf & "<img src=""../Vorschau/192001011/192001011.jpg""", B.Seite("Personen/Beschreibung/0-Alle.htm"))
        ' Waits for both calls, one per index page.
        Dim gesehen As String = Aufrufe(B.Log, 2)
        Assert.Contains(Baum.Stamm & "/Personen/Stammbaum/0-Alle.htm", gesehen)
        Assert.Contains(Baum.Stamm & "/Personen/Beschreibung/0-Alle.htm", gesehen)
    End Sub

    <Fact>
    Public Sub Button8_SchreibtDokumentenkatalog()
        Directory.CreateDirectory(Baum.Stamm & "/Dokumente/Sammlung")
        ' With the PDF, brief.jpg and foto.jpg, Emil has 3 documents; the .txt holding the
        ' captions is not counted.
        File.WriteAllText(Baum.Stamm & "/Dokumente/Doku/195001011/akte.pdf", "%PDF-1.4")
        Bild(Baum.Stamm & "/Dokumente/Vorschau/195001011/akte.jpg")
        B.Personen("Alt, Emil")
        B.Knopf("Button8").PerformClick()
        Dim seite As String = B.Seite("Dokumente/Sammlung/195001011.htm")
        ' The PDF gets its preview from Dokumente/Vorschau. brief.jpg's 4:3 shape and foto.jpg's
        ' 3:4 shape, each at height 180, give the widths 240 and 135.
        Assert.Contains("<a href=""../Doku/195001011/akte.pdf"">" & vbCrLf & "<img src=""../Vorschau/195001011/akte.jpg"" border=""0"" width=""240"" height=""180""></a>", seite)
        Assert.Contains("<img src=""../Vorschau/195001011/brief.jpg"" border=""0"" width=""240"" height=""180""></a>" & vbCrLf & "<br>Taufschein" & vbCrLf & "<br>1950", seite)
        Assert.Contains("<img src=""../Vorschau/195001011/foto.jpg"" border=""0"" width=""135"" height=""180""></a>" & vbCrLf & "<br>Hochzeit", seite)
        Assert.Equal("Emil Alt hat 3 Dokumente, diese anzeigen?", B.Text("Button8"))
        Assert.Contains("/e," & Baum.Stamm & "/Dokumente/Sammlung/195001011.htm", Aufrufe(B.Log))
    End Sub

    <Fact>
    Public Sub Button9_SchreibtAlleKataloge()
        B.Personen("Alt, Emil")
        ' Emil is the only person with a Doku folder, so exactly one catalog is written and
        ' counted.
        B.Knopf("Button9").PerformClick()
        Assert.True(File.Exists(Baum.Stamm & "/Dokumente/Sammlung/195001011.htm"))
        Dim alle As String = B.Seite("Dokumente/Sammlung/0-Alle.htm")
        Assert.Contains("<a href=""195001011.htm"">" & vbCrLf & "<img src=""../../Personen/Vorschau/195001011/195001011.jpg""", alle)
        Assert.Contains("Wähle einen der <b>1 Dokumentenkataloge</b>", alle)
        Assert.Equal("1 gespeicherte Dokumentenkataloge", B.Text("Button9"))
        Assert.Contains(Baum.Stamm & "/Dokumente/Sammlung/0-Alle.htm", Aufrufe(B.Log))
    End Sub

    <Fact>
    Public Sub Button10_OeffnetAlbumVonCD()
        Schreibe(Baum.Stamm & "/Alben/195001011-00.htm", "<html>Album</html>")
        B.Personen("Alt, Emil")
        ' disc is set by hand and the handler is called directly; the album page named by the ID
        ' plus "-00" is then opened.
        B.F.disc = True
        Klick(B.F, "Button10_Click")
        Assert.Equal("Familienalbum Emil Alt öffnen", B.Text("Button10"))
        Assert.Contains("/e," & Baum.Stamm & "/Alben/195001011-00.htm", Aufrufe(B.Log))
    End Sub

    <Fact>
    Public Sub Button5_ZeigtHilfe()
        B.Oeffne()
        B.Knopf("Button5").PerformClick()
        ' The help page under the main folder is passed to explorer.exe.
        Assert.Contains(Baum.Haupt & "/Hilfe/Hilfe.htm", Aufrufe(B.Log))
    End Sub

End Class
