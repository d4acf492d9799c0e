''' <summary>
''' Empty window whose InitializeComponent sets only its name and the caption "Familienalbum".
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Form2
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Name = "Form2"
        Me.Text = "Familienalbum"
    End Sub

End Class
