' What the credential prompts of App.CredentialPrompts (LoginDialog, CredentialPromptControl) call and no file of
' the first commit declares (first written for part 039's project, where the prompts were compiled while the profile
' dialog they open stood there; it is now in 027's project).
'  - CredentialDialog: the stored-profile dialog the prompts open from their profile button,
'    Pelvera.XPlica.UIManagement.Dialogs.ProfileManagerDialog (its UserName is the profile chosen).
'  - CredentialPromptTexts: the prompts' string-table members; each returns its own name as a placeholder.
Namespace App.CredentialPrompts

    Public Class CredentialDialog
        Inherits Global.Pelvera.XPlica.UIManagement.Dialogs.ProfileManagerDialog
    End Class

    Friend Module CredentialPromptTexts
        Friend ReadOnly Property NewPasswordText As String
            Get
                Return NameOf(NewPasswordText)
            End Get
        End Property
        Friend ReadOnly Property StoredPasswordTag As String
            Get
                Return NameOf(StoredPasswordTag)
            End Get
        End Property
    End Module

End Namespace
