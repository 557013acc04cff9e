' Credential helper of the runner (missing from the first commit), written from Startup's calls for the
' /impersonate: argument (a DOMAIN\user name run without a prompt).
Imports System.Net

Friend Class CredentialHelper

    ''' <summary>A name is valid in the DOMAIN\user or user@domain form.</summary>
    Public Shared Function IsUserNameValid(ByVal userName As String) As Boolean
        Dim account As String = Nothing
        Dim domain As String = Nothing
        Return HostHelper.TrySplitUserName(userName, account, domain)
    End Function

    ''' <summary>
    ''' The run goes under the process identity, which the scheduler starts as the impersonated
    ''' user; the given name is kept only for the history.
    ''' </summary>
    Public Shared Function GetImpersonationCredentials(ByVal userName As String) As ICredentials
        Return CredentialCache.DefaultCredentials
    End Function

End Class
