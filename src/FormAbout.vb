''' <summary>
''' Fills the about box with the main window's title and the program's current version.
''' </summary>
Public Class FormAbout
    Private Sub FormAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblTitle.Text = My.Forms.FormMain.Text
        lblVersion.Text = "版本 " & AppSettings.currentVersion.ToString
    End Sub
End Class
