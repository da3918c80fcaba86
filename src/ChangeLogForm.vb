''' <summary>
''' Loads the embedded change-log text into the box on load, centering only when not hosted, caret
''' at start.
''' </summary>
Public Class ChangeLogForm
    Private Sub ChangeLogForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If IsNothing(Me.Parent) Then CenterToParent()
        TextBox1.Text = My.Resources.ChangeLog
        TextBox1.SelectionStart = 0
        TextBox1.SelectionLength = 0
        TextBox1.Select()
    End Sub

End Class
