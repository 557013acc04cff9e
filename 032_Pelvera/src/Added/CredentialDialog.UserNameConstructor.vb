Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting.UI.Utilities
    ''' <summary>
    ''' The login dialog as 015's items editor (ItemImportForm, "sign in as a different user") opens it: with the user
    ''' name and the choice of the current user's context given, the authentication mode handed through, and the
    ''' credential read as Credentials.
    ''' </summary>
    Partial Public Class CredentialDialog

        Public Sub New(ByVal userName As String, ByVal useCurrentUserContext As Boolean)
            Me.New(useCurrentUserContext)
            Me.UserName = userName
        End Sub

        Public Property AuthenticationMode As SPAuthenticationMode

        Public ReadOnly Property Credentials() As ICredentials
            Get
                Return Credential
            End Get
        End Property
    End Class
End Namespace
