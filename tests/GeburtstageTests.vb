''' <summary>Geburtstage: each test starts the form inside its own family-tree main folder.</summary>
Public Class GeburtstageTests
    Implements IDisposable

    ''' <summary>
    ''' Unlike in Baum, the main folder lies inside a fresh temp folder, and the form finds it
    ''' through the current directory that New sets.
    ''' </summary>
    Private ReadOnly Basis As String = NeuerOrdner()
    Private ReadOnly Haupt As String = Basis & "/Stammbaum-Geb"
    Private ReadOnly Jahr As Integer = Now.Year
    ''' <summary>
    ''' New changes the process-wide current directory, so the old one is kept here and Dispose
    ''' restores it.
    ''' </summary>
    Private ReadOnly Alt As String = Environment.CurrentDirectory
    Private ReadOnly F As WindowsApplication1.Form1

    Public Sub New()
        ' The months 13 and 00 (Max Fehler, Nina Null) must be dropped, and Hans's continuation
        ' line "st=2010" marks him with †. Jan, Max, Rolf and Anton turn 17, 18, 30 and 31 this
        ' year, around the limits 18 and 30 used in Alter_BegrenztGeburtsjahreUndNurLebendige.
        Schreibe(Haupt & "/StammA/Daten/A.txt",
                 "198503152;Muster, Erika;go=Berlin",
                 "195001011;Muster, Hans;go=Hamburg;",
                 "st=2010",
                 "196013990;Fehler, Max;go=X",
                 "196000050;Null, Nina;go=Y",
                 "197012312;Ende, Eva;go=Z",
                 (Jahr - 17) & "02011;Jung, Jan;go=A",
                 (Jahr - 18) & "02021;Mittel, Max;go=B",
                 (Jahr - 30) & "02031;Reif, Rolf;go=C",
                 (Jahr - 31) & "02041;Alt, Anton;go=D",
                 "198807070;Ohne, Otto",
                 (Jahr - 20) & "02052;Tot, Tina;st=2020;")
        ' This file and notiz.txt hold no records; the list is expected to show A.txt only.
        Schreibe(Haupt & "/StammA/Daten/Hinweis.txt", "nur ein Hinweis")
        Schreibe(Haupt & "/StammA/Personen/notiz.txt", "keine Daten")
        ' Erika has the only preview, so only her calendar cell gets an image.
        Bild(Haupt & "/StammA/Personen/Vorschau/198503152/198503152.jpg")
        Environment.CurrentDirectory = Haupt
        F = New WindowsApplication1.Form1()
        F.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        F.Dispose()
        Environment.CurrentDirectory = Alt
        Directory.Delete(Basis, True)
    End Sub

    Private ReadOnly Property Liste As ListBox
        Get
            Return Element(Of ListBox)(F, "ListBox1")
        End Get
    End Property

    Private ReadOnly Property Datei As String
        Get
            ' The form reports paths with backslashes, so the expected path is built the same way.
            Return Replace(Haupt, "/", "\") & "\StammA\Daten\A.txt"
        End Get
    End Property

    Private Sub Oeffne()
        Liste.SelectedIndex = 0
        ' Setting SelectedIndex raises no Click, so the handler is called directly.
        Klick(F, "Listbox1_Click")
    End Sub

    <Fact>
    Public Sub Start_FuelltTagestabelleUndListetDatendateien()
        ' The names follow DayOfWeek order with Sunday at 0, so a DayOfWeek value indexes them.
        Dim tage() As String = {"So. ", "Mo. ", "Di. ", "Mi. ", "Do. ", "Fr. ", "Sa. "}
        Assert.Equal("0101", F.JLst(1, 0))
        Assert.Equal(tage(New Date(Jahr, 1, 1).DayOfWeek) & "  1. Jan.", F.JLst(1, 1))
        ' The table always has 366 rows, including 29 February, so row 61 is 1 March in any year.
        ' The weekday text comes from the current year.
        Assert.Equal("0229", F.JLst(60, 0))
        Assert.Equal(tage(New Date(Jahr, 3, 1).DayOfWeek) & "  1. Mrz.", F.JLst(61, 1))
        Assert.Equal("1231", F.JLst(366, 0))
        Assert.Equal({Datei}, Eintraege(Liste))
        Assert.Equal("Starte durch Klick auf die Datenquelle in der Liste.", Element(Of Label)(F, "Label1").Text)
    End Sub

    <Fact>
    Public Sub DatendateiKlick_ZeigtGeburtstageImJahreslauf()
        Oeffne()
        Dim z() As String = Eintraege(Liste)
        ' The list has two header lines plus 366 days, and day n lands at index n + 1. For
        ' example, 15 March is day 31 + 29 + 15 = 75, so it is z(76); 7 July is day 189, so it is
        ' z(190).
        Assert.Equal(368, z.Length)
        Assert.Equal("Startpfad = " & Haupt, z(0))
        Assert.Equal("Datendatei = " & Datei, z(1))
        Assert.EndsWith("1. Jan.  1950 Hans Muster †", z(2))
        Assert.EndsWith("15. Mrz.  1985 Erika Muster", z(76))
        Assert.EndsWith("31. Dez.  1970 Eva Ende", z(367))
        Assert.EndsWith("7. Jul.  1988 Otto Ohne", z(190))
        Assert.EndsWith((Jahr - 20) & " Tina Tot †", z(37))
        ' Records with impossible dates are left out altogether.
        Assert.DoesNotContain(z, Function(s) s.Contains("Fehler") Or s.Contains("Null"))
        ' Clicking a day row must leave the list as it is rather than reload it.
        Liste.SelectedIndex = 10
        Klick(F, "Listbox1_Click")
        Assert.Equal(z, Eintraege(Liste))
    End Sub

    <Fact>
    Public Sub Alter_BegrenztGeburtsjahreUndNurLebendige()
        ' The leading blank is expected to be stripped.
        Element(Of TextBox)(F, "TextBox1").Text = " 18"
        Element(Of TextBox)(F, "TextBox2").Text = "30"
        Assert.Equal("18", Element(Of TextBox)(F, "TextBox1").Text)
        Element(Of CheckBox)(F, "CheckBox1").Checked = True
        Oeffne()
        Dim z() As String = Eintraege(Liste)
        ' These are the rows for 1 to 5 February. Jan (17), Anton (31) and Tina, who is dead and
        ' CheckBox1 is on, are dropped, so their rows end in the bare date. Max at 18 and Rolf at
        ' 30 remain, so both limits are inclusive.
        Assert.EndsWith("1. Feb. ", z(33))
        Assert.EndsWith((Jahr - 18) & " Max Mittel", z(34))
        Assert.EndsWith((Jahr - 30) & " Rolf Reif", z(35))
        Assert.EndsWith("4. Feb. ", z(36))
        Assert.EndsWith("5. Feb. ", z(37))
    End Sub

    <Fact>
    Public Sub Kalender_SchreibtSeiteMitLinkUndVorschau()
        Dim log As String = Explorer(Basis & "/explorer")
        ' Before a data file is chosen, the button writes no calendar.
        Element(Of Button)(F, "Button2").PerformClick()
        Assert.False(File.Exists("/Geburtstagskalender-.htm"))
        Oeffne()
        Element(Of Button)(F, "Button2").PerformClick()
        Dim seite As String = File.ReadAllText(Haupt & "/Geburtstagskalender-.htm")
        ' One row per day of the 366-row table.
        Assert.Equal(366, Anzahl(seite, "<tr>"))
        Assert.Contains("<a href=""StammA/Personen/Beschreibung/198503152.htm"">" & vbCrLf & "<b>1985 Erika Muster<br><img src=""./StammA/Personen/Vorschau/198503152/198503152.jpg""", seite)
        ' The written page is passed to explorer.exe, which logs it.
        Assert.Contains(Haupt & "/Geburtstagskalender-.htm", Aufrufe(log))
    End Sub

    <Fact>
    Public Sub Kalender_OhneBildlinkUndOhneVorschau()
        Explorer(Basis & "/explorer")
        ' With CheckBox2 off, no cell links to a description page, but Erika's preview stays.
        ' TextBox3 supplies the file name.
        Element(Of CheckBox)(F, "CheckBox2").Checked = False
        Element(Of TextBox)(F, "TextBox3").Text = "Kalender"
        Oeffne()
        Element(Of Button)(F, "Button2").PerformClick()
        Dim seite As String = File.ReadAllText(Haupt & "/Kalender.htm")
        Assert.DoesNotContain("<a href", seite)
        Assert.Contains("<b>1950 Hans Muster †</b></td>", seite)
        Assert.Contains("<b>1985 Erika Muster<br><img", seite)
    End Sub

    <Fact>
    Public Sub DatendateiOhneStammbaumOrdner_NimmtOrdnerUeberDemBaum()
        ' The folder above the tree is Familie. HDir is expected to become that folder and Stammx
        ' the tree's name.
        Schreibe(Basis & "/Familie/StammB/Daten/B.txt", "198503152;Muster, Erika;go=Berlin")
        Environment.CurrentDirectory = Basis & "/Familie"
        ' A second form with its own current directory; F from New stays open until Dispose.
        Using G As New WindowsApplication1.Form1()
            G.Show()
            Element(Of ListBox)(G, "ListBox1").SelectedIndex = 0
            Klick(G, "Listbox1_Click")
            Assert.Equal(Replace(Basis, "/", "\") & "\Familie", G.HDir)
            Assert.Equal("StammB", G.Stammx)
        End Using
    End Sub

    <Fact>
    Public Sub QuelleAendern_ZeigtWiederDieDatendateien()
        Oeffne()
        ' Button3 leads back from the birthday list to the list of data files.
        Element(Of Button)(F, "Button3").PerformClick()
        Assert.Equal({Datei}, Eintraege(Liste))
        Assert.Equal("Wähle eine Datenquelle aus der Liste.", Element(Of Label)(F, "Label1").Text)
    End Sub

    <Fact>
    Public Sub OsterSonntag_NachGauss()
        ' Easter Sunday fell on 31 March 2024 and on 20 April 2025.
        Assert.Equal(New Date(2024, 3, 31), F.OsterSonntag(2024))
        Assert.Equal(New Date(2025, 4, 20), F.OsterSonntag(2025))
    End Sub

End Class
