Imports System.Net

Namespace Pelvera.SharePoint.Remoting.UI.Utilities
    ''' <summary>
    ''' The login dialog as 027's Dialogs forms (share selection, permissions, SharePoint connection) open it: with the
    ''' choice of the current user's context given, its credential read as Kvmqi and the account shown on their
    ''' credential button read as gim.
    ''' </summary>
    Partial Public Class CredentialDialog

        Public Sub New(ByVal useCurrentUserContext As Boolean)
            Me.New()
            Me.UseCurrentUserContext = useCurrentUserContext
        End Sub

        Public ReadOnly Property Kvmqi() As ICredentials
            Get
                Return Credential
            End Get
        End Property

        Public ReadOnly Property gim() As String
            Get
                Return UserName
            End Get
        End Property
    End Class
End Namespace
