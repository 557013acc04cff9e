' The string tables that the credential control of another version (Dialogs/CredentialControl) reads, declared
' nowhere in the first commit: placeholders, each its own name (shared/BUILD.md). e18Properties' two members are
' the marker texts that stand in the password box for "no password typed".
Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs

    Friend NotInheritable Class e18Properties

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property EncryptedPassword As String
            Get
                Return NameOf(EncryptedPassword)
            End Get
        End Property

        Friend Shared ReadOnly Property RandomText As String
            Get
                Return NameOf(RandomText)
            End Get
        End Property

    End Class

    Friend NotInheritable Class Labels

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property InvalidNetworkCrenditionsID As String
            Get
                Return NameOf(InvalidNetworkCrenditionsID)
            End Get
        End Property

        Friend Shared ReadOnly Property InvalidNetworkCrenditions As String
            Get
                Return NameOf(InvalidNetworkCrenditions)
            End Get
        End Property

        Friend Shared ReadOnly Property PelveraErrorTitle As String
            Get
                Return NameOf(PelveraErrorTitle)
            End Get
        End Property

    End Class

End Namespace
