''' <summary>
''' About box of the server agent, opened from the tray menu.
''' </summary>
Public Class AboutDialog

    Private Sub AboutDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblProduct.Text = "XPlica Server Agent"
        lblVersion.Text = "Version " & Application.ProductVersion
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
