' Handles the album and document buttons of the main form. Every handler here calls
' ButtonsOn(False) first and ButtonsOn(True) last. The handlers share the form fields Person1 (the
' selected person's key), Aname (the base folder), disc, Fname, Lname and i. The name table NamLst
' keeps its row count in NamLst(0, 0), with rows 1 to that count holding the key in column 0, the
' display name in column 1 and a document count as text in column 4. Pages are opened by starting
' the Windows Explorer with the file path in quotes.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '+++++++++ START Albumfunktionen +++++++++
#Region " Button 6 "
    ''' <summary>
    ''' Brings Form3 forward and restores it to normal size, whether or not it was already open.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ButtonsOn(False)
        Form3.Show()
        Form3.BringToFront()
        Form3.Activate()
        Form3.WindowState = FormWindowState.Normal
        ButtonsOn(True)
    End Sub
#End Region
    '+++++++++ ENDE Albumfunktionen +++++++++
    '+++++++++ START Dokumentenfunktionen +++++++++
#Region " Button 7 "
    ''' <summary>
    ''' Swaps the picture boxes for the name list and search box. The list is cleared before
    ''' refilling so repeated clicks do not add duplicates.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ButtonsOn(False)
        ListBox3.Visible = True
        TextBox2.Visible = True
        PictureBox4.Visible = False
        PictureBox5.Visible = False
        Dim j As Integer
        ListBox3.Items.Clear()
        ' If NamLst(0, 0) is 0, the loop does not run and the list stays empty.
        For j = 1 To NamLst(0, 0)
            ListBox3.Items.Add(NamLst(j, 1))
        Next
        TextBox2.Visible = True
        TextBox2.Focus()
        ButtonsOn(True)
    End Sub
#End Region
#Region " Button 8 "
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ButtonsOn(False)
        ' i is a shared field, so it is reset here. If no row matches Person1, or the match has an
        ' empty column 4, i stays 0 and the code falls back to DokKat.
        i = 0
        Dim j As Integer
        For j = 1 To NamLst(0, 0)
            If NamLst(j, 0) = Person1 Then
                ' Column 4 is text and is converted to a number on assignment, so "3" gives i = 3.
                ' The loop stops at the first matching key even when its count is empty.
                If NamLst(j, 4) > "" Then
                    i = NamLst(j, 4)
                End If
                Exit For
            End If
        Next
        'Testroutine für Person mit Dokument in Sammlung (nicht über Ereignis!)
        If i > 0 Then
            Button8.Enabled = True
            Button8.Visible = True
            If i = 1 Then
                ' With i = 3, the else branch produces "... hat 3 Dokumente, diese anzeigen?".
                Button8.Text = HolNam(Person1) & " hat ein Dokument, dieses anzeigen?"
            Else
                Button8.Text = HolNam(Person1) & " hat " & i & " Dokumente, " & _
                                "diese anzeigen?"
            End If
            ' Whichever way the count was found, the same collection page, Sammlung\<Person1>.htm,
            ' is opened.
            Fname = Aname & "\Dokumente\Sammlung\" & _
                    Person1 & ".htm"
            If Dir(Fname, vbNormal) > "" Then
                Shell(Environ("SystemRoot") & "\explorer.exe /e," & Chr(34) & _
                      Fname & Chr(34), AppWinStyle.MaximizedFocus)
            Else
                MsgBox("Fehler: Die Datei " & Chr(34) & Fname & _
                       Chr(34) & " wurde nicht gefunden.")
            End If
        Else 'Testroutine für Person mit Dokument im Ereignis
            ' DokKat supplies the count when the name table has none for this person.
            i = DokKat(Person1)
            If i > 0 Then
                Button8.Enabled = True
                Button8.Visible = True
                If i = 1 Then
                    Button8.Text = HolNam(Person1) & " hat ein Dokument, dieses anzeigen?"
                Else
                    Button8.Text = HolNam(Person1) & " hat " & i & _
                                   " Dokumente, diese anzeigen?"
                End If
                Fname = Aname & "\Dokumente\Sammlung\" & _
                        Person1 & ".htm"
                If Dir(Fname, vbNormal) > "" Then
                    Shell(Environ("SystemRoot") & "\explorer.exe /e," & Chr(34) & _
                          Fname & Chr(34), AppWinStyle.MaximizedFocus)
                Else
                    MsgBox("Fehler: Die Datei " & Chr(34) & Fname & _
                           Chr(34) & " wurde nicht gefunden.")
                End If
            Else
                'Keine Dokumente vorhanden
                Button8.Text = HolNam(Person1) & " hat keine verfügbaren Dokumente!"
                ' With no documents, the button stays visible but is disabled, and its text says
                ' why.
                Button8.Enabled = False
            End If
        End If
        ButtonsOn(True)
    End Sub
#End Region
#Region " Button 9 "
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ButtonsOn(False)
        Fname = Aname & "\Dokumente\Doku"
        Lname = Aname & "\Dokumente\Sammlung"
        If Dir(Fname, vbDirectory) > "" Then
            ' And does not short-circuit, so the second Dir call runs even when disc is set. The
            ' folder is only created outside disc mode.
            If Not disc And Dir(Lname, vbDirectory) = "" Then
                MkDir(Lname)
            End If
            ' AktDok is given the source folder Doku and the target folder Sammlung, and its
            ' result is kept in Erg2.
            Erg2 = AktDok(Fname, Lname)
        Else
            MsgBox("Das Verzeichnis " & Fname & " fehlt!" & NL & _
                   "Keine Dokumente vorhanden!")
        End If
        ButtonsOn(True)
    End Sub
#End Region
#Region " Button 10 "
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ButtonsOn(False)
        ' Without a selected person, only the prompt is shown.
        If Person1 > "" Then
            If Not disc Then
                Form2.Show()
                Form2.BringToFront()
                Form2.Activate()
                Form2.WindowState = FormWindowState.Normal
            Else
                ' In disc mode, no form is opened. Instead, the person's fixed album page
                ' <Person1>-00.htm is looked for, and the button text is updated to match.
                Fname = Aname & "\Alben\" & Person1 & "-00.htm"
                If Dir(Fname, vbNormal) > " " Then
                    Button10.Text = "Familienalbum " & HolNam(Person1) & " öffnen"
                    Shell(Environ("SystemRoot") & "\explorer.exe /e," & Chr(34) & _
                          Fname & Chr(34), AppWinStyle.MaximizedFocus)
                Else
                    Button10.Text = HolNam(Person1) & " hat kein Familienalbum"
                End If
            End If
        Else
            MsgBox("Bitte eine Bezugsperson auswählen")
        End If
        ButtonsOn(True)
    End Sub
#End Region
    '+++++++++ ENDE Dokumentenfunktionen +++++++++
End Class
