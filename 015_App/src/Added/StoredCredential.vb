' The Windows credential store under the name that the profile and credential managers call
' (Pelvera.Windows.Management.StoredCredential), written from its callers: the stored logon profiles
' are kept by Pelvera.DMS.ProfileManagerBase, to which it hands on.
Namespace Pelvera.Windows.Management

    ''' <summary>The kind of a stored credential.</summary>
    Public Enum StoredCredentialType
        DomainPassword
        GenericCredential
    End Enum

    ''' <summary>Stored logon credentials.</summary>
    Public NotInheritable Class StoredCredential

        Private Sub New()
        End Sub

        ''' <summary>Removes the stored profile of the name.</summary>
        Public Shared Function Delete(ByVal profileName As String, ByVal credentialType As StoredCredentialType) As Boolean
            Return Global.Pelvera.DMS.ProfileManagerBase.RemoveProfile(profileName)
        End Function

        ''' <summary>Whether a profile of the name is stored.</summary>
        Public Shared Function Exists(ByVal profileName As String, ByVal credentialType As StoredCredentialType) As Boolean
            Return Global.Pelvera.DMS.ProfileManagerBase.IsProfileExists(profileName)
        End Function

    End Class

End Namespace
