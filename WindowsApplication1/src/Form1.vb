''' <summary>
''' Form state lives in the Public fields shared across handlers. Form1_Load builds the day table
''' and the list of data files, a click on a file fills PLst and shows the year, and MakeHtml writes
''' the page from PLst and JLst.
''' </summary>
Public Class Form1
    Public Meldg, Ident, JStr, MStr, MMStr, MPStr, NStr, NL, BName As String
    Public BDir, HDir As String
    Public IStr, Tname, Startpfad, StName, Stammx, ZStr As String
    Public Antwort As MsgBoxResult
    Public ujahr, ijahr, ojahr, gjahr As Integer
    Public jzahl, mzahl, pganz, pfanz, pos, sanz, tnum As Integer
    Public Datum As Date
    Public Schaltj As Boolean
    Public StIndx As Boolean
    Public DirFetzel() As String
    Public dirfmax As Integer
    Public DLst(6) As String
    Public StLst(,) As String
    Public PLst(,) As String
    ''' <summary>
    ''' JLst rows 1 to 366 are the days of the year. Column 0 holds the MMDD key, column 1 the
    ''' label, column 2 the birthday text and later the HTML row. Row 0 stays empty.
    ''' </summary>
    Public JLst(366, 2) As String
    ''' <summary>
    ''' Row i is month i: column 0 holds the days, column 1 the two-digit number and column 2 the
    ''' abbreviation. Row 0 is empty so months index from 1.
    ''' </summary>
    Public MLst(12, 2) As String

    'Ereignis laden:
    Private Sub Form1_Load(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i, j As Integer
        'Jahr festlegen und auf Schaltjahr testen:
        ijahr = Now.Year Mod 4
        If ijahr = 0 Then
            Schaltj = True
        Else : Schaltj = False
        End If
        'Newline festlegen:
        NL = vbNewLine
        'Tabellen füllen:
        DLst(0) = "So. "
        DLst(1) = "Mo. "
        DLst(2) = "Di. "
        DLst(3) = "Mi. "
        DLst(4) = "Do. "
        DLst(5) = "Fr. "
        DLst(6) = "Sa. "
        MLst(0, 0) = ""
        MLst(1, 0) = "31"
        If Schaltj = False Then
            MLst(2, 0) = "28"
        ElseIf Schaltj = True Then
            MLst(2, 0) = "29"
        End If
        ' February always gets 29 days, so JLst rows 1 to 366 are all filled; every loop over the
        ' year runs to 366 and relies on that. In a common year the date is not advanced for the
        ' 29th, so the days from March on keep their weekdays.
        MLst(2, 0) = "29"
        MLst(3, 0) = "31"
        MLst(4, 0) = "30"
        MLst(5, 0) = "31"
        MLst(6, 0) = "30"
        MLst(7, 0) = "31"
        MLst(8, 0) = "31"
        MLst(9, 0) = "30"
        MLst(10, 0) = "31"
        MLst(11, 0) = "30"
        MLst(12, 0) = "31"
        MLst(0, 1) = ""
        MLst(1, 1) = "01"
        MLst(2, 1) = "02"
        MLst(3, 1) = "03"
        MLst(4, 1) = "04"
        MLst(5, 1) = "05"
        MLst(6, 1) = "06"
        MLst(7, 1) = "07"
        MLst(8, 1) = "08"
        MLst(9, 1) = "09"
        MLst(10, 1) = "10"
        MLst(11, 1) = "11"
        MLst(12, 1) = "12"
        MLst(0, 2) = ""
        MLst(1, 2) = "Jan."
        MLst(2, 2) = "Feb."
        MLst(3, 2) = "Mrz."
        MLst(4, 2) = "Apr."
        MLst(5, 2) = "Mai "
        MLst(6, 2) = "Jun."
        MLst(7, 2) = "Jul."
        MLst(8, 2) = "Aug"
        MLst(9, 2) = "Sep."
        MLst(10, 2) = "Okt."
        MLst(11, 2) = "Nov."
        MLst(12, 2) = "Dez."
        'Tabelle JLst füllen:
        'Zähler Sta:
        jzahl = 0
        'Starttag:
        ' Starting on 31 December of the previous year makes the first AddDays land on 1 January.
        Datum = DateSerial(Now.Year - 1, 12, 31)
        'mit erstem des Jahres starten:
        For i = 1 To 12
            'max.Tage ermitteln:
            mzahl = MLst(i, 0)
            'Tagesnummer dreistellig:
            Select Case i
                Case 1 To 9
                    MStr = "0" & i
                Case Else : MStr = i
            End Select
            For j = 1 To mzahl
                'Zaehler um 1:
                jzahl = jzahl + 1
                'Datum um 1 Tag hochsetzen:
                If i <> 2 Or j <> 29 Or Schaltj Then Datum = Datum.AddDays(1)
                'Tagesbezeichnung ermitteln:
                Meldg = DLst(Datum.DayOfWeek)
                Select Case j
                    'Tagesnummer "01."-"09." nnnn nn".":
                    Case 1 To 9
                        ' Column 0 is the MMDD key compared with PLst column 0, e.g. 5 March gives
                        ' "0305". Column 1 is the label, such as "Di.   5. Mrz.".
                        JLst(jzahl, 0) = MStr & "0" & j
                        JLst(jzahl, 1) = Meldg & "  " & j & ". " & MLst(i, 2)
                    Case Else
                        'Werte mit 2 stelligen Nummern:
                        JLst(jzahl, 0) = MStr & j
                        JLst(jzahl, 1) = Meldg & j & ". " & MLst(i, 2)
                End Select
            Next
        Next
        '.................................................
        'Suche nach Stammbaum:
        FolderBrowserDialog1.Dispose()
        ' The search starts in the current directory, so the program started inside a family-tree
        ' folder finds its data without a dialog.
        Startpfad = CurDir()
        Do
            'Falls Stammbaum-Ordner: .txt-Dateien in Liste packen:
            'Stammbaumprogramm:
            For Each StName As String In My.Computer.FileSystem.GetFiles _
                (Startpfad, FileIO.SearchOption.SearchAllSubDirectories, "*.txt")
                ' Only .txt files inside a "\Daten\" folder count, and any path containing
                ' "Hinweis" is skipped.
                If InStr(Replace(StName, "/", "\"), "\Daten\") > 0 And _
                    InStr(StName, "Hinweis") = 0 Then
                    'In Liste packen:
                    ListBox1.Items.Add(Replace(StName, "/", "\"))
                End If
            Next
            If ListBox1.Items.Count > 0 Then Exit Do
            'Wenn Stammbaum nicht vorhanden - Hinweis:
            Antwort = MsgBox("Im Ordner " & """" & Startpfad & """" _
            & " ist kein Stammbaum vorhanden! Ordner suchen?", _
            MsgBoxStyle.OkCancel)
            If Antwort = vbCancel Then
                'Programm beenden:
                End
                Exit Do      'Sicherheitshalber
            Else
                'Ordner für Stammbaumsuche öffnen, abgebrochen bleibt der Startordner:
                If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    'Neuen Startorder setzen:
                    Startpfad = FolderBrowserDialog1.SelectedPath
                End If
                FolderBrowserDialog1.Dispose()
            End If
        Loop
        sanz = ListBox1.Items.Count
        ' Row 0 holds the count. Rows 1 to sanz keep the found paths in the same order as the list,
        ' which Listbox1_Click relies on.
        ReDim StLst(sanz, 1)
        StLst(0, 0) = sanz
        StLst(0, 1) = ""
        'Feld StLst mit Stammbaumtexten füllen:
        For i = 1 To sanz
            StLst(i, 0) = "0"
            'Stammbaumnamen übernehmen:
            StLst(i, 1) = ListBox1.Items(i - 1).ToString
        Next
        'Ursprüngliche Items löschen:
        ListBox1.Items.Clear()
        If sanz > 0 Then
            For i = 1 To sanz
                ListBox1.Items.Add(StLst(i, 1))
            Next
            If sanz = 1 Then
                Label1.Text = "Starte durch Klick auf die Datenquelle in der Liste."
            Else
                Label1.Text = "Starte durch Klick auf eine Datenquelle in der Liste."
            End If
        Else
            'Kein weiterer Stb. vorhanden -> Programm kopieren!:
            Label1.Visible = False
            MsgBox("Kopiere Geburtstage.exe in einen Stammbaumordner und " _
            & "starte dort erneut!")
            End
        End If
        '------------------
        'CheckBox2 für Akteive auf Häkchen:
        CheckBox2.Checked = True

    End Sub

    ''' <summary>
    ''' Lets the user pick another folder, starting at the root of the current drive (e.g. "C:\"
    ''' from "C:\Fam\Stammbaum"). It refills StLst and the list and returns the number of files
    ''' found.
    ''' </summary>
    Private Function SucheStb()
        Dim i As Integer
        'Stammbaum auswählen, Liste ändern:
        ListBox1.Items.Clear()
        'Startverzeichnis:
        Startpfad = Strings.Left(CurDir(), 3)
        'FolderBrowserDialog-Box anzeigen:
        FolderBrowserDialog1.SelectedPath = Startpfad
        FolderBrowserDialog1.ShowDialog()
        'Startpfad neu belegen:
        Startpfad = FolderBrowserDialog1.SelectedPath
        Do
            'Suche .txt-Dateien, Ordner in Ordner:
            'Personenliste-Programm:
            For Each StName As String In My.Computer.FileSystem.GetFiles _
                (Startpfad, FileIO.SearchOption.SearchAllSubDirectories, "*.txt")
                If InStr(Replace(StName, "/", "\"), "\Daten\") > 0 And _
                    InStr(StName, "Hinweis") = 0 Then
                    'In Liste packen:
                    ListBox1.Items.Add(Replace(StName, "/", "\"))
                End If
            Next
            If ListBox1.Items.Count > 0 Then
                FolderBrowserDialog1.Dispose()
                Exit Do
            End If
            'Wenn kein Stammbaum vorhanden - Hinweis:
            Antwort = MsgBox("Im Ordner " & """" & Startpfad & """" _
            & " ist kein Stammbaum vorhanden! Suchen?", _
            MsgBoxStyle.OkCancel)
            If Antwort = vbCancel Then
                'Programm beenden:
                End
                Exit Do      'Sicherheitshalber
            Else
                'Ordner für Stammbaumsuche öffnen:
                FolderBrowserDialog1.SelectedPath = "D:\"
                FolderBrowserDialog1.ShowDialog()
                'Noch gar nicht benutzt?:
                Startpfad = FolderBrowserDialog1.SelectedPath
                FolderBrowserDialog1.Dispose()
            End If
        Loop
        sanz = ListBox1.Items.Count
        ReDim StLst(sanz, 1)
        StLst(0, 0) = sanz
        StLst(0, 1) = ""
        'Feld StLst mit Stammbaumtexten füllen:
        For i = 1 To sanz
            StLst(i, 0) = "0"
            StLst(i, 1) = ListBox1.Items(i - 1).ToString
        Next
        'Ursprüngliche Items löschen:
        ListBox1.Items.Clear()
        If sanz > 0 Then
            SucheStb = sanz
            For i = 1 To sanz
                ListBox1.Items.Add(StLst(i, 1))
            Next
            Label1.Text = "Wähle eine Datenquelle aus der Liste."
        Else
            'Kein weiterer Stb. vorhanden -> Programm kopieren!:
            Label1.Visible = False
            MsgBox("Kopiere Geburtstage.exe in einen Stammbaumordner und " _
            & "starte dort erneut!")
            SucheStb = 0
            End
        End If
        TextBox1.Text = ""
        TextBox2.Text = ""
    End Function

    Private Sub Listbox1_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles ListBox1.Click
        Dim i, j As Integer
        'Kein Eintrag gewählt:
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        'Tageszeile der Jahresliste, keine Datenquelle:
        If ListBox1.Items.Count > sanz Then Exit Sub
        'Option nach Box2 / nach unten entfällt:
        If ListBox1.SelectedIndex >= 365 Then
            pos = MakeHtml()
            End
        End If
        'ListBox-Eintrag ungerade:
        i = ListBox1.SelectedIndex + 1
        'Textdatei mit Pfad/Namen in Liste ST gelandet:
        Tname = StLst(i, 1)
        ListBox1.Items.Clear()
        pganz = 0
        pfanz = 0
        tnum = FreeFile()
        'Datei öffnen:
        FileOpen(tnum, Tname, OpenMode.Input)
        ' This first pass only counts valid records so PLst can be sized; the file is read again
        ' below to fill it.
        Do Until EOF(tnum)
            'als Text ablesen:
            ZStr = LineInput(tnum)
            '.............................
            'Mehrzeiliger Eintrag, mit ; fortgesetzt:
            While Strings.Right(ZStr, 1) = ";" And Not EOF(tnum)
                ' A line ending in ';' continues on the next one, if there is one, and is joined
                ' without a separator, so the position checks apply to the joined record.
                ZStr = ZStr & LineInput(tnum)
            End While
            '.............................
            'Nur Personen-ID-Datensätze:
            If InStr(ZStr, ";") = 10 Then
                IStr = Strings.Left(ZStr, 6)
                MMStr = Strings.Right(IStr, 2)
                ' Non-numeric month characters make this implicit conversion throw. Only values 1
                ' to 12 count as persons; all others only raise pfanz.
                mzahl = MMStr
                'Toleranz, nur 01 bis 12:
                Select Case mzahl
                    Case 1 To 12
                        'Lebendiger Nachkahme:
                        pganz = pganz + 1
                    Case Else
                        'Fehlerkandidat:
                        pfanz = pfanz + 1
                End Select
            End If
        Loop
        '............................
        'Datei schließen:
        FileClose(tnum)
        'Zu berücksichtigender Bereich:
        ijahr = Now.Year
        ' Ages compare by birth year only. "Bis Alter" (TextBox2) sets the oldest year and "Ab
        ' Alter" (TextBox1) the youngest: in year Y, Ab 18 and Bis 30 keep birth years Y-30 to
        ' Y-18. An empty box means 500 years back, or up to Y.
        If TextBox2.Text = "" Then
            'Vor 500 Jahren bis Jetzt als Toleranz-Anteil (?!):
            ujahr = ijahr - 500
        Else
            'Wert in Box2(Alte Menschen):
            ujahr = ijahr - CInt(TextBox2.Text)
        End If
        If TextBox1.Text = "" Then
            'Jetzt bis fürs nächste Jahr (?!):
            ojahr = ijahr      'Wert in Box1
        Else
            'Wert in Box1(Junge Menschen):
            ojahr = ijahr - CInt(TextBox1.Text)
        End If
        ' Pass one only sized this array, so pass two must accept exactly the same records (first
        ' ';' at position 10, month 1 to 12), or pganz would run past the bound. Row 0 holds the
        ' count. Rows 1 to pganz hold the MMDD key, the birth year, the 9-character ID, "Vorname
        ' Name" and Chr(134) for the deceased.
        ReDim PLst(pganz, 4)
        'Arraygrenze:
        PLst(0, 0) = pganz
        'Personenliste füllen:
        pganz = 0
        pfanz = 0
        tnum = FreeFile()
        FileOpen(tnum, Tname, OpenMode.Input)
        Do Until EOF(tnum)
            'Datensatz ab Datum lesen und in Array schreiben:
            ZStr = LineInput(tnum)
            While Strings.Right(ZStr, 1) = ";" And Not EOF(tnum)
                ZStr = ZStr & LineInput(tnum)
            End While
            StIndx = False
            ' ';st=' anywhere in the joined record marks the person as deceased. Chr(134) is then
            ' the marker in PLst column 4 and in the output.
            If InStr(ZStr, ";st=") > 0 Then StIndx = True
            If InStr(ZStr, ";") = 10 Then
                Ident = Strings.Left(ZStr, 9)       'ID mit Datum
                JStr = Strings.Left(Ident, 4)       'PersonenJahr
                MPStr = Strings.Right(Ident, 5)     'PersonenMonatTag
                MStr = Strings.Left(MPStr, 2)       'Pers.Monat
                MPStr = Strings.Left(MPStr, 4)      'PersMonatTag
                mzahl = MStr
                Select Case mzahl
                    Case 1 To 12
                        pganz = pganz + 1
                        PLst(pganz, 0) = MPStr      'Für JLst-Vergleich: MonatTag
                        PLst(pganz, 1) = JStr       'Unverändert: Geburtsjahr
                        PLst(pganz, 2) = Ident      'Unverändert: ID-Referenz
                        IStr = Strings.Right(ZStr, Len(ZStr) - 10)
                        ' The name field runs from position 11 to the next ';', or to the end, and
                        ' must read "Name, Vorname" with one space after the comma, e.g. "Muster,
                        ' Erika" becomes "Erika Muster". Without a comma, a length turns negative
                        ' and Strings.Left throws.
                        pos = InStr(IStr, ";")
                        If pos > 0 Then IStr = Strings.Left(IStr, pos - 1)
                        'Name, Vorname:
                        pos = InStr(IStr, ",")
                        'Vorname Name:
                        NStr = Strings.Right(IStr, Len(IStr) - pos - 1) _
                               & " " & Strings.Left(IStr, pos - 1)
                        'Verstorben ?:
                        PLst(pganz, 3) = NStr       'VornameName
                        If StIndx = True Then PLst(pganz, 4) = Chr(134)
                    Case Else
                        'Kandidaten mit Fehlerdaten
                        pfanz = pfanz + 1
                End Select
            End If
        Loop
        'PLst-Feld sortieren geht nicht
        '.................................
        'Datei schließen:
        FileClose(tnum)
        '......................................
        'Tabelle JLst()  animieren:
        For i = 1 To 366
            'JStr-Reinigung (Vorsichtsmaßnahme):
            JLst(i, 2) = ""
            'Personen-Tab reinlegen:
            For j = 1 To pganz
                ' People are appended in file order, so several birthdays on one day appear in the
                ' order of the data file.
                If PLst(j, 0) = JLst(i, 0) Then
                    gjahr = PLst(j, 1)
                    'NUR Lebende!:
                    If CheckBox1.Checked = True And PLst(j, 4) = Chr(134) Then gjahr = 0
                    Select Case gjahr
                        'Gleiche Tage geschwader-weise einreihen:
                        Case ujahr To ojahr
                            JLst(i, 2) = JLst(i, 2) & " " & PLst(j, 1) & " " _
                                & PLst(j, 3)
                            'Gestorbenenerkennung anhängen:
                            If PLst(j, 4) = Chr(134) Then
                                JLst(i, 2) = JLst(i, 2) & " " & Chr(134)
                            End If
                        Case Else
                            gjahr = ijahr
                    End Select
                End If
            Next
        Next
        '......................................
        'Ein Datensatz:
        Label1.Text = "Ordner-Info und Geburtstage im Jahreslauf:"
        Button2.Enabled = True
        ' These two header rows shift the day rows by 2, giving 368 items. Button3 tells this view
        ' from the file list by Count > 3.
        ListBox1.Items.Add("Startpfad = " & Startpfad)
        ListBox1.Items.Add("Datendatei = " & Tname)
        'Das ganze Jahr:
        For i = 1 To 366
            ListBox1.Items.Add(JLst(i, 1) & " " & JLst(i, 2))
        Next

        '......................................
        'MokkaName von Tname
        Meldg = Tname
        ' The first pass only counts the '\' separators to size DirFetzel; the second fills it.
        ' For "C:\Fam\Stammbaum\Daten\x.txt" the parts are "C:", "Fam", "Stammbaum", "Daten" and
        ' "x.txt".
        jzahl = -1
        Do While InStr(Meldg, "\") > 0
            pos = InStr(Meldg, "\")
            If pos > 0 Then
                jzahl = jzahl + 1
                Meldg = Strings.Right(Meldg, Len(Meldg) - pos)
            End If
        Loop
        dirfmax = jzahl + 1
        ReDim DirFetzel(dirfmax)
        'Verzeichnisse in Stammbaum-Dir:
        Meldg = Tname
        jzahl = -1
        Do While InStr(Meldg, "\") > 0
            pos = InStr(Meldg, "\")
            If pos > 0 Then
                jzahl = jzahl + 1
                DirFetzel(jzahl) = Strings.Left(Meldg, pos - 1)
                Meldg = Strings.Right(Meldg, Len(Meldg) - pos)
            End If
        Loop
        DirFetzel(jzahl + 1) = Meldg
        'Pfad ist: C/ ... /"Stammbaum/Daten/name.txt"
        jzahl = 0
        HDir = DirFetzel(0)
        'Hauptverzeichnis enthält "Stammbaum" - Dateien, sonst der Ordner über dem Baum:
        Do While InStr(HDir, "Stammbaum") = 0 And jzahl < dirfmax - 3
            jzahl = jzahl + 1
            HDir = HDir & "\" & DirFetzel(jzahl)     'ohne Unterordner Geburtsl.
        Loop
        'Bilder-Dir:
        BDir = HDir & "\" & DirFetzel(jzahl + 1)
        Stammx = DirFetzel(jzahl + 1)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles Button1.Click
        pos = SucheStb()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles Button2.Click
        'HTML-Seite viele A-Href-Links
        pos = MakeHtml()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, _
                   ByVal e As System.EventArgs) Handles Button3.Click
        'Quelle nochmal ändern: sieht aus wie Start:
        Dim i As Integer
        'Text ändern nach Startoberfläche:
        If ListBox1.Items.Count > 3 Then
            ListBox1.Items.Clear()
            If sanz > 0 Then
                'CommandButton für Suche neu freigeben:
                For i = 1 To sanz
                    ListBox1.Items.Add(StLst(i, 1))
                Next
                Label1.Text = "Wähle eine Datenquelle aus der Liste."
            Else
                'Kein weiterer Stb. vorhanden -> Programm kopieren!:
                Label1.Visible = False
                MsgBox("Kopiere Geburtstage.exe in einen Stammbaumordner und " _
                    & "starte dort erneut!")
                End
            End If
        End If
    End Sub

    '....................................................
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, _
                       ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        'Min-Alter-Angabe-Junge (darf nur Zahlen enthalten)
        Meldg = TextBox1.Text
        ' Any text CInt cannot convert, an emptied box included, jumps to Fehler; fractional input
        ' is rounded.
        On Error GoTo Fehler
        'Str-->Int:
        pos = CInt(Meldg)
        GoTo TextEnd
        '   Fehler ------------------:
Fehler: MsgBox("Fehlerhafte Zahlenangabe: " & Meldg & _
               " Zulässig sind 0 ... 100")
        'Wenn Buchstabe enthalten ist oder ...
        TextBox1.Text = "0"
' Writing the number back normalises the text, e.g. " 07" becomes "7"; assigning the same text
' again raises no further TextChanged.
TextEnd: TextBox1.Text = pos
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        'Min-Alter-Angabe-Alte (darf nur Zahlen enthalten)
        Meldg = TextBox2.Text
        On Error GoTo Fehler
        'Str-->Int:
        pos = CInt(Meldg)
        GoTo TextEnd
        '   Fehler ------------------:
Fehler: MsgBox("Fehlerhafte Zahlenangabe: " & Meldg & _
               " Zulässig sind " & Chr(34) & "Ab Alter" & Chr(34) _
                 & " + 1 bis 500")
        'Wenn Buchstabe enthalten ist oder ...
        TextBox2.Text = "500"
TextEnd: TextBox2.Text = pos

    End Sub

    '....................................................
    Private Function MakeHtml() As Integer
        Dim tnum, i, j, k As Integer
        ' The page goes into HDir, so the relative "./Stammx/..." links resolve from it. HDir,
        ' BDir and Stammx are set only in Listbox1_Click, so Button2 stays disabled until a data
        ' file has been opened.
        Dim MName As String = HDir & "\" & TextBox3.Text & ".htm"
        'HTML-Seite viele A-Href-Links
        'Zur freien Verfügung - HTML-Datei:
        tnum = FreeFile()
        'Datei öffnen
        FileOpen(tnum, MName, OpenMode.Output)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Erzeuger: Sonderprogramm Mokka
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Kopfzeile schreiben:
        Meldg = "<html>" & NL & "<head>" & NL
        ' Print adds no line break, so each piece carries its own NL.
        Print(tnum, Meldg)
        Meldg = "<meta http-equiv=" & Chr(34) & "Content-Type" & _
                Chr(34) & " content=" & Chr(34) & "text/html; charset=windows-1252" _
                & Chr(34) & ">" & NL
        Print(tnum, Meldg)
        Meldg = "<meta name=" & Chr(34) & "GENERATOR" & Chr(34) & " content=" & _
                Chr(34) & "Microsoft.VisualBasic.Exe-Form" & Chr(34) & ">" & NL
        Print(tnum, Meldg)
        Meldg = "<meta name=" & Chr(34) & "description" & Chr(34) & " content=" & _
                  Chr(34) & "familienkalender.example" & Chr(34) & ">" & NL
        Print(tnum, Meldg)
        Meldg = "<title>" & Now.Year & " Geburtstagskalender</title>" & NL
        Print(tnum, Meldg)
        Meldg = "</head>" & NL
        Print(tnum, Meldg)
        Meldg = "<body bgcolor=" & Chr(34) & "#ddffdd" & Chr(34) & ">" & NL
        Print(tnum, Meldg)
        'Layout und Sonstiges ab Body (Normalaufbau ohne CSS):
        Meldg = "<div align=" & Chr(34) & "center" & Chr(34) & ">" & NL
        Print(tnum, Meldg)
        Meldg = "<font face=" & Chr(34) & "Arial" & Chr(34) & " size=" & Chr(34) _
                & "2" & Chr(34) & ">" & NL
        Print(tnum, Meldg)
        Meldg = "<b>" & Now.Year & " Geburtstagskalender</b>" & NL
        Print(tnum, Meldg)
        Meldg = "<table border=" & Chr(34) & "1" & Chr(34) & " cellpadding=" & Chr(34) _
                & "2" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & ">" & NL
        Print(tnum, Meldg)
        '---------------------------------
        'Collagen erzeugen:
        'Anfang:
        For i = 1 To 366
            ' This overwrites the list text in JLst column 2 with HTML rows; each row starts with
            ' the day label cell.
            JLst(i, 2) = "<tr><td align=" & Chr(34) & "center" & Chr(34) & " valign=" & Chr(34) _
                & "top" & Chr(34) & "><font face=" & Chr(34) & "Arial" & Chr(34) & " size=" & Chr(34) _
                & "2" & Chr(34) & ">" & JLst(i, 1) & "</td>" & NL
        Next
        'Ohne Start- und Endjahr: User ungültige Werte
        If TextBox2.Text = "" Then
            ' The range is computed again, so edits to the age boxes after the list was shown take
            ' effect here.
            ujahr = ijahr - 500     'Wert in Box2(Alte Menschen)
        Else
            ujahr = ijahr - CInt(TextBox2.Text)
        End If
        If TextBox1.Text = "" Then
            ojahr = ijahr      'Wert in Box1
        Else
            ojahr = ijahr - CInt(TextBox1.Text)
        End If
        'Spalten mit Inhalt füllen:
        'Segmente einkleben:
        'Perosnenloop Startjahr:
        For i = 1 To 366        'So breit wird Collage
            'Personenloop-Kriterium Monat:
            For j = 1 To pganz
                If PLst(j, 0) = JLst(i, 0) Then
                    gjahr = PLst(j, 1)
                    If CheckBox1.Checked = True And PLst(j, 4) = Chr(134) Then gjahr = 0
                    Select Case gjahr
                        'Gleiche Tage geschwader-weise einreihen:
                        Case ujahr To ojahr
                            Ident = PLst(j, 2)
                            'Miiliewunsch bei Namen rausnehmen:
                            JLst(i, 2) = JLst(i, 2) & "<td align=" & Chr(34) & "center" & _
                                         Chr(34) & " valign=" & Chr(34) & "top" & _
                                         Chr(34) & "><font face=" & Chr(34) & "Arial" & Chr(34) & _
                                         " size=" & Chr(34) & "2" & Chr(34) & ">"
                            ' When CheckBox2 is checked, every path below closes the <a> opened
                            ' here, with or without an image; keep both branches in step.
                            If CheckBox2.Checked = True Then
                                JLst(i, 2) = JLst(i, 2) & NL & _
                                "<a href=" & Chr(34) & Stammx & "/Personen/Beschreibung/" _
                                & Ident & ".htm" & Chr(34) & ">" & NL
                            End If
                            '<a href="file:./Stammbaum/Personen/Beschreibung/ZZ000151.htm">
                            JLst(i, 2) = JLst(i, 2) & "<b>" & PLst(j, 1) & " " & _
                                                PLst(j, 3)
                            'Mit Personenbild oder ohne:
                            'Gestorbenenerkennung anhängen:
                            If PLst(j, 4) = Chr(134) Then
                                JLst(i, 2) = JLst(i, 2) & " " & Chr(134)
                            End If
                            ' Existence is checked on disk under BDir, while the page gets the
                            ' relative path, e.g.
                            ' "C:\Fam\Stammbaum\Daten\Personen\Vorschau\ID\ID.jpg" becomes
                            ' "./Daten/Personen/Vorschau/ID/ID.jpg". Dir returns "" when nothing
                            ' matches.
                            BName = BDir & "\Personen\Vorschau\" & Ident & _
                                    "\" & Ident & ".jpg"
                            If Dir(BName) > "" Then
                                BName = "./" & Stammx & "/Personen/Vorschau/" & _
                                        Ident & "/" & Ident & ".jpg"
                                './Stammbaum/Personen/Vorschau/ZZ000151/ZZ000151.jpg
                                If CheckBox2.Checked = True Then
                                    JLst(i, 2) = JLst(i, 2) & "<br><img src=" & _
                                        Chr(34) & BName & Chr(34) & " border=" & Chr(34) & _
                                        "0" & Chr(34) & " width=" & Chr(34) & "90" & _
                                        Chr(34) & " height=" & Chr(34) & "120" & Chr(34) & _
                                        "></b></a></td>" & NL
                                Else
                                    JLst(i, 2) = JLst(i, 2) & "<br><img src=" & _
                                         Chr(34) & BName & Chr(34) & " border=" & Chr(34) & _
                                         "0" & Chr(34) & " width=" & Chr(34) & "90" & _
                                         Chr(34) & " height=" & Chr(34) & "120" & Chr(34) & _
                                         "></b></td>" & NL
                                End If
                            Else
                                If CheckBox2.Checked = True Then
                                    JLst(i, 2) = JLst(i, 2) & "</b></a></td>" & NL
                                Else
                                    JLst(i, 2) = JLst(i, 2) & "</b></td>" & NL
                                End If
                            End If
                        Case Else
                            Meldg = "Irgendwas"
                    End Select
                End If 'Monat vergleich
            Next
        Next
        'Feste Endangabe ohne Variable zu PersonenLoop als Endanpassung:
        For i = 1 To 366
            JLst(i, 2) = JLst(i, 2) & "</tr>" & NL
        Next
        'Ausgabeloop - SchreibeDatei:
        For i = 1 To 366
            Print(tnum, JLst(i, 2))
        Next
        Meldg = "</tr></table></div></body></html>" & NL
        Print(tnum, Meldg)
        'Datei wieder schließen:
        FileClose(tnum)
        k = 365
        'HTML-Datei starten:
        Shell(Environ("SystemRoot") & "\explorer.exe """ & MName & """", AppWinStyle.MaximizedFocus)
        Return k
    End Function

    '...................................................................
    'Osterfunktion (Ostersonntag eines Jahres):
    Function OsterSonntag(ByVal Jahr As Long) As Date
        ' Gregorian Easter rule after Gauss. k is a day in March between 22 and 56; values above
        ' 31 roll over into April through DateSerial, e.g. k = 35 gives 4 April.
        Dim a, b, c, d, e, f As Long
        Dim g, h, i, k As Long

        a = Jahr \ 100
        b = 15 + ((3 * a) + 3) \ 4 - ((8 * a) + 13) \ 25
        c = 2 - ((3 * a) + 3) \ 4
        d = Jahr Mod 19
        e = ((19 * d) + b) Mod 30
        f = (e + (d \ 11)) \ 29
        g = 21 + e - f
        h = 7 - (Jahr + (Jahr \ 4) + c) Mod 7
        i = 7 - (g - h) Mod 7
        k = g + i

        Return DateSerial(Jahr, 3, k)
    End Function

End Class
