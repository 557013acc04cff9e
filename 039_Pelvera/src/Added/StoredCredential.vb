' The stored logon credentials under the name the migrator UI's profile manager and the add profile dialog call (Pelvera.Windows.Management.
' StoredCredential), written from its caller: it hands on to part 016's profile store, Pelvera.DMS.ProfileManagerBase,
' as 015's and 027's written StoredCredential do (those projects are not seen from here).
Namespace Pelvera.Windows.Management

    ''' <summary>The kind of a stored credential.</summary>
    Public Enum StoredCredentialType
        UsernamePassword
        Generic
    End Enum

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

' The window update lock under the name the profile manager and the add profile dialog call (usynL.NativeMethods): 039's
' Pelvera.Windows.Application.UI.Native.GridView lock, which is not taken where user32 is missing.
Namespace usynL

    Public NotInheritable Class NativeMethods

        Private Sub New()
        End Sub

        Public Shared Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean
            Try
                Return NativeWindowMethods.LockWindowUpdate(hWndLock)
            Catch ex As DllNotFoundException
                Return False
            Catch ex As EntryPointNotFoundException
                Return False
            End Try
        End Function

    End Class

End Namespace
