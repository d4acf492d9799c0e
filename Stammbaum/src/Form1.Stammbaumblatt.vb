' Builds an HTML ancestor sheet for one person ID. Stammb writes the page line by line to a
' temporary file, then passes that file and the target path under Aname\Personen\Stammbaum to
' NeuAlt. The ancestor data comes from the shared AhnLst1 array, read one generation at a time.
' Each generation fills the shared Inter array and becomes its own 1024-pixel-wide table row. Cell
' layout depends on the generation number gx: photo cells up to 4, narrow coloured cells for 5 to
' 7, and one bracketed name list beyond that. HolNam supplies every displayed name and the return
' value.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Stammbaumblatt erstellen
    Public Function Stammb(ByVal ST1 As String) As String
        Dim hd As Integer
        Dim g As Integer
        Stammb = ""
        ' The target page is named after the ID; Aname is the data root shared with the rest of
        ' the form.
        Fname = Aname + "\Personen\Stammbaum\" + ST1 + ".htm"
        ' The page is first built in the user's TEMP folder, under the same base name with a .tmp
        ' extension.
        Tname = Environ("TEMP") + "\" + ST1 + ".tmp"
        If Dir(Tname) > "" Then Kill(Tname)
        hd = FreeFile()
        FileOpen(hd, Tname, OpenMode.Output)
        '<html><head>'
        PrintLine(hd, "<html><head>")
        '<meta http-equiv="Content-Language" content="de">'
        PrintLine(hd, "<meta http-equiv=""Content-Language"" content=""de"">")
        '<meta http-equiv="Content-Type" content="text/html; charset=windows-1252">'
        PrintLine(hd, "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">")
        '<meta name="GENERATOR" content="Stammbaum.exe">'
        PrintLine(hd, "<meta name=""GENERATOR"" content=""Stammbaum.exe"">")
        '<title></title></head>'
        PrintLine(hd, "<title>Stammbaumblatt " + HolNam(ST1) + "</title>")
        PrintLine(hd, "</head>")
        '<body bgcolor="#FFFFFF">'
        PrintLine(hd, "<body bgcolor=""#FFFFFF"">")
        PrintLine(hd, "<div align=""center"">")
        PrintLine(hd, "<a href=""0-Alle.htm""><img src=""../../Symbole/dach16x120.png"" border=""0"" width=""120"" height=""16""></a><br>")
        PrintLine(hd, "<font face=""Arial"" size=""2"">")
        g = 0
        ' AhnLst1 stores generations back to back: row g holds the generation number in column 0
        ' and starts a block of 2^gx rows whose column 1 holds the IDs. ahn1max is the last row
        ' index.
        Do While g <= ahn1max
            gx = AhnLst1(g, 0)
            ' Inter is sized to exactly this generation's slot count. For example, gx = 3 gives
            ' indices 0 to 7, filled from rows g to g+7, so AhnLst1 must reach that far.
            ReDim Inter(2 ^ gx - 1)
            For i As Integer = 0 To 2 ^ gx - 1
                Inter(i) = AhnLst1(g + i, 1)
            Next
            PrintLine(hd, "<table border=""1"" width=""1024"" cellPadding=""0"" cellspacing = ""0""><tr>")
            ' From generation 8 on the cells would be too narrow, so all names go into one
            ' full-width cell as a bracketed list.
            If gx > 7 Then PrintLine(hd, "<td valign=""top"" align=""center"" width=""1024"" border=""1""><font face=""Arial"" size=""2"">")
            ' Cell width for generations 0 to 4 is 1024 split evenly, minus one pixel. For
            ' example, gx = 3 gives 1024 / 8 - 1 = 127; the later cases use fixed widths instead.
            Dim tb As Integer = 1024 / (2 ^ gx) - 1
            For f As Integer = 0 To (2 ^ gx) - 1
                Select Case gx
                    Case 0, 1, 2, 3, 4
                        PrintLine(hd, "<td valign=""top"" align=""center"" width=""" & tb & """>")
                        PrintLine(hd, "<font face=""Arial"" size=""2"">")
                        ' Empty IDs and IDs whose name comes back as "? ?" count as unknown and
                        ' get only the blank placeholder image in the Else branch.
                        If Inter(f) > "" And (HolNam(Inter(f)) <> "? ?") Then
                            ' IDs starting with 20000000 get a "<!a" tag, which browsers do not
                            ' parse as a link, so these entries show without a working link.
                            If Strings.Left(Inter(f), 8) = "20000000" Then
                                PrintLine(hd, "<!a href=""" + Inter(f) + ".htm"">")
                            Else
                                ' The root person (gx = 0) links to its description page, since
                                ' its own sheet is the current page; ancestors link to their own
                                ' sheets in this folder.
                                If gx = 0 Then
                                    PrintLine(hd, "<a href=""../Beschreibung/" + Inter(f) + ".htm"">")
                                Else
                                    PrintLine(hd, "<a href=""" + Inter(f) + ".htm"">")
                                End If
                            End If
                            ' The photo is embedded only if the JPEG exists on disk. The page
                            ' refers to it relatively, via ../Vorschau from the Stammbaum folder.
                            If Dir(Aname + "\Personen\Vorschau\" + Inter(f) + "\" + Inter(f) + ".jpg") > "" Then
                                PrintLine(hd, "<img src=""../Vorschau/" + Inter(f) + "/" + Inter(f) + ".jpg"" border=""0"" width=""60"" height=""80"">")
                            End If
                            PrintLine(hd, "</a><br>")
                            If Strings.Left(Inter(f), 8) = "20000000" Then
                                PrintLine(hd, "<!a href=""../Beschreibung/" + Inter(f) + ".htm"">" + HolNam(Inter(f)) + "</a></font></td>")
                            Else
                                If gx = 0 Then
                                    PrintLine(hd, "<a href=""../Beschreibung/" + Inter(f) + ".htm"">Person </a></font>")
                                End If
                                PrintLine(hd, "<a href=""../Beschreibung/" + Inter(f) + ".htm"">" + HolNam(Inter(f)) + "</a>")
                                ' ahn1max = 0 means the list holds only the root person, so a note
                                ' that no ancestors are recorded is appended.
                                If ahn1max = 0 And f = 0 Then
                                    PrintLine(hd, "<br>Es sind keine Ahnen notiert.</font></td>")
                                Else
                                    PrintLine(hd, "</font></td>")
                                End If
                            End If
                        Else
                            PrintLine(hd, "<img src=""../Vorschau/000000000/000000000.png"" border=""0"" width=""60"" height=""80"">")
                            PrintLine(hd, "</font></td>")
                        End If
                    ' Generations 5 to 7 use fixed cell widths of 31, 15 and 7, roughly 1024
                    ' divided by 32, 64 and 128. VerTex receives 1, 2 and 4 respectively.
                    Case 5
                        If Strings.Left(Inter(f), 8) = "20000000" Then
                            PrintLine(hd, "<td valign=""middle"" align=""center"" width=""31"">")
                            PrintLine(hd, "<img src=""../Vorschau/000000000/16x120bk.png"" border=""0"" width=""30"" height=""60"">")
                        Else
                            ' The background colour follows the ID's last character: an odd digit
                            ' gives #ddddff and an even digit #ffdddd, so an ID ending in 7 is
                            ' blue-tinted. An empty ID or a non-digit last character makes CInt
                            ' throw.
                            If CInt(Strings.Right(Inter(f), 1)) Mod 2 = 1 Then
                                PrintLine(hd, "<td valign=""middle"" align=""center"" width=""31"" bgcolor=""#ddddff"">")
                            Else
                                PrintLine(hd, "<td valign=""middle"" align=""center"" width=""31"" bgcolor=""#ffdddd"">")
                            End If
                            PrintLine(hd, "<a href=""" + Inter(f) + ".htm"">")
                            PrintLine(hd, VerTex(HolNam(Inter(f)), 1))
                            PrintLine(hd, "</a>")
                        End If
                        PrintLine(hd, "</td>")
                    Case 6
                        If Strings.Left(Inter(f), 8) = "20000000" Then
                            PrintLine(hd, "<td valign=""middle"" align=""center"" width=""15"">")
                            PrintLine(hd, "<img src=""../Vorschau/000000000/16x120bk.png"" border=""0"" width=""14"" height=""60"">")
                        Else
                            If CInt(Strings.Right(Inter(f), 1)) Mod 2 = 1 Then
                                PrintLine(hd, "<td valign=""middle"" align=""center"" width=""15"" bgcolor=""#ddddff"">")
                            Else
                                PrintLine(hd, "<td valign=""middle"" align=""center"" width=""15"" bgcolor=""#ffdddd"">")
                            End If
                            PrintLine(hd, "<a href=""" + Inter(f) + ".htm"">")
                            PrintLine(hd, VerTex(HolNam(Inter(f)), 2))
                            PrintLine(hd, "</a>")
                        End If
                        PrintLine(hd, "</font></td>")
                    Case 7
                        If Strings.Left(Inter(f), 8) = "20000000" Then
                            PrintLine(hd, "<td valign=""middle"" align=""center"" width=""7"">")
                            PrintLine(hd, "<img src=""../Vorschau/000000000/16x120bk.png"" border=""0"" width=""6"" height=""60"">")
                        Else
                            If CInt(Strings.Right(Inter(f), 1)) Mod 2 = 1 Then
                                PrintLine(hd, "<td valign=""middle"" align=""center"" width=""7"" bgcolor=""#ddddff"">")
                            Else
                                PrintLine(hd, "<td valign=""middle"" align=""center"" width=""7"" bgcolor=""#ffdddd"">")
                            End If
                            PrintLine(hd, "<a href=""" + Inter(f) + ".htm"">")
                            PrintLine(hd, VerTex(HolNam(Inter(f)), 4))
                            PrintLine(hd, "</a>")
                        End If
                        PrintLine(hd, "</td>")
                    ' From generation 8 on, each known ancestor is appended as a bracketed link
                    ' inside the single full-width cell; unknown ones are skipped entirely.
                    Case Else
                        If Inter(f) > "" And (HolNam(Inter(f)) <> "? ?") Then
                            PrintLine(hd, "[<a href=""../Beschreibung/" + Inter(f) + ".htm"">" + HolNam(Inter(f)) + "</a>]")
                        End If
                End Select
            Next
            If gx > 7 Then PrintLine(hd, "</font></td>")
            PrintLine(hd, "</tr></table>")
            ' Moves g past this generation's block of 2^gx rows, so g takes the values 0, 1, 3, 7
            ' for generations 0, 1, 2, 3.
            g = g + 2 ^ gx
        Loop
        PrintLine(hd, "</font></div></body></html>")
        ' The temp file is closed before NeuAlt receives it.
        FileClose(hd)
        ' This method never writes Fname itself; the finished temp file and the target path go to
        ' NeuAlt, and its result is kept in the shared Erg1.
        Erg1 = NeuAlt(Fname, Tname)
        ' The caller gets the person's display name, not the file path.
        Stammb = HolNam(ST1)
    End Function    'Stammb
End Class
