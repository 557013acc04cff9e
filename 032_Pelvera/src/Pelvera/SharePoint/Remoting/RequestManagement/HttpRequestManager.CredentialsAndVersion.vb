Imports System.Net

Namespace Pelvera.SharePoint.Remoting.RequestManagement

''' <summary>
''' The request manager's credential and server family under the names the list exporter's export task navigators
''' (015 ExportTaskForms) read them: GetCredentials/GetWebCredentials/CreateCredential are Credentials, BuildVersion is
''' the server's version family as a number (2 and above: SharePoint 2010 and later).
''' </summary>
Partial Public Class HttpRequestManager

    Public Function GetCredentials() As ICredentials
        Return Credentials
    End Function

    Public Function GetWebCredentials() As ICredentials
        Return Credentials
    End Function

    Public Function CreateCredential() As ICredentials
        Return Credentials
    End Function

    Public ReadOnly Property BuildVersion() As String
        Get
            Return CInt(VersionFamily).ToString(Globalization.CultureInfo.InvariantCulture)
        End Get
    End Property

    ''' <summary>
    ''' The task wizard's call on close (015 TaskWizard/TaskWizardForm.vb, under 015's name for this class,
    ''' ITreeViewEventHandler): asks a window that shows the task tree to read it again (it handles RefreshRequested).
    ''' </summary>
    Public Shared Event RefreshRequested As EventHandler

    Public Shared Sub RefreshTreeView()
        RaiseEvent RefreshRequested(Nothing, EventArgs.Empty)
    End Sub

End Class

End Namespace
