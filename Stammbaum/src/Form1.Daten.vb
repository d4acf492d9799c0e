Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public k As Integer
    Public pixw As Integer
    Public pixh As Integer
    Public jahrmin As Integer
    Public jahrmax As Integer
    Public jahrunt As Integer
    Public jahrobe As Integer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Public gn As String
    Public br As String
    Public td As String
    Public Exif As Boolean
    Public Inter() As String
    Public Multi() As String
    Public Fname As String
    Public Tname As String

    '************************************************************************************
    '########## für Begin, Sterbe, Beerdi, Hochz, Scheid einlesen ########################
    '$$$$$$$$$$$$ DAT-Datei in den Speicher laden..
    Private Function holdat(ByVal Sn As String) As Integer
        Button6.Visible = False
        ListBox2.Items.Clear()

        Dim fnr, j As Integer
        fnr = FreeFile()
        FileOpen(fnr, Sn, OpenMode.Input)
        Dim x As String
        j = 0
        Do While Not EOF(fnr)
            x = LineInput(fnr)
            ' A line ending in ";" or "~" continues on the next line, if there is one. Both passes
            ' must join lines the same way, or the count in DatLst(0) and the stored records go out
            ' of step.
            Do While (Strings.Right(x, 1) = ";" Or Strings.Right(x, 1) = "~") And Not EOF(fnr)
                x = x & LineInput(fnr)
            Loop
            If Len(x) > 12 Then
                '*** für **Interaktive Suche ** wird DatLst() gerade begrenzt ***
                '*** Suchzeitraum
                n = 0
                ' A year that does not convert leaves n at 0, so that record is dropped unless
                ' jahrunt is 0 or below. This handler stays in effect for the rest of holdat.
                On Error Resume Next
                n = CInt(Strings.Left(x, 4))
                If n >= jahrunt And n <= jahrobe Then j = j + 1
            End If
        Loop
        If j = 0 Then
            MsgBox("Datei: " & Chr(34) & Sn & Chr(34) & " enthält keine gültigen Datensätze!")
            Label1.Text = "Programm Stammbaum beenden und gültige Datendatei(en) anlegen und neu starten!"
        End If
        FileClose(fnr)
        ' The first pass only counted, so DatLst is sized exactly. Index 0 holds the count as
        ' text, and records start at 1.
        ReDim DatLst(j)
        DatLst(0) = CStr(j)
        j = 0
        fnr = FreeFile()
        FileOpen(fnr, Sn, OpenMode.Input)
        Do While Not EOF(fnr)
            x = LineInput(fnr)
            Do While (Strings.Right(x, 1) = ";" Or Strings.Right(x, 1) = "~") And Not EOF(fnr)
                x = x & LineInput(fnr)
            Loop
            If Len(x) > 12 Then
                n = 0
                On Error Resume Next
                n = CInt(Strings.Left(x, 4))
                If n >= jahrunt And n <= jahrobe Then
                    j = j + 1
                    DatLst(j) = x
                End If
            End If
        Loop
        FileClose(fnr)

        'JJJJMMTTNr;Name, Vorname / Geburt;Ort / Sterben;Ort / Ehe1°Scheidung¦JJJJMMTTNr;Partner / Ehe2°... ges=m/w
        '#### für Doku wird NamLst(Platz,5) gefüllt ####
        ReDim NamLst(CInt(DatLst(0)), 4)
        NamLst(0, 0) = DatLst(0) 'Namens-Einträge = Datensätze

        ' Starts inverted so the first record sets both values. With no records, jahrmax stays
        ' jahrunt and jahrmin stays jahrobe.
        jahrmax = jahrunt
        jahrmin = jahrobe
        Dim y As Integer
        For j = 1 To CInt(DatLst(0))
            NamLst(j, 0) = Strings.Left(DatLst(j), 9) 'Ident-Nr
            'Max Min Lebensdauer ermitteln
            If CInt(Strings.Left(NamLst(j, 0), 4)) > jahrmax Then jahrmax = CInt(Strings.Left(NamLst(j, 0), 4))
            If CInt(Strings.Left(NamLst(j, 0), 4)) < jahrmin Then jahrmin = CInt(Strings.Left(NamLst(j, 0), 4))

            ' Drops the 9-character ident and the separator after it.
            x = Strings.Right(DatLst(j), Len(DatLst(j)) - 10)
            If InStr(x, ";") > 0 Then NamLst(j, 1) = Strings.Left(x, InStr(x, ";") - 1) Else NamLst(j, 1) = x 'Name, Vorname
            'Doublette pruefen = Identnr kommt mehrfach vor
            If InStr(x, NamLst(j, 0)) > 0 Then
                MsgBox("Datensatzfehler bei " & NamLst(j, 1) & " / Die Ident-Nr. " & NamLst(j, 0) & " darf nicht wiederholt auftreten!")
                MsgBox("Korrigieren Sie den Datensatz von " & NamLst(j, 1) & " vor weiteren Aktionen!")
            End If
            'Vorname Name
            NamLst(j, 2) = Strings.Right(NamLst(j, 1), Len(NamLst(j, 1)) - InStr(NamLst(j, 1), ",") - 1)
            NamLst(j, 2) = NamLst(j, 2) & " " & Strings.Left(NamLst(j, 1), InStr(NamLst(j, 1), ",") - 1)

            If InStr(x, "gn=") > 0 Then   'gn= = Ausdruck aufsuchen
                ' Cuts off everything up to and including ";gn=" (match position plus three). Only
                ' the first value up to the next ";" is kept.
                x = Strings.Right(x, Len(x) - InStr(x, ";gn=") - 3)
                If InStr(x, ";") > 0 Then   'erst gemerkter Name
                    NamLst(j, 3) = Strings.Left(x, InStr(x, ";") - 1)
                Else
                    NamLst(j, 3) = x
                End If
            End If

            'zur individ. Vorschau
            If Dir(Aname & "\Personen\Vorschau\" & NamLst(j, 0) & "\" & NamLst(j, 0) & ".jpg") > "" Then
                ' The last ident digit picks the box: even shows in PictureBox2, odd in
                ' PictureBox1.
                i = CInt(Strings.Right(NamLst(j, 0), 1)) Mod 2
                Select Case i
                    Case 0
                        PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\" & NamLst(j, 0) & "\" & NamLst(j, 0) & ".jpg", "\", "/"))
                        PictureBox2.Visible = True
                        PictureBox2.Refresh()
                    Case 1
                        PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\" & NamLst(j, 0) & "\" & NamLst(j, 0) & ".jpg", "\", "/"))
                        PictureBox1.Visible = True
                        PictureBox1.Refresh()
                End Select
            Else 'keine Vorschau verfügbar
                PictureBox1.Visible = False
                PictureBox2.Visible = False
            End If
        Next
        ListBox2.Visible = True
        For y = 1 To CInt(NamLst(0, 0))
            ListBox2.Items.Add(NamLst(y, 1))
        Next
        Label1.Text = "Suchhilfe: Namensanfang eingeben!"
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        Button4.Enabled = True
        Button6.Visible = True
    End Function

    '##########################################################################################
    '################ ** INTER **  Suchroutine  **  anz()  ** #################################
    '**************************** bestimmte Anzahl - Funktion *****************************
    '*
    'INTER führt in jedem Fall nach AUSWAHL =
    '1. "Ver-, An-, oder Verwandte..." zur Eingabe von Vorname und Zuname von btnSuch.Click() !
    Public Function anz(ByVal S130 As String, ByVal S131 As String) As Integer
        '2. HolMul() oder OberUnter() weiter - .....Ma.vb  oder ....Mu.vb
        'für ==Anker und Vermerk anzeigen mit anz("", " " & Chr(9) & "*grs=") mit Sortierung nach Datum/Alter Jungvermählt
        'für Anzahl S130=10"" S131=";geb="   oder   S130= ";sex=m" S131="" --der '13 Suchparam mit nur einem Schlüssel
        Dim [In] As Integer
        Dim idx As Integer
        Dim sp As String = ""
        For idx = 1 To CInt(NamLst(0, 0))
            If NamLst(idx, 0) = S130 Then
                'dort Wert suchen und sp anhängen
                sp = DatLst(idx)
                GoTo sps
            End If
        Next
sps:    'Namen in sp vorhanden
        ' A key found within the first 10 characters lies inside the ident, so the position must
        ' be above 10. If S130 matches no ident, sp stays empty and 0 is returned.
        If InStr(sp, S131, CompareMethod.Binary) > 10 Then
            ' Drops the match position plus three characters, which removes exactly a
            ' four-character key such as ";gn=".
            sp = Strings.Right(sp, Len(sp) - InStr(sp, S131, CompareMethod.Binary) - 3)
            If InStr(sp, ";", CompareMethod.Binary) > 0 Then sp = Strings.Left(sp, InStr(sp, ";", CompareMethod.Binary) - 1)
            'uns interessieren nur Parameter mit weiteren Einträgen
            If Len(sp) > 8 Then
                [In] = 1 : GoTo sps2
sps1:
                [In] += 1
                sp = Strings.Right(sp, Len(sp) - InStr(sp, "/", CompareMethod.Binary))
sps2:
                If InStr(sp, "/", CompareMethod.Binary) > 0 Then GoTo sps1
            End If
        End If
        anz = [In]
    End Function
    '$$$$$$$$$$$$$$$$$$$  HolMul() Suchen,  $$$$$$$$$$$$$$$$$$$$$
    '*************************************************
    '* Hole mehrere Parameter von einem Stichwort *
    '*************************************************
    Public Function HolMul(ByVal S5 As String, ByVal vn5 As String) As Integer
        Dim sp As String = ""
        Dim idx As Integer
        ReDim Inter(1)
        Inter(0) = "0"
        ReDim Multi(1)
        Multi(0) = "0"
        HolMul = 0
        For idx = 1 To CInt(NamLst(0, 0))
            If S5 = NamLst(idx, 0) Then
                'dort Wert suchen und sp anhängen
                sp = DatLst(idx)
                GoTo sps
            End If
        Next
sps:    'Namen in sp vorhanden
        If InStr(sp, vn5, CompareMethod.Binary) > 10 Then
            sp = Strings.Right(sp, Len(sp) - InStr(sp, vn5, CompareMethod.Binary) - 3)
            If InStr(sp, ";", CompareMethod.Binary) > 0 Then sp = Strings.Left(sp, InStr(sp, ";", CompareMethod.Binary) - 1)
            ' Holds one part per slash plus one in Inter(1..); Inter(0) holds the count as text.
            ReDim Inter(UBound(Split(sp, "/")) + 1)
            idx = 0
            ' Without a slash, the whole value is one part, even when it is empty.
            If InStr(sp, "/", CompareMethod.Binary) = 0 Then
                idx = idx + 1
                Inter(idx) = sp
                Inter(0) = CStr(idx)
                HolMul = idx
            Else
                Do While InStr(sp, "/", CompareMethod.Binary) > 0
                    idx = idx + 1
                    Inter(idx) = Strings.Left(sp, InStr(sp, "/", CompareMethod.Binary) - 1)
                    sp = Strings.Right(sp, Len(sp) - InStr(sp, "/", CompareMethod.Binary))
                Loop
                idx = idx + 1
                Inter(idx) = sp
                Inter(0) = CStr(idx)
                HolMul = idx
            End If
            ' Multi keeps the result. Inter is reset afterwards, so callers must read
            ' Multi(0..HolMul).
            ReDim Multi(HolMul)
            For idx = 0 To HolMul
                Multi(idx) = Inter(idx)
            Next
        Else
            ' For an unknown ident or a missing key, Multi(0) = "0" and the function returns 0.
            ReDim Multi(1)
            Multi(0) = "0"
            HolMul = 0
        End If
        ReDim Inter(1)
        Inter(0) = "0"
    End Function
    '***************************************************************************************
    Private Function AktDok(ByVal Dokverz As String, ByVal Sammverz As String) As String
        'Namensliste ==Button9 aktualisieren
        Dim t, u, p As Integer
        Dim a As String
        For p = 1 To CInt(NamLst(0, 0))
            i = DokKat(NamLst(p, 0))
            If i > 0 Then
                If Dir(Aname & "\Personen\Vorschau\" & NamLst(p, 0) & "\" & NamLst(p, 0) & ".jpg") > "" Then
                    i = CInt(Strings.Right(NamLst(p, 0), 1)) Mod 2
                    Select Case i
                        Case 0
                            PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\" & NamLst(p, 0) & "\" & NamLst(p, 0) & ".jpg", "\", "/"))
                            PictureBox2.Visible = True
                            PictureBox2.Refresh()
                        Case 1
                            PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\" & NamLst(p, 0) & "\" & NamLst(p, 0) & ".jpg", "\", "/"))
                            PictureBox1.Visible = True
                            PictureBox1.Refresh()
                    End Select
                Else 'nein
                    PictureBox1.Visible = False
                    PictureBox2.Visible = False
                End If 'Vorschaudatei existiert

            Else 'Dokverz existiert nicht
                PictureBox1.Visible = False
                PictureBox2.Visible = False
            End If
        Next
        PictureBox1.Visible = False
        PictureBox2.Visible = False
        'Start 0-Alle.htm anzeigen ###################################
        'Erzeugung wie in DokKat()
        Fname = Aname & "\Dokumente\Sammlung\0-Alle.htm"
        ' The page is written to TEMP first and is passed with Fname to NeuAlt only when disc is
        ' False.
        Tname = Environ("TEMP") & "\0-Alle.htm"
        If Dir(Tname) > "" Then Kill(Tname)
        t = FreeFile()
        FileOpen(t, Tname, OpenMode.Output)
        PrintLine(t, "<html><head>")
        PrintLine(t, "<meta http-equiv=" & Chr(34) & "Content-Language" & Chr(34) & " content=" & Chr(34) & "de" & Chr(34) & ">")
        PrintLine(t, "<meta http-equiv=" & Chr(34) & "Content-Type" & Chr(34) & " content=" & Chr(34) & "text/html; charset=windows-1252" & Chr(34) & ">")
        PrintLine(t, "<meta name=" & Chr(34) & "GENERATOR" & Chr(34) & " content=" & Chr(34) & "Stammbaum.exe" & Chr(34) & ">")
        PrintLine(t, "<title>Personen mit Dokumentensammlung</title>")
        PrintLine(t, "</head>")
        PrintLine(t, "<body bgcolor=" & Chr(34) & "#FFFFFF" & Chr(34) & ">")
        PrintLine(t, "<div align=" & Chr(34) & "center" & Chr(34) & ">")
        PrintLine(t, "<font face=" & Chr(34) & "Arial" & Chr(34) & " size=" & Chr(34) & "2" & Chr(34) & ">")
        'Wiedersehenstrecke dach16x120.png
        PrintLine(t, "<a href=" & Chr(34) & "../../../start.htm" & Chr(34) & "><img src=" & Chr(34) & "../../../symb/dach16x120.png" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "120" & Chr(34) & " height=" & Chr(34) & "16" & Chr(34) & "></a><br>")
        PrintLine(t, "<table border=" & Chr(34) & "1" & Chr(34) & " cellPadding=" & Chr(34) & "1" & Chr(34) & " cellspacing = " & Chr(34) & "1" & Chr(34) & "><tr>")
        k = 0
        For u = 1 To CInt(NamLst(0, 0))
            ' Only people with a non-empty column 4 get a cell, and k counts them for the summary
            ' line.
            If NamLst(u, 4) > "" Then
                PrintLine(t, "<td width=" & Chr(34) & "60" & Chr(34) & " align=" & Chr(34) & "center" & Chr(34) & " valign=" & Chr(34) & "top" & Chr(34) & "><font face=" & Chr(34) & "Arial" & Chr(34) & " size=" & Chr(34) & "1" & Chr(34) & ">")
                PrintLine(t, "<a href=" & Chr(34) & NamLst(u, 0) & ".htm" & Chr(34) & ">")
                k = k + 1

                If Dir(Aname & "\Personen\Vorschau\" & NamLst(u, 0) & "\" & NamLst(u, 0) & ".jpg") > "" Then 'Vorschaudatei existiert
                    i = CInt(Strings.Right(NamLst(u, 0), 1)) Mod 2
                    Select Case i
                        Case 0
                            PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\" & NamLst(u, 0) & "\" & NamLst(u, 0) & ".jpg", "\", "/"))
                            PictureBox2.Visible = True
                            PictureBox2.Refresh()
                        Case 1
                            PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\" & NamLst(u, 0) & "\" & NamLst(u, 0) & ".jpg", "\", "/"))
                            PictureBox1.Visible = True
                            PictureBox1.Refresh()
                    End Select
                    ' From Dokumente\Sammlung, ../../ leads back to Aname, to the same preview
                    ' file that Dir just found.
                    PrintLine(t, "<img src=" & Chr(34) & "../../Personen/Vorschau/" & NamLst(u, 0) & "/" & NamLst(u, 0) & ".jpg" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "54" & Chr(34) & " height=" & Chr(34) & "72" & Chr(34) & "><br>")
                Else
                    PictureBox1.Visible = False
                    PictureBox2.Visible = False
                End If
                PrintLine(t, HolNam(NamLst(u, 0)))
                PrintLine(t, "</a></td></font>")
                ' Starts a new table row after every 12th cell.
                If k Mod 12 = 0 Then PrintLine(t, "</tr><tr>")
            End If
        Next
        PrintLine(t, "</tr></table><br>")
        PrintLine(t, "<font face=" & Chr(34) & "Arial" & Chr(34) & " size=" & Chr(34) & "2" & Chr(34) & "><br><br>")
        PrintLine(t, "Wähle einen der <b>" & k & " Dokumentenkataloge</b> durch Klick auf ein Bild oder einen Namen!")
        PrintLine(t, "</font></div></html>")
        FileClose(t)
        If disc = False Then Erg1 = NeuAlt(Fname, Tname)

        a = k & " Dokumentenkataloge sind aktualisiert, neu aktualisieren?"
        ' The page is opened only when the stored file exists. Otherwise Button8 is disabled and
        ' the button text reports missing documents.
        If Dir(Aname & "\Dokumente\Sammlung\0-Alle.htm") > "" Then
            a = k & " gespeicherte Dokumentenkataloge"
            Shell(Environ("SystemRoot") & "\explorer.exe " & Chr(34) & Aname & "\Dokumente\Sammlung\0-Alle.htm" & Chr(34), AppWinStyle.MaximizedFocus, False)
        Else
            Button8.Enabled = False
            a = "Dokumente fehlen"
        End If
        Button9.Text = a
        Return a
    End Function
    '############################################################################################
    '#################################       PicGr()      #######################################
    '##################  Pixel-Abmessungen von JPEG-Bild ermitteln ##############################
    Private Function PicGr(ByVal VName As String) As String
        ' Reset here because FileGet sets pixw and pixh only on a match, and the stop test needs
        ' both to be nonzero.
        pixw = 0 : pixh = 0
        PicGr = "40*120" 'Abmessung fehlerhaftes Format = Vorgabe
        Exif = False 'Exif-Meldung
        ' This local i shadows the form field i, so the field keeps its value.
        Dim i As Integer = FreeFile()
        FileOpen(i, VName, OpenMode.Binary, OpenAccess.Read)
        '64 Byte einer jpg-Datei lesen und in [byte]() speichern
        Dim a As String
        Dim m, n, p, q As Integer
        Dim [byte]() As Byte = New Byte(63) {} 'Byte() als Array definieren
        ' FileGet positions are 1-based, so position m fills byte index m-1. A shorter file
        ' leaves the rest 0.
        For m = 1 To 64
            If m <= LOF(i) Then FileGet(i, [byte](m - 1), m) 'Inhalt der Datei byteweise in [byte]() auslesen
        Next m
        ' Without the JPEG start bytes 255, 216 the file is no picture, and "0" says so.
        If [byte](0) <> 255 Or [byte](1) <> 216 Then PicGr = "0"
        a = ""
        For m = 0 To 63
            a = a & LCase(Chr([byte](m)))
            ' p is the 0-based index of the "f" that completes "exif".
            If InStr(a, "exif") > 0 Then Exif = True : p = m : Exit For
        Next m
        '------------------- JPEG -------------------------------------     255   216     X Y    JFIF
        ' 0  1   2   3  4 5 6 7 Y 8 9 10 11 12 13 14 15 16 17 18 19 20   21    22   23  24   25 26
        ' 255 216 255 224 0 16 74 70 73 70 00 01 02 00 00 64 00 64 00 00   255    201 X Y Y X    Exif
        ' *.jpg: habe Bytepaar 255, 216 vorne, dann suche nach EXIF, speichere /256 + Wert
        If Exif = True And PicGr <> "0" Then
            '    0   1   2   3    4 5 6 7  8 9   10 11 12 13 14 15 16 17 18 19 20
            ' -Ex ff  d8  ff  e1 ..  .. ..  E    4  9  0  0  0  0  8  a  0  0  0
            ReDim [byte](1)
            ' m is also advanced inside the loop, so byte pairs are tested at p-6, p-4 and so on.
            ' p is the 0-based index of the "f", so the APP1 marker ff e1 that comes before its
            ' length and "Exif" lies at the 1-based file positions p-6 and p-5.
            For m = p - 6 To 1024
                FileGet(i, [byte](0), m)
                m += 1
                FileGet(i, [byte](1), m)
                If [byte](0) = 255 And [byte](1) = 225 Then 'ff e1
                    m += 1 : FileGet(i, [byte](0), m) : m += 1 : FileGet(i, [byte](1), m) : Exit For
                End If
            Next m
            ' Big-endian length read after ff e1. For example, bytes 18 and 52 give q = 256*18 +
            ' 52 = 4660, which bounds the window scan.
            q = 256 * [byte](0) + [byte](1)
            ReDim [byte](11) : pixw = 0 : pixh = 0
            ' Slides a 12-byte window over file positions 12 to q. byte(11) is the byte at
            ' position n, and byte(0) is the byte eleven positions earlier.
            For n = 12 To q : For m = 1 To 11 : [byte](m - 1) = [byte](m) : Next
                FileGet(i, [byte](11), n)
                ' When the four oldest window bytes are 00 02 A0 04, the width is read; 00 03 A0
                ' 04 gives the height. FileGet into an Integer reads four bytes starting at n-2.
                If Hex([byte](0)) = "0" And Hex([byte](1)) = "2" And Hex([byte](2)) = "A0" And Hex([byte](3)) = "4" Then FileGet(i, pixw, n - 2)
                If Hex([byte](0)) = "0" And Hex([byte](1)) = "3" And Hex([byte](2)) = "A0" And Hex([byte](3)) = "4" Then FileGet(i, pixh, n - 2)
                ' Scanning stops only once both values are nonzero; otherwise the default "40*120"
                ' stays as the result.
                If pixw > 0 And pixh > 0 Then PicGr = pixw & "*" & pixh : Exit For
            Next n
        End If
        FileClose(i)
    End Function
    '###############################################################################################
End Class
