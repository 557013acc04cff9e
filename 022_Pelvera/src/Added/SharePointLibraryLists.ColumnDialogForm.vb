' The form in which 039's column mapping dialog (Pelvera.XPlica.UIManagement.NewColumnDialog) opens the library-list
' dialog and reads it back: no task, the site's kind and address, the user's name and whether destination fields are
' picked; the site's address, kind, user and the list chosen (its index) are handed back for the next browse.
Namespace Pelvera.Dockit.AllList.UIManagement

    Partial Public Class SharePointLibraryLists

        Public Sub New(ByVal isFederatedSite As Boolean, ByVal webUrl As String, ByVal userName As String, ByVal loadDestinationField As Boolean)
            Me.New(CType(Nothing, Pelvera.Dockit.AllList.Updating.Model.TaskSettings), CType(Nothing, System.Net.ICredentials))
            _webUrl = webUrl
            Me.IsFederatedAuthenticatedSite = isFederatedSite
            Me.UserName = userName
        End Sub

        Public Property UserName() As String

        Public Property ListName() As Integer

        Public Property IsFederatedAuthenticatedSite() As Boolean

        Public ReadOnly Property URL() As String
            Get
                Return _webUrl
            End Get
        End Property

    End Class

End Namespace
