''' <summary>
''' Translates itself through the shared Lang object when it loads, and its button shows message
''' 2000, falling back to English text.
''' </summary>
Public Class MainForm

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Lang.SetLanguage(Me)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        MessageBox.Show(Lang.GetStringByID(2000, "Hello from the example!"), Me.Text)
    End Sub
End Class
