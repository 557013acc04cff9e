''' <summary>
''' The agent's window started without a port (README's start with no argument): the user types a port and presses
''' Start, and the window hosts the service there.
''' </summary>
Public Class AgentWindowTests

    Private Shared Function Find(Of T As Control)(ByVal window As Form, ByVal name As String) As T
        Return CType(window.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub StartButtonHostsTheServiceOnTheTypedPort()
        Dim port As Integer = AgentProcess.FreePort()
        Dim window As New XPlicaSPServerAgent("", "")
        window.Show()
        Try
            Find(Of TextBox)(window, "txtPort").Text = port.ToString()
            Find(Of Button)(window, "btn_start").PerformClick()

            Assert.Equal("Service Started.", Find(Of Label)(window, "lblStatus").Text)
            Assert.False(Find(Of Button)(window, "btn_start").Enabled)
            Assert.False(AgentProcess.CreateClient(port).UpdateExportRequest(Guid.NewGuid().ToString(), "unknown request"))
        Finally
            XPlicaSPServerAgent.host.Close()
            window.Hide()
        End Try
    End Sub

End Class
