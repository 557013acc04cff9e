' The view that the credentials control of another version (ActivityLogExport.CredentialsControl) implements under the
' name ICredentialsView, declared nowhere in the first commit: the four members that control binds (the account, the
' signed-in-user choice, storing it, whether it was changed). The credential prompt's fuller view (the global
' ICredentialsView, MetadataViewer.CredentialsForm's) extends it, so both are one contract.

Namespace ActivityLogExport

    Public Interface ICredentialsView
        Property UserName() As String
        Property UseCurrentUserContext() As Boolean
        Property StoreCurrentUserCredential() As Boolean
        Property CredentialChanged() As Boolean
    End Interface

End Namespace

