''' <summary>Stammbaum: the rules that the jobs rest on, on the tree that Baum writes.</summary>
Public Class StammbaumRegeln
    Inherits MitBaum

    <Fact>
    Public Sub Datum_Formate()
        ' Nine-digit IDs and eight-digit dates both give d.m.yyyy without leading zeros. Month 00
        ' leaves only the year, month 13 adds " ?", four digits give the year, and fewer digits
        ' give "".
        Assert.Equal("7.3.1905", B.F.Datum("190503071"))
        Assert.Equal("17.12.1905", B.F.Datum("19051217"))
        Assert.Equal("1905", B.F.Datum("19050007"))
        Assert.Equal("1905 ?", B.F.Datum("19051307"))
        Assert.Equal("1905", B.F.Datum("1905"))
        Assert.Equal("", B.F.Datum("190"))
    End Sub

    <Fact>
    Public Sub HolZei_LiestEinenSchluessel()
        B.Oeffne()
        ' The value is read after the key in the record of the given ID. st=1990 comes back padded
        ' as "19900000", and a missing key or an unknown ID gives "".
        Assert.Equal("Köln", B.F.HolZei("192001011", ";go="))
        Assert.Equal("192203052", B.F.HolZei("195203072", ";mu="))
        Assert.Equal("19900000", B.F.HolZei("192001011", ";st="))
        Assert.Equal("", B.F.HolZei("192001011", ";so="))
        Assert.Equal("", B.F.HolZei("999999999", ";go="))
    End Sub

    <Fact>
    Public Sub HolMulUndAnz_TeilenBeiSchraegstrich()
        B.Oeffne()
        ' HolMul returns the count and fills Multi from index 1. Bernd's ki gives 2, and a single
        ' value such as Pia's go=Ulm gives 1. A missing key gives 0 with Multi(0) = "0", and Pia's
        ' 17 pk entries fill Multi(1) through Multi(17).
        Assert.Equal(2, B.F.HolMul("192001011", ";ki="))
        Assert.Equal({"195001011", "194801012"}, {B.F.Multi(1), B.F.Multi(2)})
        Assert.Equal(1, B.F.HolMul("190002022", ";go="))
        Assert.Equal("Ulm", B.F.Multi(1))
        Assert.Equal(0, B.F.HolMul("190002022", ";ki="))
        Assert.Equal("0", B.F.Multi(0))
        Assert.Equal(17, B.F.HolMul("190002022", ";pk="))
        Assert.Equal({"196001011", "196001171"}, {B.F.Multi(1), B.F.Multi(17)})
        ' anz returns the same count for Bernd's ki and gi without filling Multi, and 0 for an
        ' unknown ID.
        Assert.Equal(2, B.F.anz("192001011", ";ki="))
        Assert.Equal(1, B.F.anz("192001011", ";gi="))
        Assert.Equal(0, B.F.anz("192106062", ";gn="))
        Assert.Equal(0, B.F.anz("999999999", ";ki="))
    End Sub

    <Fact>
    Public Sub HolAhn_FuelltHeapNachGenerationen()
        B.Oeffne()
        ' AhnLst1 is laid out as a heap: entry k's parents stand at 2k + 1 and 2k + 2, and column
        ' 0 holds the generation. For Emil, 0 is himself, 1 and 2 are Bernd and Dora, 3 and 4 are
        ' Adam and Eva, and 5 and 6 are 200000001 and 200000002 in place of Dora's unrecorded
        ' parents. Adam and Eva have no parents, so it ends at 7 entries and ahn1max, the last
        ' index, is 6. Bernd's adoptive father Otto is not included.
        Assert.Equal(7, B.F.HolAhn1("195001011"))
        Assert.Equal(6, B.F.ahn1max)
        Assert.Equal({"195001011", "192001011", "192106062", "190001011", "190105052", "200000001", "200000002"},
                     Enumerable.Range(0, 7).Select(Function(k) B.F.AhnLst1(k, 1)))
        Assert.Equal({"0", "1", "1", "2", "2", "2", "2"}, Enumerable.Range(0, 7).Select(Function(k) B.F.AhnLst1(k, 0)))
        ' Kurt has no recorded parents, so he is the only entry and ahn2max is 0.
        Assert.Equal(1, B.F.HolAhn2("196001011"))
        Assert.Equal(0, B.F.ahn2max)
    End Sub

    <Fact>
    Public Sub Ahnensuche_EinAhnAhnOderKeiner()
        B.Personen("Alt, Emil", "Alt, Hanna")
        ' Emil and Hanna share their father Bernd. Adam is Emil's grandfather, so he is named as
        ' Emil's ancestor. Kurt is linked to neither.
        Assert.Equal("1. gemeinsamer Ahn: Bernd Alt!", B.Text("Label5"))
        Waehle(B.Liste("ListBox3"), "Alt, Adam")
        Assert.Equal("Adam Alt ist ein Ahn von Emil Alt!", B.Text("Label5"))
        Waehle(B.Liste("ListBox3"), "Fremd, Kurt")
        Assert.Equal("Es ist kein gemeinsamer Ahn bekannt!", B.Text("Label5"))
    End Sub

    <Fact>
    Public Sub NeuAlt_BehaeltGleicheUndErsetztGeaenderteSeite()
        Dim d As String = NeuerOrdner()
        Dim seite As String = d & "/a.htm", neu As String = d & "/a.tmp"
        File.WriteAllText(neu, "x,y")
        ' NeuAlt compares the temp file with the page. With no page yet, the page takes the temp
        ' file's content. Equal content keeps the old page and its 2000 timestamp. Different
        ' content of the same length gives "Neue Datei", and a different length gives the message
        ' without the dot. The temp file is gone afterwards.
        Assert.Equal("Neue Datei ist gülig.", Ruf(B.F, "NeuAlt", seite, neu))
        Assert.Equal("x,y", File.ReadAllText(seite))
        File.SetLastWriteTime(seite, New Date(2000, 1, 1))
        File.WriteAllText(neu, "x,y")
        Assert.Equal("Alte Datei", Ruf(B.F, "NeuAlt", seite, neu))
        Assert.Equal(New Date(2000, 1, 1), File.GetLastWriteTime(seite))
        File.WriteAllText(neu, "x,z")
        Assert.Equal("Neue Datei", Ruf(B.F, "NeuAlt", seite, neu))
        Assert.Equal("x,z", File.ReadAllText(seite))
        File.WriteAllText(neu, "x,zz")
        Assert.Equal("Neue Datei ist gülig", Ruf(B.F, "NeuAlt", seite, neu))
        Assert.Equal("x,zz", File.ReadAllText(seite))
        Assert.False(File.Exists(neu))
        Directory.Delete(d, True)
    End Sub

    <Fact>
    Public Sub DokKat_ZeilenumbruchVorDemFuenftenNieVorDemLetzten()
        B.Oeffne()
        ' DokKat writes into Dokumente/Sammlung, so the folder must exist beforehand.
        Directory.CreateDirectory(Baum.Stamm & "/Dokumente/Sammlung")
        For k As Integer = 1 To 5
            Bild(Baum.Stamm & "/Dokumente/Doku/196001011/d" & k & ".jpg")
        Next
        ' Five documents fit in one table row; the count is also stored in NamLst(16, 4).
        Assert.Equal(5, Ruf(B.F, "DokKat", "196001011"))
        Assert.DoesNotContain("</tr><tr>", B.Seite("Dokumente/Sammlung/196001011.htm"))
        Assert.Equal("5", B.F.NamLst(16, 4))
        Bild(Baum.Stamm & "/Dokumente/Doku/196001011/d6.jpg")
        ' A sixth document starts a second row, exactly once.
        Assert.Equal(6, Ruf(B.F, "DokKat", "196001011"))
        Dim seite As String = B.Seite("Dokumente/Sammlung/196001011.htm")
        Assert.Equal(1, Anzahl(seite, "</tr><tr>"))
        ' Pia has no Doku folder, so the count is 0.
        Assert.Equal(0, Ruf(B.F, "DokKat", "190002022"))
    End Sub

    <Fact>
    Public Sub Beschr_SchreibtSeiteTrotzAltemTempfile()
        B.Oeffne()
        ' A leftover temp file named after Kurt's ID must not stop the page from being written.
        ' Beschr returns the name as "Vorname Name".
        File.WriteAllText(Environ("TEMP") & "/196001011.tmp", "alt")
        Assert.Equal("Kurt Fremd", B.F.Beschr("196001011"))
        ' The "~" from the data line stays in the text.
        Assert.Contains("Weitere Angaben: " & vbCrLf & "Gast~<br>", B.Seite("Personen/Beschreibung/196001011.htm"))
    End Sub

    <Fact>
    Public Sub VerTex_SenkrechterTextOderZeichenbilder()
        B.Oeffne()
        ' At width 1 the letters come back joined by <br>.
        Assert.Equal("A<br>b", Ruf(B.F, "VerTex", "Ab", 1))
        ' A symbol table is built by hand, with entries only at 33 and 66, each listed as 10 by
        ' 20.
        ReDim B.F.SZei(97, 2)
        B.F.szmax = 60
        For Each z As Integer In {33, 66}
            B.F.SZei(z, 0) = z & "1020.png" : B.F.SZei(z, 1) = "10" : B.F.SZei(z, 2) = "20"
        Next
        ' The width is passed ByRef, and Invoke copies the changed value back into werte, which is
        ' how the new value 2 becomes visible.
        Dim werte() As Object = {"Ab", 3}
        ' At width 3 the letters come back as images from ../../Zeichen/, each with width 3 and
        ' height 10.
        Assert.Equal("<img src=""../../Zeichen/661020.png"" border=""0"" width=""3"" height=""10"">" &
                     "<img src=""../../Zeichen/331020.png"" border=""0"" width=""3"" height=""10"">", Ruf(B.F, "VerTex", werte))
        Assert.Equal(2, werte(1))
    End Sub

End Class
