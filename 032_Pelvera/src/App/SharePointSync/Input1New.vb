' Declares the callback contracts that collection and remote operations report into. Result
' receivers take either a CollectResultBatch tied to a Url or a single CollectResult2. Listeners
' add hooks for preparation, end, notification and ignored results, and progress receivers also
' take a total count. Most of these interfaces inherit IRemoteOperation, either directly or
' through ICollectCallback, so one implementing class serves both as the operation and as the
' place its results land.
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace App.SharePointSync

	Public Interface IUrlCollectCallback

		Inherits IRemoteOperation

		Sub OnCollect(ByVal result As CollectResultBatch)

		ReadOnly Property Url As String

	End Interface

	Public Interface ICollectCallback

		Inherits IRemoteOperation

		Sub OnCollect(ByVal result As CollectResult2)

	End Interface

	Public Interface ICollectListener

		Inherits IListCollectSink

		Sub OnPrepareCollect()

		Sub OnEndCollect(ByVal state As ListItemCollectState)

		Sub OnNotify(ByVal notificationEventType As NotificationEventType)

		Sub OnIgnore(ByVal result As CollectResult2)

	End Interface

	''' <summary>
	''' Through ICollectProgress and ICollectCallback, an implementer must also supply OnCollect,
	''' both progress hooks and every IRemoteOperation member.
	''' </summary>
	Public Interface IListItemContext

		Inherits ICollectProgress

		ReadOnly Property ListGuid As String

		ReadOnly Property ListItemID As String

		ReadOnly Property ParentList As SiteManagement.ListDefinition

	End Interface

	Public Interface IAuthHeaderOptions

		''' <summary>
		''' Write-only, so code that holds only this interface can set the flag but never read it
		''' back.
		''' </summary>
		WriteOnly Property IncludeFormsAuthAcceptedHeader As Boolean

	End Interface

	Public Interface IUserCollectionView : Inherits ICollectCallback

		ReadOnly Property AdminCenterUrl As String

		ReadOnly Property PageLimit As Integer

		ReadOnly Property TotalUsers As Integer

		Sub EnableArrow(ByVal top As Boolean, ByVal bottom As Boolean, Optional ByVal skipCount As Integer = 0)

	End Interface

	Public Interface ICollectProgress

		Inherits ICollectCallback

		Sub OnPrepareCollect(total As Integer)

		Sub OnEndCollect()

	End Interface

	Public Interface ISiteUrls : Inherits ICollectCallback

		ReadOnly Property AdminCenterUrl As String

		ReadOnly Property TenantUrl As String

		ReadOnly Property SiteCollectionUrl As String

	End Interface

	Public Interface IContentTypeUnavailableHandler

		Sub OnCreateUnavailable(ByVal contentType As SiteManagement.ContentTypeInfo)

	End Interface

End Namespace
