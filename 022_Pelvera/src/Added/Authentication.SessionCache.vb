' Stand-in (a sign-in service is not rebuilt): the web single-sign-on window that AllListUpdatingWizard/
' ExportTaskSettingsView opens for the destination web application (New SessionCache(url), shown modal), and whose
' cached sign-in SiteWizard/SiteConnectionView clears and before whose connection ItemUpdateView signs in. No file holds it; this empty window keeps the URL it was given
' and caches nothing.
Namespace Authentication

    Public Class SessionCache
        Inherits System.Windows.Forms.Form

        Private ReadOnly _webApplicationUrl As String

        Public Sub New(ByVal webApplicationUrl As String)
            _webApplicationUrl = webApplicationUrl
            Me.Text = webApplicationUrl
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        End Sub

        ''' <summary>Forgets the cached web sign-ins (the stand-in keeps none).</summary>
        Public Shared Sub Clear()
        End Sub

        ''' <summary>Signs in to the web's token service before SiteWizard/ItemUpdateView connects a SAML site (the stand-in
        ''' signs in nowhere).</summary>
        Public Shared Sub ConnectSts()
        End Sub

    End Class

End Namespace
