''' <summary>
''' Ties the keyboard hook's lifetime to this form: HookKeyboard runs on load, and UnhookKeyboard
''' runs once the form has closed.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        HookKeyboard()
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        UnhookKeyboard()
    End Sub
End Class
