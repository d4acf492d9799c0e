''' <summary>
''' A family-tree main folder directly under / with one tree "StammAlt" (and an empty "StammLeer"),
''' and Stammbaum's Form1 started on it. Dispose closes the form and removes the folder.
''' </summary>
Public Class Baum
    Implements IDisposable

    ''' <summary>
    ''' The path is fixed and sits directly under the root, where Start_ListetStammbaumOrdner
    ''' expects ListBox1 to find it. Because it never changes, New first deletes any copy an earlier
    ''' run left behind.
    ''' </summary>
    Public Const Haupt As String = "/Stammbaum-Testlauf"
    Public Const Stamm As String = Haupt & "/StammAlt"
    ''' <summary>
    ''' Field initializers run before the body of New, so SystemRoot already points at the recording
    ''' explorer.exe when Form1 is built. Dispose deletes the log's parent folder.
    ''' </summary>
    Public ReadOnly Log As String = Explorer(NeuerOrdner())
    Public ReadOnly F As Stammbaum.Form1

    Public Sub New()
        If Directory.Exists(Haupt) Then Directory.Delete(Haupt, True)
        ' Each record reads ID;Name, Vorname;key=value…, and Datum shows that the ID's first eight
        ' digits are a yyyymmdd date. A record ending in ";" or "~" carries on in the next line:
        ' BaumKlick expects Emil's go=Berlin and Kurt's mi=1980 from those second lines. Zoe, born
        ' 2999, must not be among the 16 listed names.
        Schreibe(Stamm & "/Daten/Alt.txt",
                 "187501021;Ur, Otto;ki=190001021",
                 "190001021;Ur, Paul;va=187501021",
                 "192501021;Ur, Rudi;va=190001021",
                 "195001021;Ur, Sepp;va=192501021",
                 "197501021;Ur, Toni;va=195001021",
                 "200001021;Ur, Uwe;va=197501021",
                 "190001011;Alt, Adam;ki=192001011/192203052",
                 "190105052;Alt, Eva;gn=Berg;ki=192001011/192203052",
                 "190002022;Pflege, Pia;go=Ulm;pk=196001011/196001021/196001031/196001041/196001051/196001061/196001071/196001081/196001091/196001101/196001111/196001121/196001131/196001141/196001151/196001161/196001171",
                 "192001011;Alt, Bernd;go=Köln;td=19200110;st=1990;va=190001011;mu=190105052;av=187501021;pm=190002022;",
                 "gi=192203052;pi=192106062;hd=19450610;ki=195001011/194801012",
                 "192203052;Alt, Clara;va=190001011;mu=190105052;gi=192001011;ki=195203072",
                 "192106062;Kurz, Dora;gn=Lang;pi=192001011",
                 "195001011;Alt, Emil;va=192001011;mu=192106062;",
                 "go=Berlin;td=19500320;st=2010",
                 "194801012;Alt, Hanna;va=192001011",
                 "195203072;Neu, Frida;mu=192203052",
                 "196001011;Fremd, Kurt;be=Gast~",
                 ";mi=1980",
                 "299901011;Zukunft, Zoe;go=Mars")
        ' StammLeer has no Daten file, so "Alt" is the only tree ListBox4 is expected to offer.
        Directory.CreateDirectory(Haupt & "/StammLeer/Personen")
        ' People without a preview of their own are expected to get 200000001 (Kurt) or 200000002
        ' (Dora). The last two IDs are Bernd's and Emil's own previews.
        For Each id As String In {"200000001", "200000002", "192001011", "195001011"}
            Bild(Stamm & "/Personen/Vorschau/" & id & "/" & id & ".jpg")
        Next
        Directory.CreateDirectory(Stamm & "/Personen/Stammbaum")
        Directory.CreateDirectory(Stamm & "/Personen/Beschreibung")
        Directory.CreateDirectory(Stamm & "/Zeichen")
        ' Each name is a two-digit number followed by 1020. BaumKlick expects szmax to be 4, one
        ' per file, and SZei to read "10" and "20" from the name's rest.
        For Each nr As String In {"01", "33", "34", "35"}
            File.WriteAllText(Stamm & "/Zeichen/" & nr & "1020.png", "")
        Next
        ' brief.jpg has a 4:3 shape and foto.jpg a 3:4 one. The .txt gives their captions by file
        ' name, and a comma in a caption becomes a line break.
        ExifBild(Stamm & "/Dokumente/Doku/195001011/brief.jpg", 640, 480)
        Bild(Stamm & "/Dokumente/Doku/195001011/foto.jpg")
        Schreibe(Stamm & "/Dokumente/Doku/195001011/195001011.txt", "brief.jpg     Taufschein, 1950", "foto.jpg      Hochzeit")
        Schreibe(Haupt & "/Hilfe/Hilfe.htm", "<html>Hilfe</html>")
        ' Start_ListetStammbaumOrdner expects the main folder in the list as soon as the form is
        ' shown, so the form is built after every file exists.
        F = New Stammbaum.Form1()
        F.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        F.Dispose()
        Directory.Delete(Haupt, True)
        Directory.Delete(Path.GetDirectoryName(Log), True)
    End Sub

    Public Function Liste(ByVal name As String) As ListBox
        Return Element(Of ListBox)(F, name)
    End Function

    Public Function Knopf(ByVal name As String) As Button
        Return Element(Of Button)(F, name)
    End Function

    Public Function Text(ByVal name As String) As String
        ' Searches only the form's top-level controls.
        Return F.Controls(name).Text
    End Function

    ''' <summary>Picks the main folder, then the tree, as the user clicks them.</summary>
    Public Sub Oeffne()
        ' Setting SelectedIndex raises no Click event, so each pick is followed by a direct call
        ' to the Click handler. ListBox4 shows the tree without its "Stamm" prefix.
        Waehle(Liste("ListBox1"), Haupt)
        Klick(F, "Listbox1_Click")
        Waehle(Liste("ListBox4"), "Alt")
        Klick(F, "Listbox4_Click")
    End Sub

    ''' <summary>Opens the tree and picks the first person ("Name, Vorname"), and the second if given.</summary>
    Public Sub Personen(ByVal erste As String, Optional ByVal zweite As String = "")
        Oeffne()
        ' No handler call follows: the tests expect the labels and buttons to change from the
        ' selection alone. Button7 must be clicked before ListBox3 takes the second person.
        Waehle(Liste("ListBox2"), erste)
        If zweite = "" Then Exit Sub
        Knopf("Button7").PerformClick()
        Waehle(Liste("ListBox3"), zweite)
    End Sub

    Public Function Seite(ByVal pfad As String) As String
        ' Paths are relative to the tree folder, for example
        ' "Personen/Beschreibung/192001011.htm".
        Return File.ReadAllText(Stamm & "/" & pfad)
    End Function

End Class

''' <summary>Base of the Stammbaum test classes: each test gets its own Baum.</summary>
Public MustInherit Class MitBaum
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test and disposes it afterwards, so every test writes
    ''' and removes its own tree and form.
    ''' </summary>
    Protected ReadOnly B As New Baum()

    Public Sub Dispose() Implements IDisposable.Dispose
        B.Dispose()
    End Sub

End Class
