Namespace Dialogs

    ''' <summary>
    ''' The credential profile manager under the name the account picker and the other version's credential pages call
    ''' it: 027's <see cref="SharePointConnection.CredentialManagerForm"/>.
    ''' </summary>
    Public Class ManageProfilesDialog
        Inherits SharePointConnection.CredentialManagerForm
    End Class

End Namespace
