' What the other version's site sign-in dialog (SharePointConnection/SharePointLoginForm) calls and no file holds, on
' 032's remote model as the connection SharePointClientHost.SharePointConnection2 (032's HttpRequestManager) is:
' - GetSPRequestController = Connect: the site's web (project alias RequestController = 032's SPWeb), whose lists
'   (SPWeb.GetLists) the dialog reads;
' - RemoteServerSetup.ControllerConfigAdapter.ConfigureSPRemoteServer: the sign-in is verified when the site's lists
'   could be read (reading them fails with the remote error otherwise, which the dialog shows);
' - ClientIdentity.DocKITToolchainLanguage (request parity), WSFUPEnumProvider.CBSF: placeholders; Program.ComponentName =
'   this library's name (the log's source); ProfileHelper ExistsProfile/LoadProfile/LoadProfiles = 016's store;
' - project alias VerificationException = System.Runtime.Remoting.RemotingException (what 032 throws; its twin in
'   022 catches the same).
Namespace SharePointClientHost

    Partial Public Class SharePointConnection2
        Public Function GetSPRequestController(ByVal url As String, ByRef fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Pelvera.SharePoint.Remoting.SPWeb
            Return Connect(url, fileUrl, updater)
        End Function
    End Class

End Namespace

Namespace RemoteServerSetup

    Public NotInheritable Class ControllerConfigAdapter
        Private Sub New()
        End Sub

        Public Shared Function ConfigureSPRemoteServer(ByVal lists As Pelvera.SharePoint.Remoting.SPListCollection, ByVal connection As SharePointClientHost.SharePointConnection2) As Boolean
            Return lists IsNot Nothing
        End Function
    End Class

End Namespace

Namespace ActivityExport

    Partial Public NotInheritable Class ClientIdentity
        ''' <summary>The connection's request parity (hidden: a placeholder, its own name, as bmv).</summary>
        Public Shared Function DocKITToolchainLanguage() As String
            Return NameOf(DocKITToolchainLanguage)
        End Function
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public Class ProfileHelper
        Public Shared Function ExistsProfile(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Function LoadProfile(ByVal profileName As String) As System.Net.ICredentials
            Return GetNetworkCredential(profileName)
        End Function

        Public Shared Function LoadProfiles(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function
    End Class

End Namespace

Namespace SharePointConnection

    ''' <summary>The message of a verification that found the site's backup services disabled (hidden: a placeholder,
    ''' its own name).</summary>
    Friend NotInheritable Class WSFUPEnumProvider
        Private Sub New()
        End Sub

        Public Const CBSF As String = NameOf(CBSF)
    End Class

    ''' <summary>The name the dialog writes its errors to the log under: this library's.</summary>
    Friend NotInheritable Class Program
        Private Sub New()
        End Sub

        Public Shared ReadOnly ComponentName As String = GetType(Program).Assembly.GetName().Name
    End Class

End Namespace
