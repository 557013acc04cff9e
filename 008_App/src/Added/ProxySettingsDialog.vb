' Dialog that both main windows open for the proxy settings (its layout is not in the first commit).
Imports Pelvera.SPListX.UIManagement.Common

''' <summary>Edits the proxy settings of the program's web requests.</summary>
Public Class ProxySettingsDialog
    Inherits ProductDialog
    Private ReadOnly settingsGrid As New PropertyGrid With {.Dock = DockStyle.Fill}
    Public Sub New()
        Me.New(New HttpProxySettings())
    End Sub
    Public Sub New(ByVal settings As HttpProxySettings)
        settingsGrid.SelectedObject = settings
        Controls.Add(settingsGrid)
        settingsGrid.BringToFront()
    End Sub
End Class
