''' <summary>
''' Empty window whose InitializeComponent sets only its name and the caption "Datenblatt".
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Form3
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Name = "Form3"
        Me.Text = "Datenblatt"
    End Sub

End Class
