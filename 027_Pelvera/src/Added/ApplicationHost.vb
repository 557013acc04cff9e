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

        ''' <summary>The writer of the SharePoint requests' errors: the program's error log.</summary>
        Public Shared Function GetSPLogger() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function
    End Class
End Namespace

Namespace ApplicationHost

    ''' <summary>Reads the access rules of shares, folders and SharePoint objects for the permission forms; the
    ''' account picker creates one before it reads a domain's accounts.</summary>
    Partial Public Class AclReader
    End Class
End Namespace
