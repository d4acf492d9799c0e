' Builds the HTML description page for one person, identified by the key B11, and returns that
' person's display name from HolNam. The page is written line by line into a temporary file in the
' TEMP folder. That file's path and the target path Aname\Personen\Beschreibung\<key>.htm are then
' passed to NeuAlt. The content comes from HolZei, called with the key and a field code, from
' HolNam and Datum for the printed names and dates, and from HolMul for lists, whose entries are
' then read from Multi. The page is a fixed sequence of blocks: a heading, a row of photo, detail
' and parent cells, extra notes, tables of siblings, partners and children, and closing links.
' Images and many links appear only when Dir finds the matching file under Aname, so the page
' shows only what exists on disk when it is generated.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Beschr - Individueller HTML-Quelltext: Personenbeschreibung"
    ' -----------------------------------------------------------------------------------------------------------------------
    '
    '                                              HTML-Quelltext für Personenbeschreibung
    '
    ' -----------------------------------------------------------------------------------------------------------------------
    Public Function Beschr(ByVal B11 As String) As String
        Dim Nr, Z, M, Anzahl As Integer, PersName As String
        Dim Eintrag As String, Z1 As Integer
        ' The name is fetched once here so it can be returned at the end, independent of
        ' everything written in between.
        PersName = HolNam(B11)
        ' Fname and Tname are class fields shared with NeuAlt at the end. The page lives in
        ' Personen\Beschreibung, so the relative links below resolve against it: "../Vorschau/"
        ' means Aname\Personen\Vorschau, and "../../Dokumente/" means Aname\Dokumente.
        Fname = Aname + "\Personen\Beschreibung\" + B11 + ".htm"
        Tname = Environ("TEMP") + "\" + B11 + ".tmp"

        ' Dir returns the file name when the path exists and an empty string otherwise, so "> """
        ' is the existence test used throughout. Any leftover temp file for this key is removed
        ' before writing.
        If Dir(Tname) > "" Then Kill(Tname)

        ' FreeFile supplies an unused file number. It must stay open until FileClose near the end,
        ' because every PrintLine below writes to it.
        Nr = FreeFile() ' HTML-Quelltext der Datei erzeugen
        FileOpen(Nr, Tname, OpenMode.Output)
        PrintLine(Nr, "<html><head>")

        PrintLine(Nr, "<meta http-equiv=""Content-Language"" content=""de"">")
        PrintLine(Nr, "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">")
        PrintLine(Nr, "<meta name=""GENERATOR"" content=""Stammbaum.exe"">")
        PrintLine(Nr, "<title>Beschreibung für " + HolNam(B11) + "</title>")
        PrintLine(Nr, "</head>")
        PrintLine(Nr, "<body bgcolor=""#FFFFFF"">")
        PrintLine(Nr, "<div align=""center"">")
        ' The banner image links to the overview page 0-Alle.htm, which is expected in the same
        ' Beschreibung folder.
        PrintLine(Nr, "<a href=""0-Alle.htm""><img src=""../../Symbole/dach16x120.png"" border=""0"" width=""120"" height=""16""></a><br>")
        PrintLine(Nr, "<font face=""Arial"" size=""2"">")

        ' Überschrift
        If InStr(Aname, "August") > 0 And HolZei(B11, il) > " " Then
            PrintLine(Nr, "<b><a href=""" + HolZei(B11, il) + """ target=""_blank"">" + HolNam(B11) + "</a></b><br>")
        Else
            PrintLine(Nr, "<b>" + HolNam(B11) + "</b><br>")
        End If

        ' Kästchen für Photo
        PrintLine(Nr, "<table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")
        ' A preview photo for the key switches between two layouts. With a photo, the cell is
        ' top-aligned and shows the dates around the image. Without one, it is middle-aligned and
        ' shows labelled date texts instead.
        If Dir(Aname + "\Personen\Vorschau\" + B11 + "\" + B11 + ".jpg") > "" Then
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""top""><font face=""Arial"" size=""2"">")
            PrintLine(Nr, Datum(B11) + br)
            If HolZei(B11, go) > "" Then PrintLine(Nr, HolZei(B11, go) + br)
            ' The preview image links to the full-size image in Bilder when one exists. Otherwise
            ' it links to the preview itself, so clicking always opens something.
            If Dir(Aname + "\Personen\Bilder\" + B11 + "\" + B11 + ".jpg") > "" Then
                PrintLine(Nr, "<a href=""../Bilder/" + B11 + "/" + B11 + ".jpg"">")
            Else
                PrintLine(Nr, "<a href=""../Vorschau/" + B11 + "/" + B11 + ".jpg"">")
            End If

            PrintLine(Nr, "<img src=""../Vorschau/" + B11 + "/" + B11 + ".jpg"" border=""0"" width=""120"" heigth=""160""></a>")
            Eintrag = HolZei(B11, st)
            ' The date under the photo is formatted from the stored field value, not from the key,
            ' unlike the first date above.
            If Eintrag > "" Then PrintLine(Nr, "<br>" + Datum(HolZei(B11, st)))
            If HolZei(B11, so) > "" Then PrintLine(Nr, br + HolZei(B11, so) + br)
        Else
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            PrintLine(Nr, "Geburtsdatum:<br>" + Datum(B11))
            If HolZei(B11, go) > "" Then PrintLine(Nr, HolZei(B11, go) + br)
            Eintrag = HolZei(B11, st)
            If Eintrag > "" Then PrintLine(Nr, "<br>Sterbedatum:<br>" + Datum(HolZei(B11, st)))
            If HolZei(B11, so) > "" Then PrintLine(Nr, br + HolZei(B11, so) + br)
        End If
        PrintLine(Nr, "</td></font>")

        ' Weitere Angaben
        If HolZei(B11, go) > "" Or HolZei(B11, gn) > "" Or HolZei(B11, td) > "" Or HolZei(B11, vn) > "" Or HolZei(B11, nn) > "" Or HolZei(B11, st) > "" Then
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            If HolZei(B11, go) > "" Then
                ' The document name is the first eight characters of the key plus "0.jpg". For
                ' example, a key "ABCDEFGH12" gives "ABCDEFGH0.jpg"; a key shorter than eight
                ' characters is used whole.
                Eintrag = Strings.Left(B11, 8) + "0.jpg"
                If Dir(Aname + "\Dokumente\Vorschau\" & B11 & "\" & Eintrag) > "" Then
                    PrintLine(Nr, "<a href=""../../Dokumente/Vorschau/" & B11 & "/" & Eintrag & """>")
                    PrintLine(Nr, "Geburtsurkunde: " + Datum(B11) + "</a><br>")
                End If
            End If

            If HolZei(B11, gn) > "" Then
                ' A value containing "/" is printed under the label for several former names. Any
                ' other value is printed as a single birth name.
                If InStr(HolZei(B11, gn), "/") > 0 Then ' Früher geführte Namen
                    PrintLine(Nr, "Früher geführte Namen: " + HolZei(B11, gn) + br)
                Else
                    PrintLine(Nr, "Geburtsname: " + HolZei(B11, gn) + br)
                End If
            End If
            If HolZei(B11, td) > "" Then ' Taufe
                ' The preview document file is named after the field value followed by "0.jpg". If
                ' that file exists, the date becomes a link to it; otherwise it is printed as
                ' plain text.
                Eintrag = HolZei(B11, td) + "0.jpg"
                If Dir(Aname + "\Dokumente\Vorschau\" & B11 & "\" & Eintrag) > "" Then
                    PrintLine(Nr, "<a href=""../../Dokumente/Vorschau/" & B11 & "/" & Eintrag & """>")
                    PrintLine(Nr, "Taufschein: " + Datum(HolZei(B11, td)) + "</a><br>")
                Else
                    PrintLine(Nr, "Getauft am: " + Datum(HolZei(B11, td)) + br)
                End If
            End If

            If HolZei(B11, vn) > "" Then
                PrintLine(Nr, "Alle Vornamen: " + HolZei(B11, vn) + br)
            End If

            If HolZei(B11, nn) > "" Then
                PrintLine(Nr, "Nachmalig geführter Name: " + HolZei(B11, nn) + br)
            End If

            If HolZei(B11, st) > "" Then ' Sterbeurkunde
                ' Unlike the block above, nothing is printed for this field when its document
                ' preview is missing.
                Eintrag = HolZei(B11, st) + "0.jpg"
                If Dir(Aname + "\Dokumente\Vorschau\" & B11 & "\" & Eintrag) > "" Then
                    PrintLine(Nr, "<a href=""../../Dokumente/Vorschau/" & B11 & "/" & Eintrag & """>")
                    PrintLine(Nr, "Sterbeurkunde: " + Datum(HolZei(B11, st)) + "</a>")
                End If
            End If
            PrintLine(Nr, "</font></td>")
        End If

        ' Angaben zur Person, die zu anderen Personen angelegt sind
        If HolZei(B11, va) > "" Then ' Vater
            Eintrag = HolZei(B11, va)
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            ' A value containing a space is treated as free text rather than a key. It gets no
            ' link and no photo lookup by name, and is printed exactly as stored.
            If InStr(Eintrag, " ") = 0 Then
                PrintLine(Nr, "<a href=""../Beschreibung/" + Eintrag + ".htm"">")
            End If
            PrintLine(Nr, "Vater<br>")
            If Dir(Aname + "\Personen\Vorschau\" & Eintrag & "\" & Eintrag & ".jpg") > "" Then
                PrintLine(Nr, "<img src=""../Vorschau/" + Eintrag + "/" + Eintrag + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
            End If
            If InStr(Eintrag, " ") > 0 Then
                PrintLine(Nr, Eintrag + "</font></td>")
            Else
                PrintLine(Nr, HolNam(Eintrag) + "</a></font></td>")
            End If
        End If

        ' Unlike the Vater and Mutter cells, the adoptive and foster parent cells have no space
        ' check, so their value is always linked as a key.
        If HolZei(B11, av) > "" Then ' Adoptiv-Vater
            Eintrag = HolZei(B11, av)
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            PrintLine(Nr, "<a href=""../Beschreibung/" + Eintrag + ".htm"">")
            PrintLine(Nr, "Adoptiv-Vater<br>")
            If Dir(Aname + "\Personen\Vorschau\" & Eintrag & "\" & Eintrag & ".jpg") > "" Then
                PrintLine(Nr, "<img src=""../Vorschau/" + Eintrag + "/" + Eintrag + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
            End If
            PrintLine(Nr, HolNam(Eintrag) + "</a></font></td>")
        End If

        If HolZei(B11, pv) > "" Then ' Pflegevater
            Eintrag = HolZei(B11, pv)
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            PrintLine(Nr, "<a href=""../Beschreibung/" + Eintrag + ".htm"">")
            PrintLine(Nr, "Pflegevater<br>")
            If Dir(Aname + "\Personen\Vorschau\" & Eintrag & "\" & Eintrag & ".jpg") > "" Then
                PrintLine(Nr, "<img src=""../Vorschau/" + Eintrag + "/" + Eintrag + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
            End If
            PrintLine(Nr, HolNam(Eintrag) + "</a></font></td>")
        End If

        If HolZei(B11, mu) > "" Then ' Mutter
            Eintrag = HolZei(B11, mu)
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            If InStr(Eintrag, " ") = 0 Then
                PrintLine(Nr, "<a href=""../Beschreibung/" + Eintrag + ".htm"">")
            End If
            PrintLine(Nr, "Mutter<br>")
            If Dir(Aname + "\Personen\Vorschau\" & Eintrag & "\" & Eintrag & ".jpg") > "" Then
                PrintLine(Nr, "<img src=""../Vorschau/" + Eintrag + "/" + Eintrag + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
            End If
            If InStr(Eintrag, " ") > 0 Then
                PrintLine(Nr, Eintrag + "</font></td>")
            Else
                PrintLine(Nr, HolNam(Eintrag) + "</a></font></td>")
            End If
        End If

        If HolZei(B11, am) > "" Then ' Adoptiv-Mutter
            Eintrag = HolZei(B11, am)
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            PrintLine(Nr, "<a href=""../Beschreibung/" + Eintrag + ".htm"">")
            PrintLine(Nr, "Adoptiv-Mutter<br>")
            If Dir(Aname + "\Personen\Vorschau\" & Eintrag & "\" & Eintrag & ".jpg") > "" Then
                PrintLine(Nr, "<img src=""../Vorschau/" + Eintrag + "/" + Eintrag + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
            End If
            PrintLine(Nr, HolNam(Eintrag) + "</a></font></td>")
        End If

        If HolZei(B11, pm) > "" Then ' Pflegemutter
            Eintrag = HolZei(B11, pm)
            PrintLine(Nr, "<td width=""180"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            PrintLine(Nr, "<a href=""../Beschreibung/" + Eintrag + ".htm"">")
            PrintLine(Nr, "Pflegemutter<br>")
            If Dir(Aname + "\Personen\Vorschau\" & Eintrag & "\" & Eintrag & ".jpg") > "" Then
                PrintLine(Nr, "<img src=""../Vorschau/" + Eintrag + "/" + Eintrag + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
            End If
            PrintLine(Nr, HolNam(Eintrag) + "</a></font></td>")
        End If
        ' This closes the single table row that holds the photo, detail and parent cells.
        PrintLine(Nr, "</tr></table>")
        PrintLine(Nr, "</div><div align=""center""><font face=""Arial"" size=""2"">")

        ' Weitere Angaben
        Sebild = False
        If HolZei(B11, se) > "" Then ' Schuleinführung mit Einschulungsbild
            ' Bname is a class field reused here as a scratch path. The picture file is named
            ' after the field value plus "0.jpg" inside the person's preview folder.
            Bname = Aname & "\Personen\Vorschau\" + B11 + "\" + HolZei(B11, se) + "0.jpg"
            If Dir(Bname) > "" Then
                ' As with the portrait, the preview links to the full-size copy in Bilder when
                ' present, and to itself otherwise.
                If Dir(Aname & "\Personen\Bilder\" + B11 + "\" + HolZei(B11, se) + "0.jpg") > "" Then
                    PrintLine(Nr, "<a href=""../Bilder/" + B11 + "/" + HolZei(B11, se) + "0.jpg"">")
                Else
                    PrintLine(Nr, "<a href=""../Vorschau/" + B11 + "/" + HolZei(B11, se) + "0.jpg"">")
                End If
                PrintLine(Nr, "<img src=""../Vorschau/" + B11 + "/" + HolZei(B11, se) + "0.jpg"" border=""0"" width=""160"" heigth=""120""></a>")
                Sebild = True
            End If

            ' A scanned document with the same file name under Dokumente\Doku also turns the date
            ' text into a link.
            Bname = Aname & "\Dokumente\Doku\" + B11 + "\" + HolZei(B11, se) + "0.jpg"
            If Dir(Bname) > "" Then
                PrintLine(Nr, "<a href=""../../Dokumente/Doku/" + B11 + "/" + HolZei(B11, se) + "0.jpg"">")
                Sebild = True
            End If
            If Sebild Then
                PrintLine(Nr, "Schuleinführung am " + Datum(HolZei(B11, se)) + "</a>")
            Else
                PrintLine(Nr, "Schuleinführung am " + Datum(HolZei(B11, se)))
            End If
        End If

        If HolZei(B11, be) > "" Then ' Besondere Angaben
            PrintLine(Nr, "<br>Weitere Angaben: ")
            PrintLine(Nr, HolZei(B11, be) + br)
        End If
        If HolZei(B11, mi) > "" Then ' Militärdienst
            PrintLine(Nr, " Militärdienst: ")
            PrintLine(Nr, HolZei(B11, mi) + br)
        End If
        PrintLine(Nr, "</font></div><div align=""center""><font face=""Arial"" size=""2"">")

        ' Andere Objekte zur Personen suchen und einfügen
        If anz(B11, gi) > 0 Then ' Geschwister
            PrintLine(Nr, "<br><b>Geschwister</b><br>")
            PrintLine(Nr, "<table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")
            Anzahl = HolMul(B11, gi)
            ' CInt rounds the quotient to a whole percentage. For example, 3 entries give 100/3 =
            ' 33.33, so 33% per cell, and 6 entries give 16.67, so 17% per cell.
            Z = CInt(100 / Anzahl)
            For M = 1 To Anzahl
                PrintLine(Nr, "<td width=""" & Z & "%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
                ' Siblings get a link only when their own description page already exists.
                ' Adoptive and foster siblings below are linked unconditionally.
                If Dir(Aname + "\Personen\Beschreibung\" + Multi(M) + ".htm") > "" Then
                    PrintLine(Nr, "<a href=""../Beschreibung/" + Multi(M) + ".htm"">")
                End If
                If Dir(Aname + "\Personen\Vorschau\" & Multi(M) + "\" & Multi(M) + ".jpg") > "" Then
                    PrintLine(Nr, "<img src=""../Vorschau/" + Multi(M) & "\" + Multi(M) + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
                End If
                PrintLine(Nr, HolNam(Multi(M)) + "</a></font></td>")
            Next M
            PrintLine(Nr, "</tr></table>")
        End If

        If anz(B11, ag) > 0 Then ' Adoptiv-Geschwister
            PrintLine(Nr, "<font face=""Arial"" size=""2""><b>Adoptiv-Geschwister</b><br>")
            PrintLine(Nr, "<table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")
            Anzahl = HolMul(B11, ag)
            Z = CInt(100 / Anzahl)
            For M = 1 To Anzahl
                PrintLine(Nr, "<td width=""" & Z & "%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
                PrintLine(Nr, "<a href=""../Beschreibung/" + Multi(M) + ".htm"">")
                If Dir(Aname + "\Personen\Vorschau\" & Multi(M) + "\" & Multi(M) + ".jpg") > "" Then
                    PrintLine(Nr, "<img src=""../Vorschau/" + Multi(M) & "\" + Multi(M) + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
                End If
                PrintLine(Nr, HolNam(Multi(M)) + "</a></font></td>")
            Next M
            PrintLine(Nr, "</tr></table>")
        End If

        If anz(B11, pg) > 0 Then ' Pflege-Geschwister
            PrintLine(Nr, "<font face=""Arial"" size=""2""><b>Pflege-Geschwister</b><br>")
            PrintLine(Nr, "<table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")
            Anzahl = HolMul(B11, pg)
            Z = CInt(100 / Anzahl)
            For M = 1 To Anzahl
                PrintLine(Nr, "<td width=""" & Z & "%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
                PrintLine(Nr, "<a href=""../Beschreibung/" + Multi(M) + ".htm"">")
                If Dir(Aname + "\Personen\Vorschau\" & Multi(M) + "\" & Multi(M) + ".jpg") > "" Then
                    PrintLine(Nr, "<img src=""../Vorschau/" + Multi(M) & "\" + Multi(M) + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
                End If
                PrintLine(Nr, HolNam(Multi(M)) + "</a></font></td>")
            Next M
            PrintLine(Nr, "</tr></table>")
        End If

        ' Partnerschaften parallel in 3 Spalten einordnen, um Datum der Partnerschaft zuordnen zu können
        partmax = HolMul(B11, pi) ' Partner von A
        If partmax > 0 Then
            PrintLine(Nr, "<font face=""Arial"" size=""2""><br>")
            PrintLine(Nr, "&nbsp;&nbsp;&nbsp;<br>")
            PrintLine(Nr, "<b>Partner</b><br>")
            PrintLine(Nr, "<table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")

            ' ReDim creates rows 0 to partmax and columns 0 to 2, and row 0 stays unused. Column 0
            ' holds the partner key, column 1 the partnership value and column 2 its formatted
            ' date.
            ReDim PartLst(partmax, 2)
            For M = 1 To partmax
                ' The partner keys are copied out before the next HolMul call, because Multi is
                ' read again afterwards for the partnership entries.
                PartLst(M, 0) = Multi(M) ' Partner-Namen in Spalte 0 eintragen
            Next M

            hdmax = HolMul(B11, hd) ' Partnerschaft vorhanden?
            For M = 1 To hdmax
                ' The partnership entries are paired with partners by position only when both
                ' counts match. For example, 2 partners and 2 entries put entry 1 beside partner 1
                ' and entry 2 beside partner 2. With differing counts, columns 1 and 2 stay empty.
                If hdmax = partmax Then
                    PartLst(M, 1) = Multi(M) ' Partnerschaft in Spalte 1 und 2 eintragen
                    PartLst(M, 2) = Datum(PartLst(M, 1))
                End If
                If hdmax = 0 Then
                    PartLst(M, 1) = "0"
                    PartLst(M, 2) = Datum(PartLst(M, 1))
                End If
            Next M
            ' The same even-width calculation as for the other tables, now based on the number of
            ' partners.
            Z = CInt(100 / partmax)
            For Z1 = 1 To partmax
                PrintLine(Nr, "<td width=""" & Z & "%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
                If Dir(Aname & "\Personen\Beschreibung\" + PartLst(Z1, 0) + ".htm") > "" Then
                    PrintLine(Nr, "<a href=""../Beschreibung/" + PartLst(Z1, 0) + ".htm"">")
                End If
                ' A date text containing "0.0.0" prints only the partner's name. Any other text,
                ' including an empty column, is printed in front of the name.
                If InStr(PartLst(Z1, 2), "0.0.0") > 0 Then ' Partnern ohne Partnerschaft
                    PrintLine(Nr, HolNam(PartLst(Z1, 0)) + "<br>")
                End If
                If InStr(PartLst(Z1, 2), "0.0.0") = 0 Then
                    PrintLine(Nr, PartLst(Z1, 2) + " " + HolNam(PartLst(Z1, 0)) + "<br>")
                End If

                ' A scanned partnership document in the partner's Doku folder, named after column
                ' 1 plus "0.jpg", is shown larger at 240 pixels wide. Only when it is missing does
                ' the partner's portrait preview appear.
                If Dir(Aname + "\Dokumente\Doku\" + PartLst(Z1, 0) + "\" + PartLst(Z1, 1) + "0.jpg") > "" Then
                    PrintLine(Nr, "<img src=""../../Dokumente/Doku/" + PartLst(Z1, 0) + "/" + PartLst(Z1, 1) + "0.jpg"" border=""0"" width=""240"" heigth=""180""><br></a></td>")
                Else
                    If Dir(Aname + "\Personen\Vorschau\" & PartLst(Z1, 0) + "\" & PartLst(Z1, 0) + ".jpg") > "" Then
                        PrintLine(Nr, "<img src=""../Vorschau/" + PartLst(Z1, 0) & "/" & PartLst(Z1, 0) & ".jpg"" border=""0"" width=""120"" heigth=""160"">")
                    End If
                End If
                PrintLine(Nr, "</a></td>")
            Next Z1
            PrintLine(Nr, "</tr></table>")
        End If


        ' Children follow the same table pattern as siblings, including the link shown only when a
        ' description page exists.
        If anz(B11, ki) > 0 Then ' Kinder
            PrintLine(Nr, "<font face=""Arial"" size=""2""><b>Kinder</b><br><table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")
            Anzahl = HolMul(B11, ki)
            Z = CInt(100 / Anzahl)
            For M = 1 To Anzahl
                PrintLine(Nr, "<td width=""" & Z & "%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
                If Dir(Aname + "\Personen\Beschreibung\" + Multi(M) + ".htm") > "" Then
                    PrintLine(Nr, "<a href=""../Beschreibung/" + Multi(M) + ".htm"">")
                End If
                If Dir(Aname & "\Personen\Vorschau\" & Multi(M) + "\" & Multi(M) + ".jpg") > "" Then
                    PrintLine(Nr, "<img src=""../Vorschau/" + Multi(M) & "\" + Multi(M) + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
                End If
                PrintLine(Nr, HolNam(Multi(M)) + "</a></font></td>")
            Next M
            PrintLine(Nr, "</tr></table>")
        End If

        ' Adoptive and foster children are always linked, without checking that the target page
        ' exists.
        If anz(B11, ak) > 0 Then ' Adoptivkinder
            PrintLine(Nr, "<font face=""Arial"" size=""2""><b>Adoptivkinder</b><br><table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")
            Anzahl = HolMul(B11, ak)
            Z = CInt(100 / Anzahl)
            For M = 1 To Anzahl
                PrintLine(Nr, "<td width=""" & Z & "%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
                PrintLine(Nr, "<a href=""../Beschreibung/" + Multi(M) + ".htm"">")
                If Dir(Aname & "\Personen\Vorschau\" & Multi(M) + "\" & Multi(M) + ".jpg") > "" Then
                    PrintLine(Nr, "<img src=""../Vorschau/" + Multi(M) & "\" + Multi(M) + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
                End If
                PrintLine(Nr, HolNam(Multi(M)) + "</a></font></td>")
            Next M
            PrintLine(Nr, "</tr></table>")
        End If

        If anz(B11, pk) > 0 Then ' Pflegekinder
            PrintLine(Nr, "<font face=""Arial"" size=""2""><b>Pflegekinder</b><br><table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")
            Anzahl = HolMul(B11, pk)
            Z = CInt(100 / Anzahl)
            For M = 1 To Anzahl
                PrintLine(Nr, "<td width=""" & Z & "%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
                PrintLine(Nr, "<a href=""../Beschreibung/" + Multi(M) + ".htm"">")
                If Dir(Aname & "\Personen\Vorschau\" & Multi(M) + "\" & Multi(M) + ".jpg") > "" Then
                    PrintLine(Nr, "<img src=""../Vorschau/" + Multi(M) & "\" + Multi(M) + ".jpg"" border=""0"" width=""120"" heigth=""160""><br>")
                End If
                PrintLine(Nr, HolNam(Multi(M)) + "</a></font></td>")
            Next M
            PrintLine(Nr, "</tr></table>")
        End If

        ' The closing link table appears only when a family tree page exists for this key. The
        ' documents link inside it is added only when that person's collection page exists.
        If Dir(Aname + "\Personen\Stammbaum\" + B11 + ".htm") > "" Then
            PrintLine(Nr, "<font face=""Arial"" size=""2""><b>&nbsp;</b><br><table border=""1"" cellspacing=""2"" cellpadding=""2""><tr>")
            PrintLine(Nr, "<td width=""50%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
            PrintLine(Nr, "Zum <a href=""../Stammbaum/" + B11 + ".htm""><b>Stammbaum</a></b>")
            If Dir(Aname + "\Dokumente\Sammlung\" + B11 + ".htm") > "" Then
                PrintLine(Nr, "<br>oder zu <a href=""../../Dokumente/Sammlung/" + B11 + ".htm""><b>Dokumenten</a></b><br>")
            End If
            PrintLine(Nr, "von " + HolNam(B11) + "</a></font></td>")
            ' The second cell, linking to the family-wide Ahnentafel page, is added only when that
            ' file exists in the Personen folder.
            If Dir(Aname + "\Personen\Ahnentafel.htm") > "" Then
                PrintLine(Nr, "<td width=""50%"" align=""center"" valign=""middle""><font face=""Arial"" size=""2"">")
                PrintLine(Nr, "<a href=""../Ahnentafel.htm"">Ahnentafel der ganzen Sippe</a></font></td>")
                PrintLine(Nr, "</tr></table>")
            End If
            PrintLine(Nr, "</tr></table>")
        End If
        PrintLine(Nr, "</font></div></body></html>")
        ' The file is closed before NeuAlt receives its path, so all lines written above are on
        ' disk by then.
        FileClose(Nr)
        ' NeuAlt receives the target path and the finished temp file, and its result is stored in
        ' the class field Erg1, not returned.
        Erg1 = NeuAlt(Fname, Tname)
        Return PersName
    End Function
#End Region


End Class
