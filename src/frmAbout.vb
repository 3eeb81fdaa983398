''' <summary>
''' On load, shows the main window's trimmed caption and the application's title and version; the
''' button closes the window.
''' </summary>
Public Class frmAbout
    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = Trim(frmMain.Text)
        Label2.Text = My.Application.Info.Title & "  版本 " & My.Application.Info.Version.ToString
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
