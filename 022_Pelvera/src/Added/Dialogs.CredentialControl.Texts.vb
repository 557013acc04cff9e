' The texts that the credential control (Dialogs/CredentialControl) reads and no file of the first commit holds: the
' stand-in text its password box shows for a stored profile (e18Properties) and its message texts (Labels). String
' tables: each member returns its own name (placeholder).
Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs

    Friend NotInheritable Class e18Properties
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
