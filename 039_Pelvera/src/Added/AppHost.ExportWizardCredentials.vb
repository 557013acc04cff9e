' The stored profiles (members of 022's AppHost.CredentialStore), the window lock and the help folder under the (hashed) names that the export wizard's credential
' pages (ExportWizard\CredentialsPage, SiteCredentialsPage) call, declared nowhere and written from those pages: whether
' a profile is stored, its password replaced, a new profile added, the profile names (part 016's ProfileManagerBase, as
' the other AppHost.CredentialStore members); the window update lock a page takes on entering Load and releases with
' IntPtr.Zero; the folder of the program, in front of the help topic the pages open.
Imports Pelvera.DMS

Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        Public Shared Sub LockWindowPainting(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

    End Class

    Partial Public NotInheritable Class AccountSettingsStore

        Public Shared Function GetProgramFolder() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

End Namespace

Namespace ExportWizard

    ''' <summary>The designer's components container, which the credentials page's designer disposes but does not declare.</summary>
    Partial Friend Class CredentialsPage
        Private components As System.ComponentModel.IContainer
    End Class

End Namespace

Namespace AppHost

    ''' <summary>The window update lock released with IntPtr.Zero at the end of the permissions page's Load.</summary>
    Partial Public NotInheritable Class GridHelper

        Public Shared Sub Release(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

    End Class

End Namespace
