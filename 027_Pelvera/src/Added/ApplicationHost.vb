' The other version's host services (namespace ApplicationHost) that Dialogs' forms call, missing from the first
' commit: each is a built class of the program under the name these forms use. Partial, so that the other
' folders' callers add the members they call beside these.
Imports System.Net

Namespace ApplicationHost

    ''' <summary>The stored credential profiles: 016's Pelvera.DMS.ProfileManagerBase (the same store as
    ''' AppEnvironmentHost.ProfileHelper).</summary>
    Partial Public Class ProfileStore
        Inherits Pelvera.DMS.ProfileManagerBase

        ''' <summary>The names of the stored profiles.</summary>
        Public Shared Function GetStoredProfiles() As String()
            Return GetProfiles()
        End Function

        ''' <summary>The network credential of a stored profile.</summary>
        Public Shared Function GetCredentials(ByVal profileName As String) As ICredentials
            Return GetNetworkCredential(profileName)
        End Function
    End Class
End Namespace

Namespace LoggerProvider

    ''' <summary>The program's error log (017's ErrorLog.ActiveErrorLogWriter) under the names the other version's
    ''' forms reach it by.</summary>
    Partial Public NotInheritable Class LogManager
        Private Sub New()
        End Sub

        ''' <summary>The program's error log.</summary>
        Public Shared Function GetErrorLogWriter() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function

        ''' <summary>The writer of the SharePoint requests' errors: the program's error log.</summary>
        Public Shared Function GetSPLogger() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function
    End Class
End Namespace

Namespace ApplicationHost

    ''' <summary>Reads the access rules of shares and folders for the permission forms: 020's
    ''' DocumentTools.FileRightsReader under the other version's names.</summary>
    Partial Public Class AclReader
        Inherits DocumentTools.FileRightsReader

        ''' <summary>The server of a UNC path (this machine for a local path).</summary>
        Public Function ResolveServerName(ByVal path As String) As String
            Return GetServerName(path)
        End Function

        ''' <summary>True when the path is shared on the server; the share's status text comes back in output.</summary>
        Public Function IsPathShared(ByVal path As String, ByVal share As String, ByVal credential As NetworkCredential, ByRef output As String) As Boolean
            Return IsShared(path, share, credential, output)
        End Function

        ''' <summary>The access rules of a file or folder, explicit and inherited, by SID.</summary>
        Public Function GetAccessRules(ByVal path As String) As System.Security.AccessControl.AuthorizationRuleCollection
            Return GetAccessRuleCollection(path)
        End Function

        ''' <summary>The account name of a SID on a machine.</summary>
        Public Function ResolveAccountName(ByVal machineName As String, ByVal sid As System.Security.Principal.SecurityIdentifier) As String
            Return GetAccountName(machineName, sid)
        End Function

        ''' <summary>The users and groups of a share with their permission.</summary>
        Public Function ReadSharePermissions(ByVal folder As String, ByVal share As String, ByVal credential As NetworkCredential, ByRef output As String) As Dictionary(Of String, String)
            Return GetSharePermissions(folder, share, credential, output)
        End Function

        ''' <summary>The effective rights of an identity (its SID string, as the access rules name it) on a path.</summary>
        Public Function ReadEffectiveRights(ByVal path As String, ByVal domain As String, ByVal identity As String) As System.Security.AccessControl.FileSystemRights
            Return GetEffectiveRights(identity, path, True)
        End Function
    End Class
End Namespace
