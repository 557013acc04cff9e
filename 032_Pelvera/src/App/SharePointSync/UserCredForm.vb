' Declares further contracts for status checks, query text, paged list collection, member
' searches, upload completion, role inheritance and role assignment, plus credential sources in
' the FileRenaming namespace. IListItemPaging extends ICollectListener, so a paged collector also
' receives every collection hook. The search and upload interfaces extend IRemoteOperation.
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace App.SharePointSync

	Public Interface IStatusVerifiable

		Sub VerifyStatus()

		Sub ResetStatus()

	End Interface

	Public Interface IQuerySource
		ReadOnly Property Query As String
	End Interface

	Public Interface IListItemPaging
		Inherits ICollectListener
		''' <summary>
		''' Takes a SharePoint client object model paging position, the token a list item query uses
		''' to resume from a given page.
		''' </summary>
		Sub SetPosition(ByVal position As Microsoft.SharePoint.Client.ListItemCollectionPosition)
	End Interface

	Public Interface IMemberSearchable
		Inherits IRemoteOperation

		Sub Search(Optional ByVal searchLevel As MemberSearchType = MemberSearchType.Any)

	End Interface

	Public Interface ISearchableByLevel
		Inherits IRemoteOperation
		Sub Search(Optional ByVal searchLevel As SearchType = SearchType.Any)
	End Interface

	Public Interface IUploadCompletionListener
		Inherits IRemoteOperation
		''' <summary>
		''' Its parameters match WebClient's UploadDataCompleted event, so the method can be
		''' attached to that event as a handler.
		''' </summary>
		Sub OnUploadedCompleted(ByVal sender As Object, ByVal e As System.Net.UploadDataCompletedEventArgs)
	End Interface

	Public Interface IRoleInheritance
		Inherits IRemoteObject
		Sub BreakRoleInheritance(ByVal copyRoleAssignments As Boolean)
		Sub ResetRoleInheritance()
		ReadOnly Property HasUniquleRoleAssignments As Boolean
	End Interface

	Public Interface IAssignmentHandler

		ReadOnly Property CanProceed As Boolean

		Sub OnCreateUnavailableGroup(ByVal group As SiteManagement.SecurityGroup2)

		Sub OnCreateUnavailableUser(ByVal user As SiteManagement.SiteUser)

		Sub OnCreateUnavailableRole(ByVal role As SiteManagement.RoleDefinitionItem)

		Sub OnAssignRole(ByVal role As Microsoft.SharePoint.Client.RoleAssignment, ByVal objectType As Integer)

	End Interface

End Namespace

Namespace FileRenaming

	Public Interface ICredentialSource

		ReadOnly Property Credential As System.Net.ICredentials

	End Interface

	Public Interface ICredentialStoreState
		Inherits ICredentialSource
		Property StoreCurrentUserCredential As Boolean
		Property CredentialChanged As Boolean
	End Interface

End Namespace
