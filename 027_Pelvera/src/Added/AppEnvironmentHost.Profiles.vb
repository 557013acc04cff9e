' The stored credential profiles as the other version's credential screens (SharePointConnection.CredentialManagerForm,
' RunAsDialog, CredentialsForm) call them, missing from the first commit: the same store as 016's
' Pelvera.DMS.ProfileManagerBase (the fullest copy), under the names and hashed names these files use.
Imports System.Net

Namespace AppEnvironmentHost

    Public Class ProfileHelper
        Inherits Pelvera.DMS.ProfileManagerBase

        ''' <summary>The names of the stored profiles.</summary>
        Public Shared Function GetUserNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ''' <summary>The names of the stored profiles (CredentialsForm's list).</summary>
        Public Shared Function GetStoredProfileNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ''' <summary>Stores a new profile for the user name with its password; False when it can't be stored.</summary>
        Public Shared Function StoreProfile(ByVal userName As String, ByVal password As String) As Boolean
            Return AddProfile(userName, password)
        End Function

        ''' <summary>The network credential of a stored profile.</summary>
        Public Shared Function GetProfileCredential(ByVal profileName As String) As ICredentials
            Return GetNetworkCredential(profileName)
        End Function

        ''' <summary>True when a profile of that name is stored.</summary>
        Public Shared Function ProfileExists(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        ''' <summary>The names of the stored profiles (SharePointConnectDialog's list).</summary>
        Public Shared Function GetProfileNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ''' <summary>The network credential of a stored profile (SharePointConnectDialog).</summary>
        Public Shared Function GetProfileCredentials(ByVal profileName As String) As ICredentials
            Return GetNetworkCredential(profileName)
        End Function

        ''' <summary>True when a profile of that name is stored (LoginForm).</summary>
        Public Shared Function DoesProfileExist(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

    End Class

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>Splits a profile's user name into account and domain (DOMAIN\account).</summary>
        Public Shared Function SplitUserAndDomain(ByVal profileName As String, ByRef accountName As String, ByRef domain As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.SplitUserAndDomain(profileName, accountName, domain)
        End Function

        ''' <summary>LoginForm's name of the same split (SplitUserAndDomain).</summary>
        Public Shared Function GetUserNameAndDomain(ByVal profileName As String, ByRef accountName As String, ByRef domain As String) As Boolean
            Return SplitUserAndDomain(profileName, accountName, domain)
        End Function
    End Class

End Namespace
