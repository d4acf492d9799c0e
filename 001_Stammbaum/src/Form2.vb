<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class Form2
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "Form2"
        Me.Text = "Familienalbum"
        Me.ResumeLayout(False)
    End Sub

End Class
