' The Windows credential store under the name that the profile manager calls (StoredCredential),
' written from its caller: the stored logon profiles are kept by Pelvera.DMS.ProfileManagerBase, to
' which it hands on.

''' <summary>The kind of a stored credential.</summary>
Public Enum StoredCredentialType
    DomainPassword
End Enum

''' <summary>Stored logon credentials.</summary>
Public NotInheritable Class StoredCredential

    Private Sub New()
    End Sub

    ''' <summary>Removes the stored profile of the name.</summary>
    Public Shared Function Delete(ByVal profileName As String, ByVal credentialType As StoredCredentialType) As Boolean
        Return Pelvera.DMS.ProfileManagerBase.RemoveProfile(profileName)
    End Function

End Class
