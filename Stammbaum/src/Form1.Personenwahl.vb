' Handles choosing people and opening their pages. Selecting a name in ListBox2 sets Person1 and
' shows that person's preview picture, a partner if one is found, and button captions that depend
' on disc. Selecting a name in ListBox3 sets Person2, shows direct parent or sibling links in
' message boxes, and searches AhnLst1 and AhnLst2 for the first shared ancestor or ancestor pair.
' ListBox3 relies on Person1, so the ListBox2 selection has to come first. Button1 and Button2
' regenerate Person1's tree or description page when disc is off, then open the HTML file.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These bound the scans of AhnLst1 and AhnLst2, which start at row 1.
    ''' </summary>
    Public ahn1max As Integer
    Public ahn2max As Integer
    ''' <summary>
    ''' Result code of the ancestor search: 0 none, 1 one shared ancestor, 2 a shared pair, 3
    ''' Person2 is in Person1's ancestor list.
    ''' </summary>
    Public ahnis As Integer
    ''' <summary>
    ''' va, mu, pi and gi are passed as the second argument to HolZei, anz and HolMul.
    ''' </summary>
    Public va As String
    Public mu As String
    Public am As String
    Public pi As String
    Public gi As String
    Public il, go, so, vn, nn, av, pv, pm, se, be, mi, ag, pg, ki, ak, pk, hd As String
    Public Bname As String
    Public Sebild As Boolean
    Public partmax, hdmax As Integer
    Public PartLst(,) As String

    ''' <summary>
    ''' Column 1 holds the person IDs that are compared between the two lists.
    ''' </summary>
    Public AhnLst1(,) As String
    Public AhnLst2(,) As String

    Public Person1 As String
    Public Person2 As String

    Private Sub Listbox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged
        Dim k As Integer
        ButtonsOn(False)

        PictureBox1.Visible = False  'first choice green box
        PictureBox2.Visible = False  'Partner or second choice green box
        PictureBox4.Visible = False  'second choice green box
        Button6.Visible = False
        Label2.Text = ""
        Label3.Text = ""
        Label5.Text = "" 'Bild des 1. gem. Ahns

        ' The chosen text is matched against NamLst columns 1 and 2. Column 0 gives the ID and
        ' column 4 the document count, and row 0, column 0 holds the row count. With no match,
        ' Person1 keeps its earlier value.
        Erg1 = ListBox2.Items(ListBox2.SelectedIndex).ToString 'here is the choice
        For k = 1 To NamLst(0, 0)
            If Erg1 = NamLst(k, 1) Or Erg1 = NamLst(k, 2) Then
                Person1 = NamLst(k, 0) 'first selection is always person1
                PictureBox1.Visible = True
                If NamLst(k, 4) > "" Then
                    'there is at least one document
                    Button8.Enabled = True
                    Button8.Visible = True
                    If CInt(NamLst(k, 4)) = 1 Then Button8.Text = HolNam(Person1) & " hat ein Dokument, dieses anzeigen?" Else Button8.Text = HolNam(Person1) & " hat " & NamLst(k, 4) & " Dokumente, diese anzeigen?"
                End If
                Exit For
            End If
        Next

        ' Dir returns an empty string when the file is absent, so an empty result selects a symbol
        ' picture instead.
        Meldg = Dir(Aname & "\Personen\Vorschau\" & Person1 & "\" & Person1 & ".jpg")
        If Meldg > "" Then
            PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\" & Person1 & "\" & Person1 & ".jpg", "\", "/"))
        Else
            ' The parity of the ID's last digit picks the symbol. For example, an ID ending in 7
            ' gives 7 Mod 2 = 1 and loads 200000001; an ID ending in 4 gives 0 and loads
            ' 200000002. Backslashes become forward slashes before Load.
            i = CInt(Strings.Right(Person1, 1)) Mod 2
            Select Case i
                Case 0 ' Frauensymbol
                    PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\200000002\200000002.jpg", "\", "/"))
                Case 1 'Männersymbol
                    PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\200000001\200000001.jpg", "\", "/"))
            End Select
        End If
        PictureBox1.Refresh()
        ' When anz is positive, HolMul's result indexes Multi to get the partner ID shown in
        ' Label2, Label3 and PictureBox2.
        i = anz(Person1, pi) 'nicht-primärer verstorbener Partner ?
        If i > 0 Then
            i = HolMul(Person1, pi)
            Erg1 = Multi(i)
            Label2.Visible = True
            Label2.Text = "Partner"
            Label3.Visible = True
            Label3.Text = HolNam(Erg1) & " : " & Datum(Erg1)

            Meldg = Dir(Aname & "\Personen\Vorschau\" & Erg1 & "\" & Erg1 & ".jpg")
            PictureBox2.Visible = True
            If Meldg > "" Then
                PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\" & Erg1 & "\" & Erg1 & ".jpg", "\", "/"))

            Else
                ' This error mode stays active for the rest of the procedure, so any later failing
                ' statement is skipped rather than raised.
                On Error Resume Next
                i = CInt(Strings.Right(Erg1, 1)) Mod 2
                Select Case i
                    Case 0 ' Frauensymbol
                        PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\200000002\200000002.jpg", "\", "/"))
                    Case 1 ' Männersymbol
                        PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\200000001\200000001.jpg", "\", "/"))
                    Case Else
                        PictureBox2.Visible = False
                End Select

            End If
            PictureBox1.Refresh()
        End If

        Label1.Text = HolNam(Person1) & " : " & Datum(Person1)
        ButtonsOn(True)
        Button1.Visible = True
        Button2.Visible = True
        Button3.Visible = True
        Button4.Visible = True
        Button6.Enabled = False
        Button6.Visible = False
        Button7.Visible = True
        Button8.Visible = True
        Button9.Visible = True
        Button10.Enabled = False
        Button10.Visible = False
        ' When disc is off, captions offer to create output. When it is on, they offer to show
        ' files that already exist.
        If Not disc Then
            Button1.Text = "Stammbaum für " & HolNam(Person1) & " erzeugen"
            Button2.Text = "Beschreibung für " & HolNam(Person1) & " erzeugen"
            Button3.Text = "Stammbäume für alle erzeugen"
            Button4.Text = "Beschreibungen für alle erzeugen"
            Button8.Text = "Dokumentenübersicht für " & HolNam(Person1) & " erzeugen"
            Button9.Text = "Dokumentenübersicht für alle aktualisieren"
            Button10.Text = "Famlienalbum für " & HolNam(Person1) & " anlegen"
        Else
            Button1.Text = "Stammbaum für " & HolNam(Person1) & " anzeigen"
            Button2.Text = "Beschreibung für " & HolNam(Person1) & " anzeigen"
            Button3.Text = "Gespeicherte Stammbaumübersicht anzeigen"
            Button4.Text = "Beschreibungen für alle anzeigen"
            Button8.Text = "Dokumentenübersicht für " & HolNam(Person1) & " anzeigen"
            Button9.Text = "Dokumentenübersicht für alle anzeigen"
            ' The album is detected only by its index page, Person1-00.htm in the Alben folder.
            Meldg = Aname & "\Alben\" & Person1 & "-00.htm" ' Index
            If Dir(Meldg) > " " Then
                Button10.Text = "Familienalbum " & HolNam(Person1) & " öffnen"

            Else
                Button10.Text = HolNam(Person1) & " hat kein Familienalbum"
            End If
        End If
        ' Shows which preview files exist as "jpg name/png name". An empty side means that file is
        ' missing.
        Label4.Text = Dir(Aname & "\Personen\Vorschau\" & Person1 & "\" & Person1 & ".jpg") & "/" & Dir(Aname & "\Personen\Vorschau\" & Person1 & "\" & Person1 & ".png") 'fuer Verfügbarkeit jpg statt png

    End Sub

    Private Sub Listbox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox3.SelectedIndexChanged
        Dim k As Integer
        Dim a1, a2, a3 As Integer

        ButtonsOn(False)

        ' Person2 is cleared first, so it stays empty if no NamLst row matches. n records the
        ' matching row.
        Person2 = ""
        PictureBox2.Visible = False
        PictureBox4.Visible = False
        PictureBox5.Visible = False
        Label2.Text = ""
        Label3.Text = ""

        Erg1 = ListBox3.Items(ListBox3.SelectedIndex).ToString
        For k = 1 To NamLst(0, 0)
            If Erg1 = NamLst(k, 1) Or Erg1 = NamLst(k, 2) Then
                Person2 = NamLst(k, 0)
                n = k
                Exit For
            End If
        Next
        Meldg = Dir(Aname + "\Personen\Vorschau\" + Person2 + "\" + Person2 + ".jpg")

        If Meldg > "" Then
            PictureBox2.Visible = True
            PictureBox2.Load(Replace(Aname + "\Personen\Vorschau\" + Person2 + "\" + Person2 + ".jpg", "\", "/"))

            PictureBox2.Refresh()
        Else
            PictureBox2.Visible = True
            On Error Resume Next
            i = CInt(Strings.Right(Person2, 1)) Mod 2
            Select Case i
                Case 0 ' Frauensymbol
                    PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\200000002\200000002.jpg", "\", "/"))
                Case 1
                    PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\200000001\200000001.jpg", "\", "/"))
                Case Else
                    PictureBox2.Visible = False
            End Select
        End If

        Label2.Text = HolNam(Person2)
        Label3.Text = "Geb. am " & Datum(Person2)
        ' Both lookups run before the ancestor scan below reads AhnLst1 and AhnLst2. Their return
        ' values are not used.
        i = HolAhn1(Person1)
        i = HolAhn2(Person2)

        'calculate coincidence inheritage ---------------------------------------------------------------------

        If Person1 = Person2 Then
            MsgBox("Das erste Ahnenpaar sind die Eltern von " & HolNam(Person2))
        End If

        ' Each check uses InStr to search a HolZei field of one person for the other's ID. Every
        ' relation found gets its own message box, so several can appear in a row.
        Erg1 = HolZei(Person2, va) 'Person1 = Person2.Vater
        If InStr(Erg1, Person1) > 0 Then
            MsgBox(HolNam(Person1) & " ist der Vater von " & HolNam(Person2))

        End If
        Erg1 = HolZei(Person2, mu) 'Person1 = Person2.Mutter
        If InStr(Erg1, Person1) > 0 Then
            MsgBox(HolNam(Person1) & " ist die Mutter von " & HolNam(Person2))

        End If

        Erg1 = HolZei(Person2, gi)
        If InStr(Erg1, Person1) > 0 Then
            MsgBox(HolNam(Person1) & " und " & HolNam(Person2) & " sind Geschwister")

        End If
        Erg1 = HolZei(Person1, va) 'Person2 = Person1.Vater
        If InStr(Erg1, Person2) > 0 Then
            MsgBox(HolNam(Person2) & " ist der Vater von " & HolNam(Person1))

        End If
        Erg1 = HolZei(Person1, mu) 'Person2 = Person1.Mutter
        If InStr(Erg1, Person2) > 0 Then
            MsgBox(HolNam(Person2) & " ist die Mutter von " & HolNam(Person1))

        End If
        ' The outer loop walks AhnLst1 and the inner loop walks AhnLst2. The first equal column-1
        ' ID wins. IDs containing 20000000 are skipped, and the symbol IDs 200000001 and 200000002
        ' used above contain it.
        ahnis = 0 ' no result yet
        Erg1 = "" : Erg2 = "" ' keine gemeinsamen Ahnen
        For a1 = 1 To ahn1max
            For a2 = 1 To ahn2max
                If AhnLst1(a1, 1) = AhnLst2(a2, 1) And InStr(AhnLst1(a1, 1), "20000000") = 0 Then
                    ahnis = 1
                    Erg1 = AhnLst1(a1, 1)
                    ' The bounds test keeps a1+1 and a2+1 inside the lists. For example, if
                    ' AhnLst1 row 5 and AhnLst2 row 3 both hold X, and rows 6 and 4 both hold Y,
                    ' then Erg1 = X, Erg2 = Y and ahnis = 2.
                    If a1 < ahn1max And a2 < ahn2max Then
                        If AhnLst1(a1 + 1, 1) = AhnLst2(a2 + 1, 1) And InStr(AhnLst1(a1 + 1, 1), "20000000") = 0 Then
                            'test for 2nd common ahn
                            Erg2 = AhnLst1(a1 + 1, 1)
                            ahnis = ahnis + 1
                        End If
                    End If
                    ' This only leaves the inner loop. The test after Next a2 also stops the outer
                    ' loop once a match exists.
                    Exit For
                End If
            Next a2
            If ahnis > 0 Then Exit For
        Next a1
        ' With no shared ancestor, Person2 is looked up in Person1's own ancestor list.
        If ahnis = 0 Then
            For a3 = 1 To ahn1max
                If AhnLst1(a3, 1) = Person2 And InStr(AhnLst1(a3, 1), "20000000") = 0 Then
                    ahnis = 3
                    Exit For
                End If
            Next
        End If

        Label5.Visible = True
        ' Pictures appear here only when the person's own jpg exists, with no symbol fallback as
        ' above.
        Select Case ahnis
            Case 0
                Label5.Text = "Es ist kein gemeinsamer Ahn bekannt!"
                PictureBox4.Visible = False
                PictureBox5.Visible = False
            Case 1
                Label5.Text = "1. gemeinsamer Ahn: " & HolNam(Erg1) & "!"
                ' Case 1 shows only Erg1's picture, in PictureBox4.
                If Dir(Aname & "\Personen\Vorschau\" & Erg1 & "\" & Erg1 & ".jpg") > "" Then
                    PictureBox4.Visible = True
                    PictureBox4.Load(Replace(Aname & "\Personen\Vorschau\" & Erg1 & "\" & Erg1 & ".jpg", "\", "/"))
                End If
            Case 2
                ' Erg2 is named first, but its picture goes to PictureBox5 while Erg1's goes to
                ' PictureBox4.
                Label5.Text = "1. Ahnenpaar: " & HolNam(Erg2) & " und " & HolNam(Erg1) & "!"
                If Dir(Aname & "\Personen\Vorschau\" & Erg1 & "\" & Erg1 & ".jpg") > "" Then
                    PictureBox4.Visible = True
                    PictureBox4.Load(Replace(Aname & "\Personen\Vorschau\" & Erg1 & "\" & Erg1 & ".jpg", "\", "/"))
                End If
                If Dir(Aname & "\Personen\Vorschau\" & Erg2 & "\" & Erg2 & ".jpg") > "" Then
                    PictureBox5.Visible = True
                    PictureBox5.Load(Replace(Aname & "\Personen\Vorschau\" & Erg2 & "\" & Erg2 & ".jpg", "\", "/"))
                End If
            Case 3
                Label5.Text = HolNam(Person2) & " ist ein Ahn von " & HolNam(Person1) & "!"
                If Dir(Aname & "\Personen\Vorschau\" & Person2 & "\" & Person2 & ".jpg") > "" Then
                    PictureBox5.Visible = True
                    PictureBox5.Load(Replace(Aname & "\Personen\Vorschau\" & Person2 & "\" & Person2 & ".jpg", "\", "/"))
                End If
        End Select
        ButtonsOn(True)
        ' Focus moves to TextBox2 after the buttons are re-enabled.
        TextBox2.Focus()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' When disc is off, buttons stay disabled while HolAhn1 and Stammb rebuild Person1's tree
        ' page. When disc is on, only the existing file is opened.
        If Not disc Then
            ButtonsOn(False)

            n = HolAhn1(Person1)
            Meldg = Stammb(Person1)
            ButtonsOn(True)
        End If
        ' The file path is built from Person1 alone, so it needs a prior ListBox2 selection.
        Fname = Aname & "\Personen\Stammbaum\" & Person1 & ".htm"
        If Dir(Fname, FileAttribute.Normal) > "" Then
            ' The page is opened through explorer.exe from the SystemRoot folder in a maximized,
            ' focused window.
            Shell(Environ("SystemRoot") & "\explorer.exe /e," & Fname, vbMaximizedFocus)
        Else
            MsgBox("Fehler: Die Datei " & Chr(34) & Fname & Chr(34) & " wurde nicht gefunden.")
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Works like Button1, but Beschr writes the page and the file is looked for in the
        ' Beschreibung folder.
        If Not disc Then
            ButtonsOn(False)
            Erg1 = Beschr(Person1)


            ButtonsOn(True)
        End If
        Fname = Aname & "\Personen\Beschreibung\" & Person1 & ".htm"
        If Dir(Fname, FileAttribute.Normal) > "" Then
            Shell(Environ("SystemRoot") & "\explorer.exe /e," & Fname, vbMaximizedFocus)
        Else
            MsgBox("Fehler: Die Datei " & Chr(34) & Fname & Chr(34) & " wurde nicht gefunden.")
        End If
    End Sub

    ''' <summary>
    ''' These labels are declared here with WithEvents. Label2, Label3 and Label5 are cleared at the
    ''' start of each selection.
    ''' </summary>
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
