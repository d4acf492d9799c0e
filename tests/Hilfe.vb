<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shared helpers: calling the forms' private handlers, reading their controls, writing test
''' data, and a recording explorer.exe in place of the one that SystemRoot names.
''' </summary>
Public Module Hilfe

    Public Function Ruf(ByVal ziel As Object, ByVal name As String, ByVal ParamArray werte() As Object) As Object
        Dim m As MethodInfo = ziel.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        Try
            Return m.Invoke(ziel, werte)
        Catch ex As TargetInvocationException
            Throw New Exception(name & ": " & ex.InnerException.Message, ex.InnerException)
        End Try
    End Function

    ''' <summary>Runs an event handler such as "Listbox1_Click" the way its event would.</summary>
    Public Sub Klick(ByVal ziel As Object, ByVal name As String)
        Ruf(ziel, name, Nothing, EventArgs.Empty)
    End Sub

    Public Function Element(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        Return DirectCast(f.Controls(name), T)
    End Function

    Public Function Eintraege(ByVal lb As ListBox) As String()
        Return lb.Items.Cast(Of Object)().Select(Function(x) x.ToString()).ToArray()
    End Function

    Public Sub Waehle(ByVal lb As ListBox, ByVal text As String)
        Dim k As Integer = lb.Items.IndexOf(text)
        Assert.True(k >= 0, text & " fehlt in " & lb.Name)
        lb.SelectedIndex = k
    End Sub

    ''' <summary>How often teil stands in text.</summary>
    Public Function Anzahl(ByVal text As String, ByVal teil As String) As Integer
        Return (text.Length - text.Replace(teil, "").Length) \ teil.Length
    End Function

    Public Function NeuerOrdner() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "sbtest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Writes lines as UTF-8 with CR LF, making the folders on the way.</summary>
    Public Sub Schreibe(ByVal datei As String, ByVal ParamArray zeilen() As String)
        Directory.CreateDirectory(Path.GetDirectoryName(datei))
        File.WriteAllText(datei, String.Join(vbCrLf, zeilen) & vbCrLf)
    End Sub

    Public Function JpegBytes(ByVal w As Integer, ByVal h As Integer) As Byte()
        Using b As New Drawing.Bitmap(w, h), s As New MemoryStream()
            Drawing.Graphics.FromImage(b).Clear(Drawing.Color.SteelBlue)
            b.Save(s, Drawing.Imaging.ImageFormat.Jpeg)
            Return s.ToArray()
        End Using
    End Function

    Public Sub Bild(ByVal datei As String, Optional ByVal w As Integer = 30, Optional ByVal h As Integer = 40)
        Directory.CreateDirectory(Path.GetDirectoryName(datei))
        File.WriteAllBytes(datei, JpegBytes(w, h))
    End Sub

    ''' <summary>
    ''' A JPEG whose Exif block (Intel byte order) gives PixelXDimension w and PixelYDimension h,
    ''' followed by the encoded picture.
    ''' </summary>
    Public Sub ExifBild(ByVal datei As String, ByVal w As Integer, ByVal h As Integer)
        Dim b As New List(Of Byte) From {&HFF, &HD8, &HFF, &HE1, 0, 64}
        b.AddRange(Text.Encoding.ASCII.GetBytes("Exif"))
        b.AddRange({0, 0, &H49, &H49, &H2A, 0, 8, 0, 0, 0})
        b.AddRange({1, 0, &H69, &H87, 4, 0, 1, 0, 0, 0, 26, 0, 0, 0, 0, 0, 0, 0})
        b.AddRange({2, 0, 2, &HA0, 4, 0, 1, 0, 0, 0})
        b.AddRange(BitConverter.GetBytes(w))
        b.AddRange({3, &HA0, 4, 0, 1, 0, 0, 0})
        b.AddRange(BitConverter.GetBytes(h))
        b.AddRange({0, 0, 0, 0})
        b.AddRange(JpegBytes(w \ 10, h \ 10).Skip(2))
        Directory.CreateDirectory(Path.GetDirectoryName(datei))
        File.WriteAllBytes(datei, b.ToArray())
    End Sub

    ''' <summary>
    ''' Points SystemRoot at folder d, whose explorer.exe appends its arguments to a log, and returns
    ''' the log's path.
    ''' </summary>
    Public Function Explorer(ByVal d As String) As String
        Directory.CreateDirectory(d)
        File.WriteAllText(d & "/explorer.exe", "#!/bin/sh" & vbLf & "printf '%s\n' ""$*"" >> """ & d & "/aufrufe.log""" & vbLf)
        Process.Start("chmod", "+x " & d & "/explorer.exe").WaitForExit()
        Environment.SetEnvironmentVariable("SystemRoot", d)
        Return d & "/aufrufe.log"
    End Function

    ''' <summary>
    ''' What explorer.exe was asked to open, a line a call, with "\" as "/"; waits up to five
    ''' seconds for that many calls from Shell's processes.
    ''' </summary>
    Public Function Aufrufe(ByVal log As String, Optional ByVal anzahl As Integer = 1) As String
        For k As Integer = 1 To 50
            If File.Exists(log) AndAlso File.ReadAllLines(log).Length >= anzahl Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return If(File.Exists(log), File.ReadAllText(log).Replace("\", "/"), "")
    End Function

End Module
