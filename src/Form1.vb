''' <summary>
''' Starts the game from a launcher form: each mode button sets the shared WindowMode flag and only
''' then calls Main, so the choice is in place before Main runs.
''' </summary>
Public Class Form1

    Private Sub btnWindow_Click(sender As Object, e As EventArgs) Handles btnWindow.Click
        ' 1 selects windowed mode; the full-screen button stores 0 instead.
        WindowMode = 1

        Call Main()
    End Sub

    Private Sub btnFullScreen_Click(sender As Object, e As EventArgs) Handles btnFullScreen.Click
        WindowMode = 0

        Call Main()
    End Sub

    Private Sub btnConfig_Click(sender As Object, e As EventArgs) Handles btnConfig.Click

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sTitle = "タイトル"
    End Sub
End Class
