' Builds, for one person's key, a catalogue of that person's document files and writes it as an
' HTML page, and holds the helpers that page generation relies on. DokKat lists the files in the
' person's Doku folder into DLst, adds captions from the person's own .txt file, shows preview
' pictures, stores the document count in NamLst and writes the page to a temp file. NeuAlt, using
' dgleich, then copies that temp file over the Sammlung page only when the content changed, and
' always deletes the temp file. VerTex turns text into glyph images or stacked letters, and
' ButtonsOn switches the form's controls off or back on together.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button5 As System.Windows.Forms.Button

    ''' <summary>
    ''' Shared counter of documents for the person last handled by DokKat; after DokKat it holds
    ''' that person's document count.
    ''' </summary>
    Public j As Integer
    Public dmax As Integer
    ''' <summary>
    ''' Document table filled by DokKat: row 0 column 0 holds the count, and rows 1 to count hold
    ''' full path (0), file name (1), caption (2) and the text after the caption's first comma (3).
    ''' </summary>
    Public DLst(,) As String

    ''' <summary>
    ''' Returns the number of documents written into the person's catalogue page, or 0 when the
    ''' folder is missing, empty or holds only the person's own .txt file; no page is written in
    ''' those cases.
    ''' </summary>
    Private Function DokKat(ByVal SelPer As String) As Integer

        Fname = Aname & "\Dokumente\Doku\" & SelPer
        Dim merk As Integer : merk = 0
        If Dir(Fname, vbDirectory) > "" Then
            If Dir(Fname & "\*.*", vbNormal) > "" Then

                ' Two passes over Dir are needed: the first only counts the files so DLst can be
                ' sized, the second fills it. The person's own caption file SelPer.txt is skipped
                ' in both passes.
                j = 0
                Erg1 = Dir(Fname & "\*.*", vbNormal)
                Erg2 = SelPer & ".txt"
                Do While Erg1 > ""
                    If Erg1 > "" And Erg1 <> Erg2 Then
                        j = j + 1
                    End If
                    Erg1 = Dir()
                Loop

                ReDim DLst(j, 3)
                DLst(0, 0) = j

                j = 0
                Erg1 = Dir(Fname & "\*.*", vbNormal)
                Do While Erg1 > ""
                    If Erg1 > "" And Erg1 <> Erg2 Then
                        j = j + 1
                        DLst(j, 1) = Erg1
                        DLst(j, 0) = Fname & "\" & Erg1
                    End If
                    Erg1 = Dir()
                Loop

                Dim idat As Integer
                Dim zeile, pers, dok As Integer
                ' Each line of the caption file is tested against every document name; a line that
                ' contains a file name anywhere supplies that document's texts, and a later
                ' matching line overwrites an earlier one.
                If Dir(Aname & "\Dokumente\Doku\" & SelPer & "\" & SelPer & ".txt", vbNormal) > "" Then

                    idat = FreeFile()
                    FileOpen(idat, Aname & "\Dokumente\Doku\" & SelPer & "\" & SelPer & ".txt", OpenMode.Input)
                    Do While EOF(idat) = False
                        Erg2 = LineInput(idat)
                        For zeile = 1 To DLst(0, 0)
                            If InStr(Erg2, DLst(zeile, 1)) > 0 Then
                                ' The first 14 characters of the line are dropped. The rest is
                                ' split at the first comma, and one more character after the comma
                                ' is skipped, so "Taufe, 1890" gives "Taufe" and "1890". Without a
                                ' comma, column 3 keeps its earlier value.
                                Erg3 = Strings.Right(Erg2, Len(Erg2) - 14)
                                If InStr(Erg3, ",") > 0 Then
                                    DLst(zeile, 2) = Strings.Left(Erg3, InStr(Erg3, ",") - 1)
                                    DLst(zeile, 3) = Strings.Right(Erg3, Len(Erg3) - InStr(Erg3, ",") - 1)
                                Else
                                    DLst(zeile, 2) = Erg3
                                End If
                            End If
                        Next zeile

                    Loop
                    FileClose(idat)

                End If

                If j > 0 Then
                    If Dir(Aname & "\Personen\Vorschau\" & SelPer & "\" & SelPer & ".jpg", vbNormal) > "" Then
                        ' Requires the key's last character to be a digit: an even digit shows the
                        ' person's preview in PictureBox2, an odd one in PictureBox1.
                        i = CInt(Strings.Right(SelPer, 1)) Mod 2
                        Select Case i
                            Case 0
                                PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\" & SelPer & "\" & SelPer & ".jpg", "\", "/"))
                                PictureBox2.Visible = True
                                PictureBox2.Refresh()
                            Case 1
                                PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\" & SelPer & "\" & SelPer & ".jpg", "\", "/"))
                                PictureBox1.Visible = True
                                PictureBox1.Refresh()
                        End Select
                    Else
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                    End If

                    ' Stores the document count in column 4 of the matching NamLst row; only the
                    ' first matching row is updated.
                    For pers = 1 To NamLst(0, 0)
                        If NamLst(pers, 0) = SelPer Then
                            NamLst(pers, 4) = j
                            Exit For
                        End If
                    Next pers

                    Fname = Aname & "\Dokumente\Sammlung\" & SelPer & ".htm"
                    ' The page is written to a .tmp file in the TEMP folder first, so NeuAlt can
                    ' compare it with the existing page before replacing it.
                    Tname = Environ("TEMP") & "\" & SelPer & ".tmp"
                    If Dir(Tname, vbNormal) > "" Then Kill(Tname)
                    merk = j
                    idat = FreeFile()
                    FileOpen(idat, Tname, OpenMode.Output)
                    PrintLine(idat, "<html><head>")
                    PrintLine(idat, "<meta http-equiv=" & Chr(34) & "Content-Language" & Chr(34) & " content=" & Chr(34) & "de" & Chr(34) & ">")
                    PrintLine(idat, "<meta http-equiv=" & Chr(34) & "Content-Type" & Chr(34) & " content=" & Chr(34) & "text/html; charset=windows-1252" & Chr(34) & ">")
                    PrintLine(idat, "<meta name=" & Chr(34) & "GENERATOR" & Chr(34) & " content=" & Chr(34) & "Stammbaum.exe" & Chr(34) & ">")

                    PrintLine(idat, "<title>Dokumente für " & HolNam(SelPer) & "</title>")

                    PrintLine(idat, "</head>")
                    PrintLine(idat, "<body bgcolor=" & Chr(34) & "#FFFFFF" & Chr(34) & ">")
                    PrintLine(idat, "<div align=" & Chr(34) & "center" & Chr(34) & ">")
                    PrintLine(idat, "<a href=" & Chr(34) & "0-Alle.htm" & Chr(34) & "><img src=" & Chr(34) & "../../Symbole/dach16x120.png" & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "120" & Chr(34) & " height=" & Chr(34) & "16" & Chr(34) & "></a><br>")
                    PrintLine(idat, "<font face=" & Chr(34) & "Arial" & Chr(34) & " size=" & Chr(34) & "2" & Chr(34) & ">")
                    PrintLine(idat, "<b><a href=" & Chr(34) & "../../Personen/Beschreibung/" & SelPer & ".htm" & Chr(34) & ">" & HolNam(SelPer) & "</a></b><br>")
                    PrintLine(idat, "<table border=" & Chr(34) & "1" & Chr(34) & " cellspacing=" & Chr(34) & "2" & Chr(34) & " cellpadding=" & Chr(34) & "2" & Chr(34) & "><tr>")
                    dmax = DLst(0, 0)
                    For dok = 1 To dmax
                        ' A new table row starts before documents 5, 9, 13 and so on, but never
                        ' before the last document. With five documents the fifth cell stays in
                        ' the first row; with nine, the ninth joins the second row.
                        If dok > 4 And dok < dmax And ((dok - 1) Mod 4) = 0 Then
                            PrintLine(idat, "</tr><tr>")
                        End If
                        PrintLine(idat, "<td align= " & Chr(34) & "center" & Chr(34) & " valign=" & Chr(34) & "middle" & Chr(34) & "><font face=" & Chr(34) & "Arial" & Chr(34) & " size=" & Chr(34) & "2" & Chr(34) & ">")

                        PrintLine(idat, "<a href=" & Chr(34) & "../Doku/" & SelPer & "/" & DLst(dok, 1) & Chr(34) & ">" & DLst(dok, 1) & "</a>")
                        Erg1 = PicGr(DLst(dok, 0))
                        ' PicGr's size text compares above "0" only when the document itself is a
                        ' picture; other documents take the Else branch, which looks for a
                        ' separate jpg preview.
                        If Erg1 > "0" Then
                            ' The size text of a picture is split at its first "*" into width and
                            ' height.
                            pixw = Strings.Left(Erg1, InStr(Erg1, "*") - 1)
                            pixh = Strings.Right(Erg1, Len(Erg1) - InStr(Erg1, "*"))
                            PrintLine(idat, "<br><a href=" & Chr(34) & "../Doku/" & SelPer & "/" & DLst(dok, 1) & Chr(34) & ">")
                            ' From here on, any later run-time error in this function is skipped
                            ' and execution continues with the next statement, including errors in
                            ' the file writes below.
                            On Error Resume Next
                            PictureBox4.Load(Replace(Aname & "\Dokumente\Doku\" & SelPer & "\" & DLst(dok, 1), "\", "/"))
                            PictureBox4.Visible = True
                            PictureBox4.Refresh()

                            ' Wider than high gives a 240×180 thumbnail. Otherwise 135×180 is
                            ' used, unless the caption contains the marker "<! q>", which forces
                            ' 240×180.
                            If pixw > pixh Then
                                PrintLine(idat, "<img src=" & Chr(34) & "../Vorschau/" & SelPer & "/" & DLst(dok, 1) & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "240" & Chr(34) & " height=" & Chr(34) & "180" & Chr(34) & "></a>")
                            Else
                                If InStr(DLst(dok, 2), "<! q>") > 0 Then
                                    PrintLine(idat, "<img src=" & Chr(34) & "../Vorschau/" & SelPer & "/" & DLst(dok, 1) & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "240" & Chr(34) & " height=" & Chr(34) & "180" & Chr(34) & "></a>")
                                Else
                                    PrintLine(idat, "<img src=" & Chr(34) & "../Vorschau/" & SelPer & "/" & DLst(dok, 1) & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "135" & Chr(34) & " height=" & Chr(34) & "180" & Chr(34) & "></a>")

                                End If
                            End If
                        Else
                            ' The preview name replaces the last three characters of the file
                            ' name, so "brief.pdf" becomes "brief.jpg"; this assumes a
                            ' three-letter extension.
                            Erg2 = Strings.Left(DLst(dok, 1), Len(DLst(dok, 1)) - 3) & "jpg"
                            Erg3 = Aname & "\Dokumente\Vorschau\" & SelPer & "\" & Erg2
                            If Dir(Erg3, vbNormal) > "" Then
                                PictureBox4.Load(Replace(Erg3, "\", "/"))
                                PictureBox4.Visible = True
                                PictureBox4.Refresh()
                                PrintLine(idat, "<br><a href=" & Chr(34) & "../Doku/" & SelPer & "/" & DLst(dok, 1) & Chr(34) & ">")
                                Erg4 = PicGr(Erg3)
                                ' Only the first three characters of the preview's size text are
                                ' kept, so "480*640" yields "480". A width of 480, or a size of
                                ' "0", chooses between 135 and 240 pixels by the "<! q>" marker;
                                ' any other width gives 240×180.
                                If Erg4 > "0" Then Erg4 = Strings.Left(Erg4, 3)
                                If Erg4 = "0" Or Erg4 = "480" Then
                                    If InStr(DLst(dok, 2), "<! q>") > 0 Then
                                        PrintLine(idat, "<img src=" & Chr(34) & "../Vorschau/" & SelPer & "/" & Erg2 & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "240" & Chr(34) & " height=" & Chr(34) & "180" & Chr(34) & "></a>")
                                    Else
                                        PrintLine(idat, "<img src=" & Chr(34) & "../Vorschau/" & SelPer & "/" & Erg2 & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "135" & Chr(34) & " height=" & Chr(34) & "180" & Chr(34) & "></a>")
                                    End If
                                Else
                                    PrintLine(idat, "<img src=" & Chr(34) & "../Vorschau/" & SelPer & "/" & Erg2 & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & "240" & Chr(34) & " height=" & Chr(34) & "180" & Chr(34) & "></a>")
                                End If
                            Else
                                PictureBox4.Visible = False
                            End If
                        End If
                        ' Caption and second text are printed only when they are non-empty.
                        If DLst(dok, 2) > "" Then PrintLine(idat, "<br>" & DLst(dok, 2))
                        If DLst(dok, 3) > "" Then PrintLine(idat, "<br>" & DLst(dok, 3))
                        PrintLine(idat, "</td></font>")

                    Next dok
                    PrintLine(idat, "</tr>")
                    PrintLine(idat, "</table>")
                    PrintLine(idat, "</div>")
                    PrintLine(idat, "</body>")
                    PrintLine(idat, "</html>")
                    FileClose(idat)
                    ' When disc is True, the temp file is left in TEMP and the Sammlung page is
                    ' not touched.
                    If disc = False Then Erg1 = NeuAlt(Fname, Tname)
                Else
                    merk = 0
                    PictureBox4.Visible = False
                End If

            Else
                merk = 0
                PictureBox4.Visible = False
            End If
        Else
            merk = 0
            PictureBox4.Visible = False
        End If
        Return merk
    End Function

    ''' <summary>
    ''' Enables or disables the form's text boxes, list boxes and buttons together and returns the
    ''' value it was given. Enabling always leaves Button6 and Button10 disabled and hidden.
    ''' </summary>
    Private Function ButtonsOn(ByVal Ein As Boolean) As Boolean

        Select Case Ein
            Case False
                TextBox1.Enabled = False
                TextBox2.Enabled = False
                ListBox1.Enabled = False
                ListBox2.Enabled = False
                ListBox3.Enabled = False
                Button1.Enabled = False
                Button2.Enabled = False
                Button3.Enabled = False
                Button4.Enabled = False
                Button5.Enabled = False
                Button6.Enabled = False
                Button7.Enabled = False
                Button8.Enabled = False
                Button9.Enabled = False
                Button10.Enabled = False
                ButtonsOn = False
            Case True

                TextBox1.Enabled = True
                TextBox2.Enabled = True
                ListBox1.Enabled = True
                ListBox2.Enabled = True
                ListBox3.Enabled = True
                Button1.Enabled = True
                Button2.Enabled = True
                Button3.Enabled = True
                Button4.Enabled = True
                Button5.Enabled = True
                Button6.Enabled = False
                Button6.Visible = False
                Button7.Enabled = True
                Button8.Enabled = True
                Button9.Enabled = True
                Button10.Enabled = False
                Button10.Visible = False

                ButtonsOn = True
        End Select

    End Function

    ''' <summary>
    ''' Both arguments are ByRef, so the caller sees the changes: teiler is clamped to 1, 2 or 4 (3
    ''' becomes 2, 7 becomes 4, 0 becomes 1), and InText is consumed while the result is built.
    ''' </summary>
    Private Function VerTex(ByRef InText As String, ByRef teiler As Integer) As String
        Dim zei As String
        Dim ZN As Integer
        VerTex = ""

        If teiler >= 4 Then teiler = 4
        If teiler > 1 And teiler < 4 Then teiler = 2
        If teiler <= 1 Then teiler = 1

        ' Glyph images are used only when more than 50 glyph files were found (szmax). Otherwise
        ' each character is put on its own line, separated by <br>.
        If szmax > 50 Then
            ' Padding adds one leading blank and three trailing blanks. Characters are taken from
            ' the right end, so the glyph images come out in reverse order, last character first.
            InText = " " & InText & "   "
            Do While Len(InText) > 0
                If Len(InText) > 1 Then
                    zei = Strings.Right(InText, 1)
                    InText = Strings.Left(InText, Len(InText) - 1)
                Else
                    zei = InText
                    InText = ""
                End If
                ' The character code minus 32 indexes SZei, so a space maps to slot 0. Seven codes
                ' above that range are remapped onto slots 91 to 97; any other code above 97 falls
                ' back to slot 1.
                ZN = Asc(zei) - 32
                Select Case ZN
                    Case 164 : ZN = 91
                    Case 182 : ZN = 93
                    Case 188 : ZN = 95
                    Case 191 : ZN = 97
                    Case 196 : ZN = 92
                    Case 214 : ZN = 94
                    Case 220 : ZN = 96
                End Select
                If ZN > 97 Then ZN = 1
                ' Characters without a glyph file in SZei are dropped from the output.
                If SZei(ZN, 0) > "" Then

                    If teiler > 1 Then
                        ' Glyph width is divided by teiler and reduced by 2, and height is divided
                        ' by teiler. For example, 40×60 with teiler 2 gives 18×30. With teiler 1
                        ' the width is only reduced by 2, while the height is still halved.
                        Erg1 = CInt(SZei(ZN, 1)) / teiler - 2
                        Erg2 = CInt(SZei(ZN, 2)) / teiler
                    Else
                        Erg1 = CInt(SZei(ZN, 1)) - 2
                        Erg2 = CInt(SZei(ZN, 2)) / 2
                    End If

                    VerTex = VerTex & "<img src=" & Chr(34) & "../../Zeichen/" & SZei(ZN, 0) & Chr(34) & " border=" & Chr(34) & "0" & Chr(34) & " width=" & Chr(34) & Erg1 & Chr(34) & " height=" & Chr(34) & Erg2 & Chr(34) & ">"
                End If
            Loop

        Else
            ' Places each character on its own line: "abc" becomes "a<br>b<br>c", and InText keeps
            ' its last character afterwards.
            Do While Len(InText) > 0 And Len(InText) > 1
                VerTex = VerTex & Strings.Left(InText, 1) & "<br>"
                InText = Strings.Right(InText, Len(InText) - 1)
            Loop
            VerTex = VerTex & InText
        End If

    End Function

    ''' <summary>
    ''' Copies the new file NA2 over NA1 only when NA1 is missing, differs in length or differs in
    ''' content, and returns a status text. File length is checked first, so dgleich reads the files
    ''' only when both have the same length. NA2 is deleted in every case.
    ''' </summary>
    Private Function NeuAlt(ByVal NA1 As String, ByVal NA2 As String) As String
        NeuAlt = "Alte Datei"
        If Dir(NA1, vbNormal) = "" Then
            FileCopy(NA2, NA1)
            NeuAlt = "Neue Datei ist gülig."
        Else
            If FileLen(NA2) <> FileLen(NA1) Then
                Kill(NA1)
                FileCopy(NA2, NA1)
                NeuAlt = "Neue Datei ist gülig"
            Else
                If dgleich(NA1, NA2) = False Then
                    Kill(NA1)
                    FileCopy(NA2, NA1)
                    NeuAlt = "Neue Datei"

                End If

            End If
        End If
        Kill(NA2)

    End Function

    ''' <summary>
    ''' Reads both files field by field with Input and returns False at the first unequal pair.
    ''' Reading stops at the end of the first file, and both files are closed afterwards.
    ''' </summary>
    Private Function dgleich(ByVal DG1 As String, ByVal DG2 As String) As Boolean
        Dim idg1, idg2 As Integer
        Dim S1, S2 As String
        dgleich = True
        idg1 = FreeFile()
        FileOpen(idg1, DG1, OpenMode.Input)
        idg2 = FreeFile()
        FileOpen(idg2, DG2, OpenMode.Input)
        S1 = " " : S2 = " "
        Do While EOF(idg1) = False
            Input(idg1, S1)
            Input(idg2, S2)
            If S1 <> S2 Then
                dgleich = False
                Exit Do
            End If
        Loop
        FileClose(idg1)
        FileClose(idg2)
    End Function


End Class
