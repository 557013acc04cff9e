Namespace Pelvera.SharePoint.Remoting
	''' <summary>
	''' Specifies the security scope of a 
	''' <see cref="T:Microsoft.SharePoint.Client.Web"/> 
	''' object or
	''' <see cref="T:Microsoft.SharePoint.Client.List"/>
	''' object or 
	''' <see cref="T:Microsoft.SharePoint.Client.ListItem"/>
	''' object
	''' where the specified permission is defined.
	''' </summary>
	Public Enum SPBasePermissions As ULong
		''' <summary>
		''' Has no permissions on the website. Not available through the user interface.
		''' </summary>
		EmptyMask = 0

		''' <summary>
		''' View items in lists, documents in document libraries, and view Web discussion 
		''' comments.
		''' </summary>
		ViewListItems = &H1

		''' <summary>
		''' Add items to lists, add documents to document libraries, and add Web discussion
		''' comments.
		''' </summary>
		AddListItems = &H2

		''' <summary>
		''' Edit items in lists, edit documents in document libraries, edit Web discussion 
		''' comments in documents, and customize Web Part pages in document libraries.
		''' </summary>
		EditListItems = &H4

		''' <summary>
		''' Delete items from a list, documents from a document library, and Web discussion 
		''' comments in documents.
		''' </summary>
		DeleteListItems = &H8

		''' <summary>
		''' Approve a minor version of a list item or document.
		''' </summary>
		ApproveItems = &H10

		''' <summary>
		''' Open a list, folder, or document.
		''' </summary>
		OpenItems = &H20

		''' <summary>
		''' View past versions of a list item or document.
		''' </summary>
		ViewVersions = &H40

		''' <summary>
		''' Delete past versions of a list item or document.
		''' </summary>
		DeleteVersions = &H80

		''' <summary>
		''' Discard or check in a document which is checked out to 
		''' another user.
		''' </summary>
		CancelCheckOut = &H100

		''' <summary>
		''' Create, change, and delete personal views of lists.
		''' </summary>
		ManagePersonalViews = &H200

		''' <summary>
		''' Create and delete lists, add or remove columns in a list, and add or remove 
		''' public views of a list.
		''' </summary>
		ManageLists = &H800

		''' <summary>
		''' View forms, views, and application pages. 
		''' Enumerate lists.
		''' </summary>
		ViewFormPages = &H1000

		''' <summary>
		''' Open the site (<see cref="T:Microsoft.SharePoint.Client.Web"/>) object, lists, 
		''' folders, list items, and documents when that object has unique Role assignments. 
		''' </summary>
		open = &H10000

		''' <summary>
		''' View pages in a website.
		''' </summary>
		ViewPages = &H20000

		''' <summary>
		''' Add, change, or delete HTML pages or Web Part pages, and edit the website using 
		''' a Microsoft SharePoint compatible editor.
		''' </summary>
		AddAndCustomizePages = &H40000

		''' <summary>
		''' Apply any theme or borders to a website.
		''' </summary>
		ApplyThemeAndBorder = &H80000

		''' <summary>
		''' Apply a style sheet (.css file) to a website.
		''' </summary>
		ApplyStyleSheets = &H100000

		''' <summary>
		''' View reports on website usage.
		''' </summary>
		ViewUsageData = &H200000

		''' <summary>
		''' Create a 
		''' <see cref="T:Microsoft.SharePoint.Client.Web"/>.
		''' </summary>
		CreateSSCSite = &H400000

		''' <summary>
		''' Create subsites, such as team sites, 
		''' <see cref="T:Microsoft.SharePoint.Client.Web"/> 
		''' sites, or document workspace sites.
		''' </summary>
		ManageSubWebs = &H800000

		''' <summary>
		''' Create a group of users who can be used anywhere in the site collection.
		''' </summary>
		CreateGroups = &H1000000

		''' <summary>
		''' Create and change permission levels on the website and assign permissions to 
		''' users and groups.
		''' </summary>
		ManagePermissions = &H2000000

		''' <summary>
		''' Enumerate files and folders 
		'''
		''' in a 
		''' 
		''' <see cref="T:Microsoft.SharePoint.Client.Web"/>
		'''
		''' by using
		''' SPWeb.GetFileByServerRelativeUrl(String) and SPWeb.GetFolder(String).
		''' </summary>
		BrowseDirectories = &H4000000

		''' <summary>
		''' View information about users of the website.
		''' </summary>
		BrowseUserInfo = &H8000000

		''' <summary>
		''' Add or remove personal Web Parts on a Web Part page.
		''' </summary>
		AddDelPrivateWebParts = &H10000000

		''' <summary>
		''' Update Web Parts to display personalized information.
		''' </summary>
		UpdatePersonalWebParts = &H20000000

		''' <summary>
		''' Grant the ability to perform all administration 
		''' tasks for the website as well as to manage content, activate or deactivate 
		''' features, and edit the website using a Microsoft SharePoint compatible editor.
		''' </summary>
		ManageWeb = &H40000000

		''' <summary>
		''' Use features which launch client applications. Otherwise, users must work on 
		''' documents locally and upload their changes.
		''' </summary>
		UseClientIntegration = &H1000000000UL

		''' <summary>
		''' Use SOAP, WebDAV, or Microsoft SharePoint compatible editor interfaces.
		''' </summary>
		UseRemoteAPIs = &H2000000000UL

		''' <summary>
		''' Manage alerts for all users.
		''' </summary>
		ManageAlerts = &H4000000000UL

		''' <summary>
		''' Allow the creation of alerts.
		''' </summary>
		CreateAlerts = &H8000000000UL

		''' <summary>
		''' Allows a user to change his or her own user information, such as adding a Web 
		''' address in a profile.
		''' </summary>
		EditMyUserInfo = &H10000000000UL

		''' <summary>
		'''  Allows a user to enumerate permissions on the site, list, folder, document, or 
		'''  list item.
		''' </summary>
		EnumeratePermissions = &H4000000000000000UL

		''' <summary>
		''' Has all permissions on the website. Not available through the user interface.
		''' </summary>
		FullMask = &H7FFFFFFFFFFFFFFFUL
	End Enum
End Namespace
