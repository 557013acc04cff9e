' The site sign-in dashboard under the name its callers in 022, 027 and 039 use (Dialogs.WebSsoDashboardDialog:
' New(siteUrl), LaunchAssistant): it is 027's SharePointConnection.SsoDashboardForm, whose LaunchCompanionApp
' starts the companion program (004) that keeps the site activity.
Namespace Pelvera.Dockit.UIManagement.Dialogs

    Public Class WebSsoDashboardDialog
        Inherits Global.SharePointConnection.SsoDashboardForm

        Public Sub New(ByVal siteUrl As String)
            MyBase.New(siteUrl)
        End Sub

        ''' <summary>Starts the companion program (SsoDashboardForm.LaunchCompanionApp).</summary>
        Public Shared Sub LaunchAssistant()
            LaunchCompanionApp()
        End Sub
    End Class
End Namespace
