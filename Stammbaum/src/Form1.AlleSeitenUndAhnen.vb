' Builds two HTML index pages of all listed persons, one in the Stammbaum folder and one in the
' Beschreibung folder, and opens them with explorer.exe. Both button handlers walk NamLst from
' entry 1 and write a twelve-column table of preview images and names into a file under TEMP. For
' each person they call a per-person routine, and on the Stammbaum run HolAhn1 fills AhnLst1
' first. HolAhn1 and HolAhn2 store ancestors in AhnLst0 as a binary heap, with the father at 2*i+1
' and the mother at 2*i+2, one generation at a time, then copy the used part into AhnLst1 or
' AhnLst2. gx, gxmax and AhnLst0 are shared scratch state that each call resets.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Generation being expanded in HolAhn1 or HolAhn2; after the loop it holds the last generation
    ''' processed.
    ''' </summary>
    Public gx As Integer
    ''' <summary>
    ''' Generation bound estimated from the birth year; it sets the size of AhnLst0.
    ''' </summary>
    Public gxmax As Integer
    ''' <summary>
    ''' Scratch heap: column 0 holds the generation number as text, column 1 holds an id or the
    ''' marker "1" or "2"; it is shrunk to 2x2 after every build.
    ''' </summary>
    Public AhnLst0(,) As String

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim dt, m As String
        Dim y As Integer

        ' Seeded with the first id only so the loop's length test passes on entry; if that id is
        ' not nine characters long, no cell is written and n stays 0.
        Person2 = NamLst(1, 0)
        PictureBox2.Visible = False
        Label2.Visible = False
        Label3.Visible = False

        m = Aname & "\Personen\Stammbaum\0-Alle.htm"

        ' When disc is True the page is not rebuilt, and only the existing file at m is opened.
        If Not disc Then
            'Prüfen, ob temporäres Directory vorhanden, falls nicht, ist es eine Netzwerkverfügung und nicht löschen
            dt = Environ("TEMP") & "\0-Alle.htm"
            If Dir(dt, FileAttribute.Normal) > "" Then Kill(dt)

            y = FreeFile()
            FileOpen(y, dt, OpenMode.Output)
            PrintLine(y, "<html><head>")
            PrintLine(y, "<meta http-equiv=""Content-Language"" content=""de"">")
            PrintLine(y, "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">")
            PrintLine(y, "<meta name=""GENERATOR"" content=""Stammbaum.exe"">")
            PrintLine(y, "<title>Personenliste der Stammbäume</title>")
            PrintLine(y, "</head>")
            PrintLine(y, "<body bgcolor=""#FFFFFF"">")
            PrintLine(y, "<div align=""center"">")
            PrintLine(y, "<a href=""../../../start.htm""><img src=""../../../symb/dach16x120.png"" border=""0"" width=""120"" height=""16""></a><br>")
            PrintLine(y, "<font face=""Arial"" size=""2"">")
            PrintLine(y, "<table border=""1"" cellPadding=""1"" cellspacing = ""1""><tr>")

            n = 0
            ' NamLst(0, 0) holds the entry count, and rows 1 onward hold an id in column 0 and
            ' display text in column 2. The loop ends at the count or right after reading an id
            ' whose length is not nine; that entry gets no cell but is still counted in n, which
            ' is printed below.
            Do While Len(Person2) = 9 And n < CInt(NamLst(0, 0))
                n = n + 1
                Person2 = NamLst(n, 0)
                If Len(Person2) = 9 Then

                    If Dir(Aname & "\Personen\Vorschau\" & Person2 & "\" & Person2 & ".jpg", FileAttribute.Normal) > "" Then
                        ' The id's last character must be a digit or CInt throws; even digits show
                        ' the preview in PictureBox2, odd ones in PictureBox1, so the form shows
                        ' the latest previews while the page is written.
                        i = CInt(Strings.Right(Person2, 1)) Mod 2
                        Select Case i
                            Case 0
                                PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\" & Person2 & "\" & Person2 & ".jpg", "\", "/"))
                                PictureBox2.Visible = True
                                PictureBox2.Refresh()
                            Case 1
                                PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\" & Person2 & "\" & Person2 & ".jpg", "\", "/"))
                                PictureBox1.Visible = True
                                PictureBox1.Refresh()
                        End Select
                        ' Cells with a preview are top-aligned and hold a 54x72 thumbnail linked
                        ' to the person's page; cells without one are middle-aligned and hold only
                        ' the linked name.
                        PrintLine(y, "<td width=""8%"" align=""center"" valign=""top""><font face=""Arial"" size=""1"">")
                        PrintLine(y, "<a href=""" & Person2 & ".htm"">")
                        PrintLine(y, "<img src=""../Vorschau/" & Person2 & "/" & Person2 & ".jpg" & """ border=""0"" width=""54"" height=""72"" alt=""Bild von " & HolNam(Person2) & """><br>")
                    Else
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                        PrintLine(y, "<td width=""8%"" align=""center"" valign=""middle""><font face=""Arial"" size=""1"">")
                        PrintLine(y, "<a href=""" & Person2 & ".htm"">")
                    End If

                    PrintLine(y, NamLst(n, 2))
                    PrintLine(y, "</a></td></font>")

                    ' A new row starts after every twelfth person (n = 12, 24, ...), which matches
                    ' the 8% cell width.
                    If n Mod 12 = 0 Then
                        PrintLine(y, "</tr><tr>")
                    End If

                    ' Fills AhnLst1 and ahn1max for Person2 right before Stammb(Person2) is
                    ' called.
                    i = HolAhn1(Person2)

                    Erg1 = Stammb(Person2)

                End If
            Loop

            ' When n is a multiple of 12, the row closed here is the empty one opened after the
            ' last cell.
            PrintLine(y, "</tr></table>")
            PrintLine(y, "<font face=""Arial"" size=""2""><br><br>")
            PrintLine(y, "Wähle einen der <b>" & n & " Stammbäume</b> durch Klick auf ein Bild oder den Namen!")
            PrintLine(y, "</font></div></html>")

            FileClose(y)

            ' The page is written completely under TEMP and only then passed together with the
            ' target path m to NeuAlt.
            Erg1 = NeuAlt(m, dt)
        End If
        PictureBox1.Visible = False
        PictureBox2.Visible = False

        ' Opening happens whether or not the page was rebuilt; a missing file produces a German
        ' error box instead.
        If Dir(m, FileAttribute.Normal) > "" Then
            Shell(Environ("SystemRoot") & "\explorer.exe /e,""" & m & """", AppWinStyle.MaximizedFocus)
        Else
            MsgBox("Fehler: Die Datei """ & m & """ wurde nicht gefunden.")
        End If

    End Sub

    ''' <summary>
    ''' Same flow as Button3, but it writes the Beschreibung index and calls Beschr per person
    ''' without building an ancestor heap; ButtonsOn(False) and ButtonsOn(True) bracket the work,
    ''' and the latter runs before the page is opened.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim dt, m As String
        Dim y As Integer

        ButtonsOn(False)

        Person2 = NamLst(1, 0)
        PictureBox2.Visible = False

        Label2.Visible = False
        Label3.Visible = False
        m = Aname & "\Personen\Beschreibung\0-Alle.htm"

        If Not disc Then
            'Prüfen, ob temporäres Directory vorhanden, falls nicht, ist es eine Netzwerkverfügung und nicht löschen
            dt = Environ("TEMP") & "\0-Alle.htm"
            If Dir(dt, FileAttribute.Normal) > "" Then Kill(dt)

            y = FreeFile()
            FileOpen(y, dt, OpenMode.Output)
            PrintLine(y, "<html><head>")
            PrintLine(y, "<meta http-equiv=""Content-Language"" content=""de"">")
            PrintLine(y, "<meta http-equiv=""Content-Type"" content=""text/html; charset=windows-1252"">")
            PrintLine(y, "<meta name=""GENERATOR"" content=""Stammbaum.exe"">")
            PrintLine(y, "<title>Personenliste der Beschreibungen</title>")
            PrintLine(y, "</head>")
            PrintLine(y, "<body bgcolor=""#FFFFFF"">")
            PrintLine(y, "<div align=""center"">")
            PrintLine(y, "<a href=""../../../start.htm""><img src=""../../../symb/dach16x120.png"" border=""0"" width=""120"" height=""16""></a><br>")
            PrintLine(y, "<font face=""Arial"" size=""2"">")
            PrintLine(y, "<table border=""1"" cellPadding=""1"" cellspacing = ""1""><tr>")

            n = 0
            ' Same stop rule as the Stammbaum loop: count reached, or an id of another length read
            ' and counted in n.
            Do While Len(Person2) = 9 And n < CInt(NamLst(0, 0))
                n = n + 1
                Person2 = NamLst(n, 0)
                If Len(Person2) = 9 Then

                    If Dir(Aname & "\Personen\Vorschau\" & Person2 & "\" & Person2 & ".jpg", FileAttribute.Normal) > "" Then
                        i = CInt(Strings.Right(Person2, 1)) Mod 2
                        Select Case i
                            Case 0
                                PictureBox2.Load(Replace(Aname & "\Personen\Vorschau\" & Person2 & "\" & Person2 & ".jpg", "\", "/"))
                                PictureBox2.Visible = True
                                PictureBox2.Refresh()
                            Case 1
                                PictureBox1.Load(Replace(Aname & "\Personen\Vorschau\" & Person2 & "\" & Person2 & ".jpg", "\", "/"))
                                PictureBox1.Visible = True
                                PictureBox1.Refresh()
                        End Select
                        PrintLine(y, "<td width=""8%"" align=""center"" valign=""top""><font face=""Arial"" size=""1"">")
                        PrintLine(y, "<a href=""" & Person2 & ".htm"">")
                        ' Unlike the Stammbaum index, the thumbnail here carries no alt text with
                        ' the name.
                        PrintLine(y, "<img src=""../Vorschau/" & Person2 & "/" & Person2 & ".jpg""" & " border=""0"" width=""54"" height=""72""><br>")
                    Else
                        PictureBox1.Visible = False
                        PictureBox2.Visible = False
                        PrintLine(y, "<td width=""8%"" align=""center"" valign=""middle""><font face=""Arial"" size=""1"">")
                        PrintLine(y, "<a href=""" & Person2 & ".htm"">")
                    End If

                    PrintLine(y, NamLst(n, 2))
                    PrintLine(y, "</a></td></font>")

                    If n Mod 12 = 0 Then
                        PrintLine(y, "</tr><tr>")
                    End If

                    Erg1 = Beschr(Person2)

                End If
            Loop

            PrintLine(y, "</tr></table><br>")
            PrintLine(y, "<font face=""Arial"" size=""2""><br><br>")
            PrintLine(y, "Wähle eine der <b>" & n & " Beschreibungen</b> durch Klick auf ein Bild oder einen Namen!")
            PrintLine(y, "</font></div></html>")

            FileClose(y)


            Erg1 = NeuAlt(m, dt)
        End If

        PictureBox1.Visible = False
        PictureBox2.Visible = False

        ButtonsOn(True)

        If Dir(m, FileAttribute.Normal) > "" Then
            Shell(Environ("SystemRoot") & "\explorer.exe /e,""" & m & """", AppWinStyle.MaximizedFocus)
        Else
            MsgBox("Fehler: Die Datei """ & m & """ wurde nicht gefunden.")
        End If

    End Sub

    ''' <summary>
    ''' Opens the file named by Hname with explorer.exe, without the /e switch the two index buttons
    ''' pass.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ButtonsOn(False)
        If Dir(Hname, FileAttribute.Normal) > "" Then
            Shell(Environ("SystemRoot") & "\explorer.exe """ & Hname & """", AppWinStyle.MaximizedFocus)
        Else
            MsgBox("Fehler: Die Datei """ & Hname & """ wurde nicht gefunden.")
        End If
        ButtonsOn(True)
    End Sub

    ''' <summary>
    ''' Builds the ancestor heap for id HA1 and returns the number of slots copied to AhnLst1, which
    ''' is ahn1max + 1. The first four characters must be a numeric year. Generation g occupies
    ''' indexes 2^g-1 to 2^(g+1)-2, so slot i has its father at 2*i+1 and its mother at 2*i+2.
    ''' </summary>
    Public Function HolAhn1(ByVal HA1 As String) As Integer
        Dim iv, ig, ig2, ip, jahr As Integer
        Dim vater, mutter As String

        iv = 0

        jahr = CInt(Strings.Left(HA1, 4))
        ' Allows about one generation per 20 years since jahrmin, plus two; CInt rounds halves to
        ' even. Example: jahr 1950 and jahrmin 1850 give 100 / 20 = 5 and gxmax 7, so AhnLst0 gets
        ' rows 0 to 256. Children of generation gx land at most at 2^(gx+2)-2, which fits for gx
        ' up to gxmax-1.
        gxmax = 2 + CInt((jahr - jahrmin) / 20)
        ReDim AhnLst0(2 ^ (gxmax + 1), 1)
        AhnLst0(0, 0) = "0"
        AhnLst0(0, 1) = HA1

        gx = 0
        ahnis = 1

        ' Each pass handles generation gx and ends the build when no slot in it holds a
        ' nine-character id or when no parent was found for any slot.
        Do While ahnis > 0

            ip = 0

            For ig = 2 ^ gx - 1 To 2 ^ (gx + 1) - 2
                If Len(AhnLst0(ig, 1)) = 9 Then ip = 1
            Next

            If ip > 0 Then

                ip = 0

                ' Every slot of the generation is expanded, markers included, and each one adds 1
                ' to iv. Children first get the markers "1" (father side) and "2" (mother side)
                ' with generation gx+1, and any HolZei result of exactly nine characters
                ' overwrites them.
                For ig = 2 ^ gx - 1 To 2 ^ (gx + 1) - 2
                    iv = iv + 1
                    AhnLst0(2 * ig + 1, 0) = gx + 1     'Generation in den Ahnenlisten
                    AhnLst0(2 * ig + 2, 0) = gx + 1     'Generation in den Ahnenlisten
                    AhnLst0(2 * ig + 1, 1) = "1"
                    AhnLst0(2 * ig + 2, 1) = "2"


                    vater = HolZei(AhnLst0(ig, 1), va)      'Vater holen
                    If Len(vater) = 9 Then
                        AhnLst0(2 * ig + 1, 1) = vater
                        ip = 1
                    End If

                    mutter = HolZei(AhnLst0(ig, 1), mu)     'Mutter holen
                    If Len(mutter) = 9 Then
                        AhnLst0(2 * ig + 2, 1) = mutter
                        ip = 1
                    End If
                Next
            End If

            ' Example, parents known but no grandparents: pass gx=0 expands slot 0 (iv=1), finds
            ' the parents and moves gx to 1; pass gx=1 expands slots 1 and 2 (iv=3), finds nothing
            ' and ends with only markers in slots 3 to 6.
            If ip > 0 Then
                gx = gx + 1
            Else
                ahnis = 0
            End If

        Loop

        'Ahnenliste umpacken
        ahn1max = iv - 1

        ' Only slots 0 to iv-1 are copied, which are the generations that were expanded; in the
        ' example above that is the person and both parents (ahn1max = 2). If HA1 is not nine
        ' characters long, iv stays 0 and no row is copied.
        ReDim AhnLst1(ahn1max, 1)
        For ig2 = 0 To ahn1max
            AhnLst1(ig2, 0) = AhnLst0(ig2, 0)  'Generation
            ' Markers become the nine-character ids 200000001 and 200000002, so every copied slot
            ' holds a nine-character value.
            Select Case AhnLst0(ig2, 1)
                Case "1"
                    AhnLst1(ig2, 1) = "200000001"
                Case "2"
                    AhnLst1(ig2, 1) = "200000002"
                Case Else
                    AhnLst1(ig2, 1) = AhnLst0(ig2, 1)
            End Select
        Next ig2

        ' Releases the large heap once it is copied, so its 2^(gxmax+1)+1 rows are not kept
        ' between calls.
        ReDim AhnLst0(1, 1)

        HolAhn1 = iv

    End Function

    ''' <summary>
    ''' Same build as HolAhn1 for HA2, but the result goes to AhnLst2 and ahn2max, which is reset to
    ''' 0 first; it shares AhnLst0, gx and gxmax, so the last of the two calls leaves its values
    ''' there.
    ''' </summary>
    Public Function HolAhn2(ByVal HA2 As String) As Integer
        Dim iv, ig, ig2, ip, jahr As Integer
        Dim vater, mutter As String

        ahn2max = 0

        iv = 0

        jahr = CInt(Strings.Left(HA2, 4))
        gxmax = 2 + CInt((jahr - jahrmin) / 20)
        ReDim AhnLst0(2 ^ (gxmax + 1), 1)
        AhnLst0(0, 0) = "0"
        AhnLst0(0, 1) = HA2

        gx = 0
        ahnis = 1

        Do While ahnis > 0

            ip = 0

            For ig = 2 ^ gx - 1 To 2 ^ (gx + 1) - 2
                If Len(AhnLst0(ig, 1)) = 9 Then ip = 1
            Next

            If ip > 0 Then

                ip = 0

                For ig = 2 ^ gx - 1 To 2 ^ (gx + 1) - 2
                    iv = iv + 1
                    AhnLst0(2 * ig + 1, 0) = gx + 1     'Generation in den Ahnenlisten
                    AhnLst0(2 * ig + 2, 0) = gx + 1     'Generation in den Ahnenlisten
                    AhnLst0(2 * ig + 1, 1) = "1"
                    AhnLst0(2 * ig + 2, 1) = "2"


                    vater = HolZei(AhnLst0(ig, 1), va)      'Vater holen
                    If Len(vater) = 9 Then
                        AhnLst0(2 * ig + 1, 1) = vater
                        ip = 1
                    End If

                    mutter = HolZei(AhnLst0(ig, 1), mu)     'Mutter holen
                    If Len(mutter) = 9 Then
                        AhnLst0(2 * ig + 2, 1) = mutter
                        ip = 1
                    End If
                Next
            End If

            If ip > 0 Then
                gx = gx + 1
            Else
                ahnis = 0
            End If

        Loop

        'Ahnenliste umpacken
        ahn2max = iv - 1

        ' Same copy rule as in HolAhn1: slots 0 to iv-1, with the markers mapped to 200000001 and
        ' 200000002.
        ReDim AhnLst2(ahn2max, 1)
        For ig2 = 0 To ahn2max
            AhnLst2(ig2, 0) = AhnLst0(ig2, 0)  'Generation
            Select Case AhnLst0(ig2, 1)
                Case "1"
                    AhnLst2(ig2, 1) = "200000001"
                Case "2"
                    AhnLst2(ig2, 1) = "200000002"
                Case Else
                    AhnLst2(ig2, 1) = AhnLst0(ig2, 1)
            End Select
        Next ig2

        ReDim AhnLst0(1, 1)

        HolAhn2 = iv

    End Function

End Class
