' Finds family-tree folders on the local drives, lets the user choose one, then lists the trees
' inside it and loads the chosen tree's data and symbol images. Form1_Load collects ready drives
' into DrFeld and matching top-level folders into StoFeld, using ListBox1 and ListBox2 as scratch
' lists before clearing them. Clicking ListBox1 fixes the main folder, fills StbLst from its
' "Stamm*" subfolders and swaps ListBox1 for ListBox4. Clicking ListBox4 then loads that tree and
' fills SZei. Datum, HolZei, HolNam and the two text-box filters read NamLst and DatLst, whose
' cell NamLst(0, 0) serves as the last row index; counters and scratch strings are shared form
' fields, so each handler relies on what the earlier ones left behind.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox3 As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents ListBox4 As System.Windows.Forms.ListBox

    ''' <summary>
    ''' drmax and stomax hold the last valid row index of DrFeld and StoFeld, starting at -1 for
    ''' none; stmax is the last row of StbLst, szmax counts the symbol prefixes found, and i is a
    ''' loop counter shared across methods.
    ''' </summary>
    Public i, stoz, drmax, n, stomax, stmax, szmax As Integer
    Public DatLst() As String
    Public NamLst(,) As String
    Public st As String
    Public arcis, disc As Boolean
    ''' <summary>
    ''' DrFeld rows are drive root and drive type; StoFeld rows are drive root, full folder path and
    ''' drive type; StbLst rows are tree folder, data file path and display name; SZei rows are
    ''' image file name and two two-character fields cut from that name.
    ''' </summary>
    Public DrFeld(,) As String
    Public StoFeld(,) As String
    Public StbLst(,) As String
    Public SZei(,) As String
    Public Aname, ExePfad, Hname, Lname, Sname As String
    Public Erg1, Erg2, Erg3, Erg4, Meldg, NL As String

    Public Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Drives() As System.IO.DriveInfo
        Dim Drv As System.IO.DriveInfo
        Dim Drvname As String

        NL = vbCrLf
        ' Each key has the form ";name=", which HolZei searches for inside a DatLst record; the
        ' year bounds span year 1 to the current year.
        va = ";va=" : mu = ";mu=" : pi = ";pi=" : gi = ";gi=" : il = ";il=" : go = ";go=" : so = ";so="
        st = ";st=" : gn = ";gn=" : td = ";td=" : vn = ";vn=" : nn = ";nn=" : av = ";av=" : pv = ";pv="
        am = ";am=" : pm = ";pm=" : se = ";se=" : be = ";be=" : mi = ";mi=" : ag = ";ag=" : pg = ";pg="
        ki = ";ki=" : ak = ";ak=" : pk = ";pk=" : hd = ";hd=" : br = "<br>"
        jahrunt = 1 : jahrobe = Now.Year
        arcis = False : disc = False
        ListBox4.Visible = False
        ListBox4.Enabled = False


        ' Both lists serve here as temporary buffers that are filled in step, so the same index
        ' refers to the same drive in each.
        If ListBox1.Items.Count > 0 Then ListBox1.Items.Clear()
        If ListBox2.Items.Count > 0 Then ListBox2.Items.Clear()

        ' drmax is raised once per accepted drive, so after the loop it equals the number of
        ' drives minus one.
        drmax = -1
        Drives = System.IO.DriveInfo.GetDrives()
        For Each Drv In Drives
            If Not Drv.Name = "A:\" _
            And Not Drv.Name = "B:\" _
            And Drv.IsReady Then
                ' Network drives are left out, along with floppy drive letters and volumes labelled
                ' "Recover".
                If Not Drv.DriveType = DriveType.Network Then
                    If Not Drv.VolumeLabel = "Recover" Then
                        drmax = drmax + 1
                        ListBox1.Items.Add(Drv.Name)
                        ListBox2.Items.Add(Drv.DriveType.ToString())
                    End If
                End If
            End If
        Next
        ' Copying back by index only works because ListBox1 and ListBox2 received exactly one item
        ' each per accepted drive.
        ReDim DrFeld(drmax, 1)
        For i = 0 To drmax
            DrFeld(i, 0) = ListBox1.Items(i).ToString()
            DrFeld(i, 1) = ListBox2.Items(i).ToString()
        Next

        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        Meldg = ""
        ' CurDir returns the process's current directory; when it is one of the two fixed folders,
        ' Meldg becomes non-empty and selects the fixed-folder branch below instead of scanning
        ' every drive.
        ExePfad = CurDir()
        If ExePfad = "D:\40Vorlagen\VisualBasic8\Stammbaum\Stammbaum\bin\Debug" _
        Or ExePfad = "D:\27Homepage\Ahnentafeln" Then
            Meldg = "Auswahl erfolgt aus D:\27Homepage\Ahnentafel\Stammbaum-Name1-Name2*"
        End If
        If Meldg = "" Then
            stomax = -1
            For i = 0 To drmax
                ' Only the top level of each drive root is searched, for folder names that contain
                ' "Stammbaum".
                Dim ordnerListe = My.Computer.FileSystem.GetDirectories(DrFeld(i, 0), FileIO.SearchOption.SearchTopLevelOnly, "*Stammbaum*")
                For Each Drvname In ordnerListe
                    stomax += 1
                    ListBox1.Items.Add(Drvname)
                    ListBox2.Items.Add(DrFeld(i, 1))
                Next
            Next
            ReDim StoFeld(stomax, 2)
            For i = 0 To stomax
                ' The first three characters give the drive root, for example "C:\".
                StoFeld(i, 0) = Strings.Left(ListBox1.Items(i).ToString(), 3)
                StoFeld(i, 1) = ListBox1.Items(i).ToString()
                StoFeld(i, 2) = ListBox2.Items(i).ToString()
            Next
        Else
            stomax = -1
            ' Two identical Dir passes are made: the first counts entries to size StoFeld, the
            ' second fills it. Both skip "Stammbaum.exe" in the same way, so the fill index ends
            ' exactly at stomax. For entries Stammbaum-A, Stammbaum.exe and Stammbaum-B, stomax
            ' becomes 1 and rows 0 and 1 are filled.
            Erg1 = Dir("D:\27Homepage\Ahnentafeln\Stammbaum*", FileAttribute.Directory)
            While Erg1 > ""
                If Not Erg1 = "Stammbaum.exe" Then stomax = stomax + 1
                Erg1 = Dir()
            End While
            ReDim StoFeld(stomax, 2)
            For i = 0 To stomax
                ' In this branch every folder is treated as lying on the D drive with drive type
                ' Fixed.
                StoFeld(i, 0) = "D:\" : StoFeld(i, 2) = "Fixed"
            Next
            i = -1
            Erg1 = Dir("D:\27Homepage\Ahnentafeln\Stammbaum*", FileAttribute.Directory)
            While Erg1 > ""
                If Not Erg1 = "Stammbaum.exe" Then i = i + 1 : StoFeld(i, 1) = "D:\27Homepage\Ahnentafeln\" & Erg1
                Erg1 = Dir()
            End While
            For i = 0 To stomax
                ListBox1.Items.Add(StoFeld(i, 1))
            Next
        End If
        ' ListBox2 is emptied here so the name filters can use it later.
        ListBox2.Items.Clear()
        ' With one folder or none there is no prompt; Listbox1_Click handles those counts on its
        ' own.
        If ListBox1.Items.Count > 1 Then Label1.Text = "Haupt-Ordner aus obiger Liste wählen."
        If ListBox1.Items.Count > 1 Then Label1.Refresh()
        ' stoz of -1 means no main folder has been chosen yet.
        stoz = -1

        Me.Show()
    End Sub

    ''' <summary>
    ''' Turns an eight-digit YYYYMMDD string into D.M.YYYY. For example, "19530407" gives D4 "1953",
    ''' D3 "04" and D2 "07", and the result is "7.4.1953". A month of "00" gives the year alone and
    ''' "13" gives the year followed by " ?". A nine-character input is cut to its first eight
    ''' characters, four characters are returned unchanged, and any other length gives "".
    ''' </summary>
    Function Datum(ByVal D1 As String) As String
        Dim D2, D3, D4 As String
        Dim D5 As String
        Dim Leng As Integer

        D2 = "" : D3 = "" : If Len(D1) = 9 Then D1 = Strings.Left(D1, 8)
        Leng = Len(D1)
        D5 = ""
        Select Case Leng
            Case 8
                D2 = D1
                D4 = Strings.Left(D2, 4)
                D2 = Strings.Right(D2, 4)
                D3 = Strings.Left(D2, 2)
                D2 = Strings.Right(D2, 2)
                Select Case D3
                    Case "00" : D5 = D4
                    Case "13" : D5 = D4 & " ?"
                    Case Else
                        ' Only one leading zero is removed, so "07" becomes "7" while "10" stays
                        ' "10".
                        If InStr(D2, "0") = 1 Then D2 = Strings.Right(D2, 1)
                        If InStr(D3, "0") = 1 Then D3 = Strings.Right(D3, 1)
                        D5 = D2 & "." & D3 & "." & D4
                End Select
            Case 4
                D5 = D1
            Case 1
                D5 = ""
        End Select
        Datum = D5
    End Function

    ''' <summary>
    ''' Finds the DatLst record whose NamLst key matches S4, then returns the text after the marker
    ''' vn4 up to the next ";". If the key or the marker is not found, the result is "".
    ''' </summary>
    Function HolZei(ByVal S4 As String, ByVal vn4 As String) As String
        Dim Davor, Erg As String

        Erg = "" : Davor = ""
        For i As Integer = 1 To NamLst(0, 0)
            If S4 = NamLst(i, 0) Then Davor = DatLst(i) : Exit For
        Next

        ' The marker must start after position 10, so a marker missing from the record (position
        ' 0) or lying near its start gives an empty result.
        If InStr(Davor, vn4) > 10 Then
            ' The marker is four characters long and InStr counts from 1, so subtracting position
            ' + 3 keeps what follows the marker. For "123456789012;st=1950;x" (length 22, marker
            ' at 13), Right(…, 6) gives "1950;x", which is then cut to "1950".
            Davor = Strings.Right(Davor, Len(Davor) - InStr(Davor, vn4) - 3)
            If InStr(Davor, ";") > 0 _
            Then Davor = Strings.Left(Davor, InStr(Davor, ";") - 1)
            Erg = Davor
            ' A four-digit year is padded to eight characters, so Datum sees month "00" and shows
            ' the year alone.
            If vn4 = ";st=" And Len(Erg) = 4 Then Erg = Erg & "0000"
        End If
        HolZei = Erg

    End Function

    ''' <summary>
    ''' Returns the display name in column 2 for key H1. An unknown non-empty key is returned
    ''' unchanged, and the two fixed codes below always give "".
    ''' </summary>
    Function HolNam(ByVal H1 As String) As String
        Dim Nm1 As String
        Nm1 = "" : For i As Integer = 1 To NamLst(0, 0)
            If H1 = NamLst(i, 0) Then Nm1 = NamLst(i, 2) : Exit For
        Next
        If Nm1 = "" And Not H1 = "" Then Nm1 = H1
        If Nm1 = "200000001" Or Nm1 = "200000002" Then Nm1 = ""
        HolNam = Nm1

    End Function

    ''' <summary>
    ''' Any text that begins at or after "a" in lower case filters the names; empty text, or text
    ''' beginning with a digit or punctuation, shows the whole list.
    ''' </summary>
    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        ' The box stays disabled while ListBox2 is rebuilt and is enabled again at the end.
        TextBox1.Enabled = False
        If Len(TextBox1.Text) > 0 And LCase(TextBox1.Text) >= "a" Then
            Erg1 = LCase(TextBox1.Text)
            ListBox2.Items.Clear()
            For i As Integer = 1 To NamLst(0, 0)
                ' InStr = 1 is a prefix test: a row matches when column 1, 2 or 3 starts with the
                ' typed text, and its column 2 is shown. The full list shows column 1 instead.
                If InStr(LCase(NamLst(i, 1)), Erg1) = 1 _
                Or InStr(LCase(NamLst(i, 2)), Erg1) = 1 _
                Or InStr(LCase(NamLst(i, 3)), Erg1) = 1 _
                    Then ListBox2.Items.Add(NamLst(i, 2))
            Next

        Else
            ListBox2.Items.Clear()
            For i As Integer = 1 To NamLst(0, 0)
                ListBox2.Items.Add(NamLst(i, 1))
            Next
        End If
        ListBox1.Enabled = True
        TextBox1.Enabled = True
        TextBox1.Focus()

    End Sub

    ''' <summary>
    ''' Works like TextBox1_TextChanged but fills ListBox3 and re-enables ListBox2.
    ''' </summary>
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged

        TextBox2.Enabled = False
        If Len(TextBox2.Text) > 0 And LCase(TextBox2.Text) >= "a" Then
            Erg1 = LCase(TextBox2.Text)
            ListBox3.Items.Clear()
            For i As Integer = 1 To NamLst(0, 0)
                If InStr(LCase(NamLst(i, 1)), Erg1) = 1 _
                Or InStr(LCase(NamLst(i, 2)), Erg1) = 1 _
                Or InStr(LCase(NamLst(i, 3)), Erg1) = 1 _
                    Then ListBox3.Items.Add(NamLst(i, 2))
            Next

        Else
            ListBox3.Items.Clear()
            For i As Integer = 1 To NamLst(0, 0)
                ListBox3.Items.Add(NamLst(i, 1))
            Next
        End If
        ListBox2.Enabled = True
        TextBox2.Enabled = True
        TextBox2.Focus()

    End Sub

    Private Sub Listbox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.Click

        ' With no folders the user is told and the application ends. With one folder it is taken
        ' without a selection. Otherwise the selected row is used, and nothing happens while no
        ' row is selected.
        Select Case ListBox1.Items.Count
            Case 0
                MsgBox("Auf dem PC wurden keine Stammbaumordner gefunden!" & NL _
                       & "Kopieren Sie solche von Datenträgern oder schließen sie externe Datenträger an.!")
                End
                stoz = -1
            Case 1
                stoz = 0
                ' StoFeld rows match ListBox1 rows because Form1_Load added both in the same
                ' order.
                Aname = StoFeld(0, 1)
            Case Else
                Label1.Text = "Links einen Ordner anklicken."
                stoz = ListBox1.SelectedIndex
                If stoz > -1 Then Aname = StoFeld(stoz, 1)
        End Select

        If stoz > -1 Then
            ListBox1.Items.Clear()
            ' Dir with the Directory attribute confirms that the folder exists; a CD-ROM source
            ' sets disc, which changes how the data files are chosen below.
            Erg1 = Dir(Aname, FileAttribute.Directory)
            If Erg1 > "" Then
                arcis = True
                If StoFeld(stoz, 2) = "CDRom" Then disc = True
            End If

            If arcis = False Then
                Label1.Text = "Verzeichnis " & Aname & " wurde nicht gefunden!"
                End
            Else
                ' The first Dir result is not counted, because each loop pass fetches the next
                ' name before testing it. Names containing "Stammbaum" are excluded, so stmax
                ' serves as a zero-based last index for the fill below.
                Meldg = Dir(Aname & "\Stamm*", FileAttribute.Directory)
                stmax = 0
                While Meldg > ""
                    Meldg = Dir()
                    If Meldg > "" And InStr(Meldg, "Stammbaum") = 0 Then stmax = stmax + 1
                End While

                ReDim StbLst(stmax, 2)
                ' The second pass fills column 0 with full subfolder paths in Dir order, using the
                ' same exclusion.
                Meldg = Dir(Aname & "\Stamm*.*", FileAttribute.Directory) : n = -1
                If Meldg > "" And InStr(Meldg, "Stammbaum") = 0 Then n = n + 1 : StbLst(n, 0) = Aname & "\" & Meldg
                While Meldg > ""
                    Meldg = Dir()
                    If Meldg > "" And InStr(Meldg, "Stammbaum") = 0 Then n = n + 1 : StbLst(n, 0) = Aname & "\" & Meldg
                End While

                For i As Integer = 0 To stmax
                    ' Normally the first .txt file in the Daten subfolder is taken; on a CD-ROM
                    ' the loop keeps the last match instead. Four characters are cut off for
                    ' ".txt" to form the display name.
                    Meldg = Dir(StbLst(i, 0) & "\Daten\*.txt", FileAttribute.Normal)
                    If Meldg > "" Then
                        If Not disc Then
                            StbLst(i, 1) = StbLst(i, 0) & "\Daten\" & Meldg
                            StbLst(i, 2) = Strings.Left(Meldg, Len(Meldg) - 4)
                        Else
                            Erg1 = Meldg
                            While Erg1 > ""
                                Erg1 = Dir()
                                If Erg1 > "" Then Meldg = Erg1
                            End While
                            StbLst(i, 1) = StbLst(i, 0) & "\Daten\" & Meldg
                            StbLst(i, 2) = Strings.Left(Meldg, Len(Meldg) - 4)
                        End If
                    End If
                Next
                ' ListBox4 takes the place of ListBox1 and from now on lists the trees by display
                ' name.
                ListBox1.Enabled = False : ListBox1.Visible = False
                ListBox4.Enabled = True : ListBox4.Visible = True
                ListBox4.Items.Clear()
                If Not disc Then
                    For i As Integer = 0 To stmax
                        If Len(StbLst(i, 2)) > 0 Then ListBox4.Items.Add(StbLst(i, 2))
                    Next
                Else
                    ' On a disc whose first display name contains "August", the trees are listed
                    ' in reverse order.
                    If InStr(StbLst(0, 2), "August") > 0 Then
                        For i As Integer = stmax To 0 Step -1
                            If Len(StbLst(i, 2)) > 0 Then ListBox4.Items.Add(StbLst(i, 2))
                        Next
                    Else
                        For i As Integer = 0 To stmax
                            If Len(StbLst(i, 2)) > 0 Then ListBox4.Items.Add(StbLst(i, 2))
                        Next
                    End If
                End If
            End If
            ' Lname holds the drive root of the main folder and Hname the path of its help page.
            Lname = Strings.Left(Aname, 3)
            Hname = Aname & "\Hilfe\Hilfe.htm"
            Label1.Text = "Stammbaum aus obiger Liste wählen"
            TextBox1.Enabled = False : TextBox1.Visible = False
            Button8.Visible = False : Button9.Visible = False
            Button6.Text = "Datenblatt"
            Button10.Text = "Familienalbum" : Button10.Visible = False
            ButtonsOn(False)
            Button8.Visible = False : Button9.Visible = False
            PictureBox4.Visible = False : PictureBox5.Visible = False
        End If
    End Sub

    Private Sub Listbox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox4.Click
        If ListBox4.SelectedIndex < 0 Then Exit Sub
        Meldg = ListBox4.Items(ListBox4.SelectedIndex).ToString()
        ' The row is found by its display name; Aname is switched to the tree folder and Sname to
        ' its data file, which holdat then reads.
        For i As Integer = 0 To stmax
            If Meldg = StbLst(i, 2) Then Aname = StbLst(i, 0) : Sname = StbLst(i, 1) : Exit For
        Next
        n = holdat(Sname)
        ' SZei has one row per two-digit prefix 00 to 97, and only the first file Dir returns for
        ' each prefix is kept.
        ReDim SZei(97, 2)
        szmax = 0
        For I As Integer = 0 To 97
            Erg1 = "" : If I < 10 Then Erg1 = Erg1 & "0"
            Erg1 = Erg1 & I
            Erg2 = Dir(Aname & "\Zeichen\" & Erg1 & "????.png", FileAttribute.Normal)
            If Erg2 > "" Then
                SZei(I, 0) = Erg2
                ' The last eight characters are the four digits plus ".png". For "071203.png",
                ' column 1 gets "12" and column 2 gets "03".
                Erg3 = Strings.Right(Erg2, 8)
                SZei(I, 1) = Strings.Left(Erg3, 2)
                Erg4 = Strings.Left(Erg3, 4)
                SZei(I, 2) = Strings.Right(Erg4, 2)
                ' szmax counts the prefixes that were found, not the highest row used.
                szmax = szmax + 1
            End If
        Next

        PictureBox1.Visible = False : PictureBox2.Visible = False
        Button6.Visible = True : ListBox1.Visible = True
        ButtonsOn(True)
        TextBox1.Visible = True : TextBox1.Enabled = True : TextBox1.Focus()
    End Sub

End Class
