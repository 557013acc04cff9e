' Models one remote SharePoint list that belongs to a parent web, filled from list XML, from a
' loaded CSOM List, or known only by its title. Scalar settings are read-only fields set by the
' loaders, while fields, views, content types, role definitions, form web parts and permissions
' are fetched on first access and cached. Each fetch goes through the parent web's request
' manager, which uses SOAP or CSOM depending on the server's version family. Property changes are
' queued in m_pendingUpdates until Update sends them and reloads the list from the reply. The
' class also builds files, folders and items from URLs, copies web parts from a source page to a
' target page while remapping list references, and produces create and update schemas for copying
' one list's settings onto another.
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.SiteDataManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.WebPartPagesManagement
Imports Microsoft.SharePoint.Client
Imports System.Web.Services
Imports Pelvera.SharePoint.Remoting.FormsManagement
Imports System.Linq
Imports Pelvera.SharePoint.Remoting.Schema

Namespace Pelvera.SharePoint.Remoting
Partial Public Class SPList
    Implements IDisposable, IRemoteObject, ICopyable(Of SPList, ListCreateSchema, ListUpdateSchema)

#Region " properties declaration "
    Private m_allowDeletion As Boolean 'list property
    Private m_allowMultiResponses As Boolean 'list property
    Private m_anonymousPermMask As Integer 'list property
    Private m_author As String 'list property
    Private m_baseType As Integer 'list property
    Private m_created As DateTime 'list property
    Private m_internalName As String 'list field
    Private m_defaultViewUrl As String 'list property
    Private m_description As String 'list property
    Private m_direction As String 'list field
    Private m_docTemplateUrl As String 'list property
    Private m_emailInsertsFolder As String 'list property
    Private m_enableAttachments As Boolean 'list property
    Private m_enableModeration As Boolean 'list property
    Private m_enablePeopleSelector As Boolean 'list property
    Private m_enableFolderCreation As Boolean 'list property
    Private m_excludeFromOfflineClient As Boolean 'list property
    Private m_sendToLocationUrl As String 'list property
    Private m_enableVersioning As Boolean 'list property
    Private m_enableMinorVersion As Boolean 'list property
    Private m_majorVersionLimit As Integer 'list property
    Private m_majorWithMinorVersionsLimit As Integer 'list property
    Private m_draftVersionVisibility As DraftVisibilityType = DraftVisibilityType.Reader 'list property
    Private m_allowContentTypes As Boolean = False 'list property
    Private m_onQuickLaunch As Boolean = True 'list field
    Private m_effectiveBasePermissions As Microsoft.SharePoint.Client.BasePermissions 'list
    Private m_validationMessage As String 'list field
    Private m_eventSinkAssembly As String 'list field
    Private m_requireCheckOut As Boolean 'list field
    Private m_eventSinkClass As String 'list field
    Private m_eventSinkData As String 'list field
    Private m_flags As Integer 'list property
    Private m_isHidden As Boolean 'list field
    Private m_id As Guid 'list field
    Private m_imageUrl As String 'list property
    Private m_itemCount As Integer 'list property
    Private m_maxItemsPerThrottledOperation As Integer 'list property
    Private m_defaultContentType As SPContentType
    Private m_lastDeleted As DateTime 'list field
    Private m_modified As DateTime 'list field
    Private m_multipleDataList As Boolean 'list field
    Private m_name As String 'list field
    Private m_ordered As Boolean 'list property
    Private m_readSecurity As Integer 'list field
    Private m_reservedText As String 'list property
    Private m_serverTemplate As Integer 'list property
    Private m_showUser As Boolean 'list field
    Private m_thumbnailSize As Integer 'list property
    Private m_title As String 'list field
    Private m_version As Integer 'list property
    Private m_webImageHeight As Integer 'list property
    Private m_webImageWidth As Integer 'list property
    Private m_writeSecurity As Integer 'list property
    Private m_webFullUrl As String 'list property
    Private m_language As Integer 'list property
    Private m_locale As Integer 'list property
    Private m_timeZone As Integer 'list property
    Private m_calendarType As Int16 = 1 'list property
    Private m_timeFormat As Boolean = False 'list property
    Private m_moderationLanguageNeutral As Boolean = True 'list property
    Private m_suppressWarningForEmptyValue As Boolean = True 'list property
    Private m_absoluteUrl As String 'list property
    Private m_serverRelativeUrl As String 'list property
    Private m_originalServerRelativeUrl As String 'list property
    Private m_fieldsXml As XmlElement 'list property
    Private m_fields As SPFieldCollection 'list field
    Private m_views As SPViewCollection 'list fields
    Private m_roleDefinitions As SPRoleDefinitionCollection 'list fields
    Private m_contentTypes As SPContentTypeCollection = Nothing 'list fields
    ''' <summary>
    ''' Maps an approval status number to the choice text of the _ModerationStatus field. It stays
    ''' Nothing until LoadFields meets that field, and GetApprovalStatusText then uses its fixed
    ''' English labels.
    ''' </summary>
    Private m_moderationStatusText As Dictionary(Of Int32, String) 'list fields
    Private m_dateTimeMask As String = ""
    Private m_isLoadSubItemsMetadata As Boolean = False 'list field
    Private m_userValueType As UserIDQueryType = UserIDQueryType.Automatic
    Private m_maxTaxonomyCollectionResultSize As Integer = 100
    Private m_entityName As String
    ''' <summary>
    ''' Queue of property name to new value, filled by the private setters and sent by Update.
    ''' Because the key is the property name, each property can be queued at most once until Update
    ''' clears the queue.
    ''' </summary>
    Private m_pendingUpdates As New Dictionary(Of String, Object)
    Private m_isDropOffLibrary As Boolean = False
    Private m_fillInFieldAppend As FillInFieldAppendType = FillInFieldAppendType.UseSharePointDefault
    ''' <summary>
    ''' Default content type IDs, built once by GetDefaultContentTypeID on the
    ''' SharePoint2007-and-older path and then reused on later calls.
    ''' </summary>
    Private m_defaultContentTypeIds As List(Of String)
    ''' <summary>
    ''' The setter replaces the whole dictionary, so a caller still holding the previous instance
    ''' will not see entries added afterwards.
    ''' </summary>
    Private m_folderIDCollection As New Dictionary(Of String, String)
    Private m_listNode As XmlNode = Nothing
    ''' <summary>
    ''' Filled once by PrepareFormWebParts, with one web part collection per form page; FormWebParts
    ''' returns it as cached.
    ''' </summary>
    Private m_formWebParts As List(Of SPWebPartCollection) 'to cache the webpart collections
    Private m_parentWeb As SPWeb 'to store the parent web object
    Private m_rootFolder As SPFolder
    Private m_listXml As XmlElement 'to store list information
    ''' <summary>
    ''' Set only by the CSOM constructor; lists built from XML or from a title leave this and
    ''' m_clientContext as Nothing.
    ''' </summary>
    Private m_csomList As Microsoft.SharePoint.Client.List
    Private m_clientContext As Microsoft.SharePoint.Client.ClientContext
    ''' <summary>
    ''' Created on the first GetDefaultValues call and shared by both overloads, so both read
    ''' through the same instance.
    ''' </summary>
    Private m_metadataDefaults As MetadataDefaults
#End Region

    ''' <summary>
    ''' Builds the list from list XML. Defaults are applied first and LoadListXml runs last, so any
    ''' value the XML does not carry keeps the default from InitializeFieldsPerCall.
    ''' </summary>
    Friend Sub New(ByVal listXml As XmlElement, ByVal web As SPWeb)
        MyBase.New()
        Me.DateTimeMetadataValueKind = DateTimeKind.Utc
        InitializeFieldsPerCall()
        Me.m_parentWeb = web
        Me.m_listXml = listXml
        Me.LoadListXml(listXml)
    End Sub
    ''' <summary>
    ''' Builds the list from a CSOM List. m_parentWeb is assigned first because both the client
    ''' context lookup and LoadList read through ParentWeb; moving that assignment later would
    ''' dereference Nothing.
    ''' </summary>
    Friend Sub New(ByVal list As Microsoft.SharePoint.Client.List, ByVal web As SPWeb)
        MyBase.New()
        Me.DateTimeMetadataValueKind = DateTimeKind.Utc
        InitializeFieldsPerCall()
        Me.m_parentWeb = web
        Me.m_csomList = list
        Me.m_clientContext = Me.ParentWeb.ClientContext
        Me.LoadList(list)
    End Sub
    ''' <summary>
    ''' Creates a list known only by its title. Nothing is loaded, so ID stays an empty Guid and
    ''' every other setting keeps its default until something loads the list.
    ''' </summary>
    Friend Sub New(ByVal title As String, ByVal web As SPWeb)
        MyBase.New()
        Me.DateTimeMetadataValueKind = DateTimeKind.Utc
        InitializeFieldsPerCall()
        Me.m_title = title
        Me.m_parentWeb = web
        Me.m_listXml = Nothing
    End Sub
#Region " properties per call declaration "
    Public ReadOnly Property ParentWeb() As SPWeb
        Get
            Return m_parentWeb
        End Get
    End Property
    ' The parent web under the name the migrator engine (part 018) reads it.
    Public ReadOnly Property ParentListWeb() As SPWeb
        Get
            Return m_parentWeb
        End Get
    End Property
    ' The parent web's Url under the name the migrator engine (part 018) reads it.
    Public ReadOnly Property WebUrl() As String
        Get
            Return m_parentWeb.Url
        End Get
    End Property
    ''' <summary>
    ''' The list has no request manager of its own; every SOAP and CSOM call in this class goes
    ''' through the parent web's manager.
    ''' </summary>
    Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager
        Get
            Return m_parentWeb.RequestManager
        End Get
    End Property
    Public ReadOnly Property fieldsXml() As XmlElement
        Get
            Return m_fieldsXml
        End Get
    End Property
    ''' <summary>
    ''' Loads the field collection on first access and caches it. A load that leaves m_fields as
    ''' Nothing is tried again on the next access.
    ''' </summary>
    Public ReadOnly Property Fields() As SPFieldCollection
        Get
            If m_fields Is Nothing Then
                ' Below the SharePoint2010 family, fields come back as SOAP list XML and are
                ' parsed by LoadListXml. From that family on, CSOM field XML is parsed by
                ' LoadFields.
                If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                    Dim xml As XmlElement = ParentWeb.RequestManager.Soap.CollectFieldWithListId(Me.ParentWeb.Url, Me.ID, Me.Title, False)
                    LoadListXml(xml)
                Else
                    Dim listFieldXml As XmlElement = CType(ParentWeb.RequestManager.CSOM.CollectListFieldInformation(ParentWeb, ID.ToString()), XmlElement)
                    LoadFields(listFieldXml)
                End If
            End If
            Return m_fields
        End Get
    End Property
    ''' <summary>
    ''' Loads the views on first access. The collection is assigned before the request is sent, so
    ''' if SendRequest fails, the error is only logged and that collection is kept without being
    ''' requested again.
    ''' </summary>
    Public ReadOnly Property Views() As SPViewCollection
        Get
            Try
                If m_views Is Nothing Then
                    m_views = New SPViewCollection(ParentWeb.Url, Me)
                    ParentWeb.RequestManager.SendRequest(RequestType.CollectViewWithXmlResult, m_views, False, "")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Views", ex.Message)
            End Try
            Return m_views
        End Get
    End Property
    ''' <summary>
    ''' Loads content types on first access. ResetContentTypes clears the cache so that the next
    ''' access loads them again.
    ''' </summary>
    Public ReadOnly Property ContentTypes() As SPContentTypeCollection
        Get
            If m_contentTypes Is Nothing Then
                m_contentTypes = New SPContentTypeCollection(Me)
                m_contentTypes.LoadContentTypes()
            End If
            Return m_contentTypes
        End Get
    End Property
    Public ReadOnly Property CSOMList() As Microsoft.SharePoint.Client.List
        Get
            Return m_csomList
        End Get
    End Property
    Public Sub ResetContentTypes()
        Try
            m_contentTypes = Nothing
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "ResetContentTypes", ex.Message)
        End Try
    End Sub
    Public ReadOnly Property AllowDeletion() As Boolean
        Get
            Return m_allowDeletion
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the value last loaded from the server. The setter only queues the change,
    ''' so the getter keeps returning the old value until Update reloads the list.
    ''' </summary>
    Public Property AllowMultiResponses() As Boolean
        Get
            Return m_allowMultiResponses
        End Get
        Set(ByVal value As Boolean)
            SetAllowMultiResponse(value)
        End Set
    End Property
    Public Property ShowUser() As Boolean
        Get
            Return m_showUser
        End Get
        Set(ByVal value As Boolean)
            SetShowUser(value)
        End Set
    End Property
    ''' <summary>
    ''' Only the first value queued since the last Update is kept. A second set before Update finds
    ''' the key already present and is ignored.
    ''' </summary>
    Private Sub SetAllowMultiResponse(ByVal value As Boolean)
        Try
            If Not m_pendingUpdates.ContainsKey("AllowMultiResponses") Then
                m_pendingUpdates.Add("AllowMultiResponses", value)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "SetAllowMultiResponse", ex.Message)
        End Try
    End Sub
    Private Sub SetShowUser(ByVal value As Boolean)
        Try
            If Not m_pendingUpdates.ContainsKey("ShowUser") Then
                m_pendingUpdates.Add("ShowUser", value)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "SetAllowMultiResponse", ex.Message)
        End Try
    End Sub
    Public ReadOnly Property AnonymousPermMask() As Integer
        Get
            Return m_anonymousPermMask
        End Get
    End Property
    Public ReadOnly Property Author() As String
        Get
            Return m_author
        End Get
    End Property
    Public ReadOnly Property BaseType() As Integer
        Get
            Return m_baseType
        End Get
    End Property
    Public ReadOnly Property Created() As DateTime
        Get
            Return m_created
        End Get
    End Property
    Public ReadOnly Property InternalName() As String
        Get
            Return m_internalName
        End Get
    End Property
    Public ReadOnly Property DefaultViewUrl() As String
        Get
            Return m_defaultViewUrl
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Return m_description
        End Get
    End Property
    Public ReadOnly Property Direction() As String
        Get
            Return m_direction
        End Get
    End Property
    Public ReadOnly Property DocTemplateUrl() As String
        Get
            Return m_docTemplateUrl
        End Get
    End Property
    Public ReadOnly Property EmailInsertsFolder() As String
        Get
            Return m_emailInsertsFolder
        End Get
    End Property
    Public ReadOnly Property EnableAttachments() As Boolean
        Get
            Return m_enableAttachments
        End Get
    End Property
    ''' <summary>
    ''' Uses the loaded base type and server template. A title-only list has both at 0 and therefore
    ''' reports True.
    ''' </summary>
    Public ReadOnly Property CanItemContainAttachments() As Boolean
        Get
            Return Not (m_baseType = 4) And Not (m_serverTemplate = 102)
        End Get
    End Property
    Public ReadOnly Property EnableModeration() As Boolean
        Get
            Return m_enableModeration
        End Get
    End Property
    Public ReadOnly Property DraftVersionVisibility() As DraftVisibilityType
        Get
            Return m_draftVersionVisibility
        End Get
    End Property
    Public Property ModerationLanguageNeutral() As Boolean
        Get
            Return m_moderationLanguageNeutral
        End Get
        Set(ByVal value As Boolean)
            m_moderationLanguageNeutral = value
        End Set
    End Property
    ''' <summary>
    ''' Not touched by InitializeFieldsPerCall; every constructor sets it to Utc.
    ''' </summary>
    Public Property DateTimeMetadataValueKind() As DateTimeKind
    Public Property SuppressWarningForEmptyValue() As Boolean
        Get
            Return m_suppressWarningForEmptyValue
        End Get
        Set(ByVal value As Boolean)
            m_suppressWarningForEmptyValue = value
        End Set
    End Property
    Public ReadOnly Property EnableVersioning() As Boolean
        Get
            Return m_enableVersioning
        End Get
    End Property
    Public ReadOnly Property EntityName() As String
        Get
            Return Me.m_entityName
        End Get
    End Property
    Public ReadOnly Property EnableMinorVersion() As Boolean
        Get
            Return m_enableMinorVersion
        End Get
    End Property
    Public ReadOnly Property MajorVersionLimit() As Integer
        Get
            Return m_majorVersionLimit
        End Get
    End Property
    Public ReadOnly Property MajorWithMinorVersionsLimit() As Integer
        Get
            Return m_majorWithMinorVersionsLimit
        End Get
    End Property
    Public ReadOnly Property EnablePeopleSelector() As Boolean
        Get
            Return m_enablePeopleSelector
        End Get
    End Property
    Public ReadOnly Property EnableFolderCreation() As Boolean
        Get
            Return m_enableFolderCreation
        End Get
    End Property
    Public ReadOnly Property ExcludeFromOfflineClient() As Boolean
        Get
            Return m_excludeFromOfflineClient
        End Get
    End Property
    Public ReadOnly Property SendToLocationUrl() As String
        Get
            Return m_sendToLocationUrl
        End Get
    End Property
    Public ReadOnly Property OnQuickLaunch() As Boolean
        Get
            Return m_onQuickLaunch
        End Get
    End Property
    Public ReadOnly Property AllowContentTypes() As Boolean
        Get
            Return m_allowContentTypes
        End Get
    End Property
    Public ReadOnly Property EventSinkAssembly() As String
        Get
            Return m_eventSinkAssembly
        End Get
    End Property
    Public ReadOnly Property EventSinkClass() As String
        Get
            Return m_eventSinkClass
        End Get
    End Property
    Public ReadOnly Property EventSinkData() As String
        Get
            Return m_eventSinkData
        End Get
    End Property
    Public ReadOnly Property RequireCheckOut() As Boolean
        Get
            Return m_requireCheckOut
        End Get
    End Property
    Public ReadOnly Property Flags() As Integer
        Get
            Return m_flags
        End Get
    End Property
    Public ReadOnly Property IsHidden() As Boolean
        Get
            Return m_isHidden
        End Get
    End Property
    Public ReadOnly Property ID() As Guid
        Get
            Return m_id
        End Get
    End Property
    Public ReadOnly Property ImageUrl() As String
        Get
            Return m_imageUrl
        End Get
    End Property
    Public ReadOnly Property ItemCount() As Integer
        Get
            Return m_itemCount
        End Get
    End Property
    Public ReadOnly Property MaxItemsPerThrottledOperation() As Integer
        Get
            Return m_maxItemsPerThrottledOperation
        End Get
    End Property
    Public ReadOnly Property LastDeleted() As DateTime
        Get
            Return m_lastDeleted
        End Get
    End Property
    Public ReadOnly Property Modified() As DateTime
        Get
            Return m_modified
        End Get
    End Property
    Public ReadOnly Property MultipleDataList() As Boolean
        Get
            Return m_multipleDataList
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return m_name
        End Get
    End Property
    Public ReadOnly Property Ordered() As Boolean
        Get
            Return m_ordered
        End Get
    End Property
    Public ReadOnly Property ReadSecurity() As Integer
        Get
            Return m_readSecurity
        End Get
    End Property
    Public ReadOnly Property ServerTemplate() As Integer
        Get
            Return m_serverTemplate
        End Get
    End Property
    Public ReadOnly Property ThumbnailSize() As Integer
        Get
            Return m_thumbnailSize
        End Get
    End Property
    Public ReadOnly Property ClientContext() As Microsoft.SharePoint.Client.ClientContext
        Get
            Return m_clientContext
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Return m_title
        End Get
    End Property
    Public ReadOnly Property Version() As Integer
        Get
            Return m_version
        End Get
    End Property
    Public ReadOnly Property WebImageHeight() As Integer
        Get
            Return m_webImageHeight
        End Get
    End Property
    Public ReadOnly Property WebImageWidth() As Integer
        Get
            Return m_webImageWidth
        End Get
    End Property
    Public ReadOnly Property WriteSecurity() As Integer
        Get
            Return m_writeSecurity
        End Get
    End Property
    Public ReadOnly Property WebFullUrl() As String
        Get
            Return m_webFullUrl
        End Get
    End Property
    Public ReadOnly Property Locale() As Integer
        Get
            Return m_locale
        End Get
    End Property
    Public ReadOnly Property Language() As Integer
        Get
            Return m_language
        End Get
    End Property
    Public ReadOnly Property TimeZone() As Integer
        Get
            Return m_timeZone
        End Get
    End Property
    Public ReadOnly Property CalendarType() As Int16
        Get
            Return m_calendarType
        End Get
    End Property
    Public ReadOnly Property TimeFormat() As Boolean
        Get
            Return m_timeFormat
        End Get
    End Property
    Public ReadOnly Property ServerRelativeUrl() As String
        Get
            Return m_serverRelativeUrl
        End Get
    End Property
    Public ReadOnly Property OriginalServerRelativeUrl() As String
        Get
            Return m_originalServerRelativeUrl
        End Get
    End Property
    Public ReadOnly Property AbsoluteUrl() As String
        Get
            Return m_absoluteUrl
        End Get
    End Property
    Public Property DateTimeMask() As String
        Get
            Return Me.m_dateTimeMask
        End Get
        Set(ByVal value As String)
            Me.m_dateTimeMask = value
        End Set
    End Property

    Public Property UserValueType() As UserIDQueryType
        Get
            Return m_userValueType
        End Get
        Set(ByVal value As UserIDQueryType)
            m_userValueType = value
        End Set
    End Property

    Public Property FillInFieldAppend() As FillInFieldAppendType
        Get
            Return Me.m_fillInFieldAppend
        End Get
        Set(ByVal value As FillInFieldAppendType)
            m_fillInFieldAppend = value
        End Set
    End Property

    Public Property MaxTaxonomyCollectionResultSize() As Integer
        Get
            Return m_maxTaxonomyCollectionResultSize
        End Get
        Set(ByVal value As Integer)
            m_maxTaxonomyCollectionResultSize = value
        End Set
    End Property
    Public Property FolderIDCollection() As Dictionary(Of String, String)
        Get
            Return Me.m_folderIDCollection
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            Me.m_folderIDCollection = value
        End Set
    End Property
    Public Property IsDropOffLibrary() As Boolean
        Get
            Return m_isDropOffLibrary
        End Get
        Set(ByVal value As Boolean)
            m_isDropOffLibrary = value
        End Set
    End Property
    ''' <summary>
    ''' Fetched over CSOM only when the parent web reports a request executor handle, and then
    ''' cached. Without a handle, the getter returns whatever is cached, which may be Nothing.
    ''' </summary>
    Public ReadOnly Property EffectiveBasePermissions() As Microsoft.SharePoint.Client.BasePermissions
        Get
            If ParentWeb.IsRequestExecutorHandleAvailable Then
                If m_effectiveBasePermissions Is Nothing Then
                    m_effectiveBasePermissions = ParentWeb.RequestManager.CSOM.GetEffectivePermissions(ParentWeb, ID)
                End If
            End If
            Return m_effectiveBasePermissions
        End Get
    End Property
    Public ReadOnly Property ValidationMessage() As String
        Get
            Return m_validationMessage
        End Get
    End Property
    Public Property IsLoadSubItemsMetadata() As Boolean
        Get
            Return m_isLoadSubItemsMetadata
        End Get
        Set(ByVal value As Boolean)
            m_isLoadSubItemsMetadata = value
        End Set
    End Property
    ''' <summary>
    ''' The first read triggers PrepareFormWebParts. If that fails partway, the partly filled list
    ''' is kept and is not prepared again.
    ''' </summary>
    Public ReadOnly Property FormWebParts() As List(Of SPWebPartCollection)
        Get
            If m_formWebParts Is Nothing Then
                PrepareFormWebParts()
            End If
            Return m_formWebParts
        End Get
    End Property
#End Region

#Region " fields per call declaration "
    ''' <summary>
    ''' Runs only from the constructors. Settings a loader does not overwrite keep these values, for
    ''' example a throttling limit of 5000 and "/" for both the web URL and the server-relative URL.
    ''' m_pendingUpdates and the content-type cache are not reset here.
    ''' </summary>
    Private Sub InitializeFieldsPerCall()
        m_fieldsXml = Nothing
        m_fields = Nothing
        m_views = Nothing
        m_allowDeletion = False
        m_allowMultiResponses = False
        m_anonymousPermMask = Nothing
        m_author = String.Empty
        m_baseType = Nothing
        m_enablePeopleSelector = False
        m_enableFolderCreation = False
        m_excludeFromOfflineClient = False
        m_sendToLocationUrl = String.Empty
        m_created = Nothing
        m_defaultViewUrl = String.Empty
        m_description = String.Empty
        m_direction = String.Empty
        m_docTemplateUrl = String.Empty
        m_emailInsertsFolder = String.Empty
        m_enableAttachments = False
        m_enableModeration = False
        m_enableVersioning = False
        m_enableMinorVersion = False
        m_eventSinkAssembly = String.Empty
        m_requireCheckOut = False
        m_eventSinkClass = String.Empty
        m_eventSinkData = String.Empty
        m_flags = Nothing
        m_isHidden = False
        m_id = Nothing
        m_imageUrl = String.Empty
        m_itemCount = Nothing
        m_maxItemsPerThrottledOperation = 5000
        m_lastDeleted = Nothing
        m_modified = Nothing
        m_multipleDataList = False
        m_name = String.Empty
        m_ordered = False
        m_readSecurity = Nothing
        m_reservedText = String.Empty
        m_serverTemplate = Nothing
        m_showUser = False
        m_thumbnailSize = Nothing
        m_title = String.Empty
        m_version = Nothing
        m_webImageHeight = Nothing
        m_webImageWidth = Nothing
        m_writeSecurity = Nothing
        m_webFullUrl = "/"
        m_locale = 1033
        m_language = 1033
        m_timeZone = -330
        m_serverRelativeUrl = "/"
        m_entityName = String.Empty
    End Sub
#End Region

    ''' <summary>
    ''' Copies the CSOM list's properties, then derives the list's URLs from DefaultViewUrl. m_name
    ''' and m_title both take the list Title.
    ''' </summary>
    Private Sub LoadList(ByVal list As Microsoft.SharePoint.Client.List)
        Me.m_baseType = list.BaseType
        Me.m_created = list.Created
        Me.m_defaultViewUrl = list.DefaultViewUrl
        Me.m_description = list.Description
        Me.m_direction = list.Direction
        Me.m_docTemplateUrl = list.DocumentTemplateUrl
        Me.m_enableAttachments = list.EnableAttachments
        Me.m_enableModeration = list.EnableModeration
        Me.m_enableVersioning = list.EnableVersioning
        Me.m_enableMinorVersion = list.EnableMinorVersions
        Me.m_requireCheckOut = list.ForceCheckout
        Me.m_enableFolderCreation = list.EnableFolderCreation
        Me.m_isHidden = list.Hidden
        Me.m_id = list.Id
        Me.m_imageUrl = list.ImageUrl
        Me.m_itemCount = list.ItemCount
        Me.m_lastDeleted = Now()
        Me.m_modified = list.LastItemModifiedDate
        Me.m_multipleDataList = list.MultipleDataList
        Me.m_name = list.Title
        Me.m_title = list.Title
        Me.m_webFullUrl = list.ParentWebUrl

        Try
            If Not String.IsNullOrEmpty(m_defaultViewUrl) Then
                ' Cuts off the view page. For example, "/sites/a/Shared
                ' Documents/Forms/AllItems.aspx" becomes "/sites/a/Shared Documents/Forms", and
                ' the next step removes "/Forms" to leave the list folder.
                Me.m_serverRelativeUrl = m_defaultViewUrl.Substring(0, DefaultViewUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                If m_serverRelativeUrl.EndsWith("/Forms") Then
                    Me.m_serverRelativeUrl = m_serverRelativeUrl.Substring(0, m_serverRelativeUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                End If
                Dim relativeUrl As String = Me.m_serverRelativeUrl
                ' OriginalServerRelativeUrl keeps the list folder itself, for example
                ' "/sites/a/Shared Documents". m_serverRelativeUrl then drops one more segment and
                ' becomes "/sites/a"; "/sites/a/Lists/Tasks" drops the Lists segment too. A library
                ' at the server root, "/Shared Documents/Forms/AllItems.aspx", leaves an empty
                ' string, which is then set to "/".
                Me.m_originalServerRelativeUrl = relativeUrl
                If Not String.IsNullOrEmpty(Me.m_serverRelativeUrl) Then
                    Me.m_serverRelativeUrl = Me.m_serverRelativeUrl.Substring(0, Me.m_serverRelativeUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                    ' The Lists segment is removed only when what remains is not the web's own
                    ' URL, so a web whose URL itself ends in "/Lists" is not cut further.
                    If Me.m_serverRelativeUrl.EndsWith("/Lists", StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(Me.m_serverRelativeUrl, Me.m_webFullUrl, StringComparison.InvariantCultureIgnoreCase) Then
                        Me.m_serverRelativeUrl = Me.m_serverRelativeUrl.Substring(0, Me.m_serverRelativeUrl.LastIndexOf("/", StringComparison.InvariantCultureIgnoreCase)).Trim()
                    End If
                End If
                If String.IsNullOrEmpty(Me.m_serverRelativeUrl) Then
                    Me.m_serverRelativeUrl = "/"
                End If
                ' When the parent web Url ends with the web's server-relative URL, that suffix is
                ' removed to leave the host part, and the list folder is appended. For example, a
                ' web Url ending in "/sites/a" plus "/sites/a/Shared Documents" gives the host
                ' followed by "/sites/a/Shared Documents". Otherwise the folder is appended to the
                ' full web Url.
                If ParentWeb.Url.EndsWith(Me.m_webFullUrl, True, System.Globalization.CultureInfo.InvariantCulture) Then
                    Me.m_absoluteUrl = ParentWeb.Url.Remove(ParentWeb.Url.LastIndexOf(Me.m_webFullUrl, StringComparison.InvariantCultureIgnoreCase)) + relativeUrl
                Else
                    Me.m_absoluteUrl = ParentWeb.Url + relativeUrl
                End If
            End If
        Catch ex As Exception
            ' When parsing fails, the URLs keep their defaults or whatever was already assigned;
            ' the list itself still loads.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Load", "Parsing relative URL", ex.Message)
        End Try
        ' Field preparation over CSOM runs only for families newer than SharePoint2007.
        ' m_allowContentTypes and m_onQuickLaunch are passed to that call.
        If ParentWeb.Version.Family > SPVersionFamily.SharePoint2007 Then
            PrepareSPFields()
        End If
    End Sub

    Private Function GetListDateTimeMetadata() As String
        Return ParentWeb.RequestManager.CSOM.GetListDateTimeMetadata(ParentWeb, Me.ID)
    End Function

    ''' <summary>
    ''' Parses the Fields child of the XML into a new SPFieldCollection that replaces any earlier
    ''' one. An XML with no child nodes leaves m_fields untouched. A field that fails to parse is
    ''' logged with its XML and skipped, and the remaining fields still load.
    ''' </summary>
    Private Sub LoadFields(ByVal listXml As XmlNode)
        If listXml.ChildNodes.Count > 0 Then
            Dim listFieldXml As XmlNode = listXml("Fields")
            m_fields = New SPFieldCollection(Me)
            Dim field As SPField = Nothing
            Try
                If Not listFieldXml Is Nothing Then
                    m_fieldsXml = CType(listFieldXml, XmlElement)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "LoadFields", "Preparing spfieldsxml", ex.Message)
            End Try
            For Each fieldNodes As XmlElement In listFieldXml.ChildNodes
                Try
                    field = New SPField(Me, fieldNodes, CType(listXml, XmlElement))
                    m_fields.AddField(field)
                    If field.InternalName = "_ModerationStatus" Then
                        m_moderationStatusText = New Dictionary(Of Int32, String)
                        Try
                            For Each moderationStatusinfoNode As XmlElement In fieldNodes.Item("CHOICES")
                                Dim moderationNodeString As String = moderationStatusinfoNode.InnerText.Trim()
                                ' Each choice has the form "number;#text". For example,
                                ' "2;#Pending" yields the key 2. A choice without ";#" makes
                                ' Substring throw, and the catch below then abandons the choices
                                ' that are left.
                                Dim moderationvalue As Integer = System.Convert.ToInt32(moderationNodeString.Substring(0, moderationNodeString.IndexOf(";#")))
                                Dim moderationText As String = SPUtility.TrimTaggedID(moderationNodeString)
                                m_moderationStatusText.Add(moderationvalue, moderationText)
                            Next
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Load", "Fetching moderation status information", ex.Message)
                        End Try
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Load", "Preparing sp fields from csom list", ex.Message, fieldNodes.OuterXml)
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Role definitions are read only for the SharePoint2003 family, and only once. For every other
    ''' family m_roleDefinitions stays Nothing, so RoleDefinitions returns Nothing there.
    ''' </summary>
    Private Sub PrepareRoleDefinitions()
        Try
            'cannot throw exception here for unsupported versions for securitytrimming
            If m_roleDefinitions Is Nothing AndAlso ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                Dim listAssociatePermissionXML As XmlNode = RequestManager.Soap.CollectAssociatePermissions(ParentWeb.Url, Title)

                LoadRoleDefinitions(listAssociatePermissionXML)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "PrepareRoleDefinitions-list", ex.Message)
        End Try
    End Sub
    Private Sub PrepareSPFields()
        ParentWeb.RequestManager.CSOM.PrepareSPField(ParentWeb, Me.ID, m_allowContentTypes, m_onQuickLaunch)
    End Sub
    ''' <summary>
    ''' Reads each child of the first child node as one permission entry and converts its Mask into
    ''' both SPRights and a base permission. An entry with UserLogin is stored as a user login;
    ''' otherwise RoleName is used.
    ''' </summary>
    Private Sub LoadRoleDefinitions(ByVal rolenode As XmlNode)
        Try
            If Not rolenode Is Nothing Then
                m_roleDefinitions = New SPRoleDefinitionCollection(ParentWeb)
                Dim _roledef As SPRoleDefinition = Nothing
                For Each rolexml As XmlElement In rolenode.FirstChild.ChildNodes
                    Try
                        Dim roledefrequestresult As RoleDefinitionRequestResult = Nothing
                        If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                            ' CInt needs Mask to be numeric. A missing or non-numeric Mask throws,
                            ' and only that entry is logged and skipped.
                            Dim _mask As SPRights = CType(CInt(rolexml.GetAttribute("Mask")), SPRights)
                            Dim _basePermission As SPBasePermission = SPUtility.ConvertRightsToBasePermission(_mask)
                            If rolexml.HasAttribute("UserLogin") Then
                                roledefrequestresult = New RoleDefinitionRequestResult(CType(rolexml.GetAttribute("MemberID"), Long), rolexml.GetAttribute("UserLogin"), "", SPRoleType.None, _basePermission, _mask)
                                roledefrequestresult.IsUserLogin = True
                            Else
                                roledefrequestresult = New RoleDefinitionRequestResult(CType(rolexml.GetAttribute("MemberID"), Long), rolexml.GetAttribute("RoleName"), "", SPRoleType.None, _basePermission, _mask)
                                roledefrequestresult.IsUserLogin = False
                            End If

                            _roledef = New SPRoleDefinition(ParentWeb, roledefrequestresult)
                            m_roleDefinitions.AddToCollection(_roledef)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "LoadRoleDefinitions-node parsing", ex.Message)
                    Finally
                        rolenode = Nothing
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "LoadRoleDefinitions-list", ex.Message)
        End Try
    End Sub
    Public ReadOnly Property RoleDefinitions() As SPRoleDefinitionCollection
        Get
            PrepareRoleDefinitions()
            Return m_roleDefinitions
        End Get
    End Property
    ''' <summary>
    ''' Drops the cached fields. Only the SharePoint2007 family reloads them at once, after
    ''' UpdateContentDatabase; other families reload lazily on the next Fields access.
    ''' </summary>
    Public Sub ResetFieldCollection()
        Try
            m_fields = Nothing
            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 Then
                ParentWeb.RequestManager.Soap.UpdateContentDatabase()
                Dim xml As XmlElement = ParentWeb.RequestManager.Soap.CollectFieldWithListId(Me.ParentWeb.Url, Me.ID, Me.Title, False)
                LoadListXml(xml)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "ResetFieldCollection", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' From the SharePoint2010 family on, this asks CSOM. For SharePoint2003 it reads the SOAP list
    ''' metadata, where InheritedSecurity False means the permissions are unique. Any other family,
    ''' including SharePoint2007, gets False.
    ''' </summary>
    Public Function HasUniqueRoleAssignment() As Boolean
        Dim flag As Boolean = False
        If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
            Return ParentWeb.RequestManager.CSOM.HasUniqueRoleAssignment(ParentWeb, ID)
        ElseIf ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
            Dim listMetadata As _sListMetadata = ParentWeb.RequestManager.Soap.GetListMetadata(Me.ParentWeb.Url, Me.Title)
            Return listMetadata.InheritedSecurity = False
        Else
            Return flag
        End If
    End Function
    Public Function GetListViewWebParts(ByVal url As String) As XmlNode
        Return RequestManager.Soap.GetWebParts(ParentWeb.Url, url)
    End Function
    ''' <summary>
    ''' Returns the string produced by the CSOM helper, with this list passed as the target.
    ''' </summary>
    Public Function AssociateSiteColumns(ByVal siteColumns As List(Of String)) As String
        Return RequestManager.CSOM.AssociateSiteColumnsToList(Me, siteColumns)
    End Function
    ''' <summary>
    ''' Returns the form page file names, or whatever was collected before an error, which is logged
    ''' against AbsoluteUrl.
    ''' </summary>
    Public Function GetFormPages() As List(Of String)
        Dim m_form As Forms = Nothing
        Dim formUrls As New List(Of String)
        Try
            If ParentWeb.Version.Family < SPVersionFamily.SharePoint2010 Then
                m_form = New Forms
                m_form.Url = HttpRequestManager.GetManagementUrl(ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.Forms)
                m_form.Credentials = RequestManager.Credentials
                RequestManager.AssociateCredentialConfiguration(m_form, ParentWeb.Url)
                Dim FormsXml As XmlNode = m_form.GetFormCollection(Title)
                For Each node As XmlNode In FormsXml.ChildNodes
                    ' New forms are left out. A node without Type or Url throws, ending the loop
                    ' with the names gathered so far.
                    If node.Attributes("Type").Value <> "NewForm" Then
                        Dim url As String = node.Attributes("Url").Value
                        ' Keeps only the file name, so a Url ending in "/Forms/EditForm.aspx"
                        ' yields "EditForm.aspx".
                        url = url.Substring((url.LastIndexOf("/") + 1S))
                        formUrls.Add(url)
                    End If
                Next
            Else
                formUrls = ParentWeb.RequestManager.CSOM.CollectSharePoint2010FormsUrls(Me.ParentWeb, Me.ID, OriginalServerRelativeUrl)

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetFormPages", ex.Message, Me.AbsoluteUrl)
        End Try
        Return formUrls
    End Function
    ''' <summary>
    ''' Copies each web part listed in webPartCollection from the source page to the target page on
    ''' this list's web. For each part it reads the part's XML from the source, repoints any list
    ''' reference to the same-titled list in targetWeb, and adds the part to the target page. Parts
    ''' that cannot be placed go into FailedWebparts. The returned text joins the error messages and
    ''' is empty when every part succeeded.
    ''' </summary>
    Public Function CreateWebPart(ByVal sourceWeb As SPWeb, ByVal targetWeb As SPWeb, ByVal sourceFileUrl As String, ByVal targetFileUrl As String, ByVal webPartCollection As XmlNode, ByRef FailedWebparts As List(Of WebpartDetails)) As Object

        Dim webPartManager As WebPartPagesWebService = Nothing
        Dim destWebPartManager As WebPartPagesWebService = Nothing
        Dim sl As SPList = Nothing
        Dim dl As SPList = Nothing
        Dim webPartXml As String = String.Empty
        Dim errorMessage As Object = String.Empty
        Dim webwebpartname As String = String.Empty
        Dim canCreateWebPart As Boolean = True
        ' FailedWebparts is ByRef and is replaced at the start, so the caller gets a fresh list
        ' even when the method fails before the loop.
        FailedWebparts = New List(Of WebpartDetails)
        Dim zoneCollection As List(Of WebPartZoneDetails) = Nothing
        Try

            ' Two service clients are used: one reads from the source web with the source
            ' credentials, and the other writes to this list's web with this web's credentials.
            webPartManager = New WebPartPagesWebService
            webPartManager.Url = HttpRequestManager.GetManagementUrl(sourceWeb.Url, HttpRequestManager.SPWebServiceManagementName.WebPart)
            webPartManager.Credentials = sourceWeb.RequestManager.Credentials
            sourceWeb.RequestManager.AssociateCredentialConfiguration(webPartManager, sourceWeb.Url)
            destWebPartManager = New WebPartPagesWebService
            destWebPartManager.Url = HttpRequestManager.GetManagementUrl(ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.WebPart)
            destWebPartManager.Credentials = RequestManager.Credentials
            RequestManager.AssociateCredentialConfiguration(destWebPartManager, ParentWeb.Url)
            For Each p_webPart As XmlNode In webPartCollection
                Dim webPartID As String = p_webPart.Attributes("ID").Value
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Create web part", sourceFileUrl, targetFileUrl, webPartID)
                ' For parts in these two namespaces, the title comes from the zone details of the
                ' source page. Other parts take it from their Title element.
                If p_webPart.NamespaceURI.Equals("http://schemas.microsoft.com/WebPart/v3", StringComparison.InvariantCultureIgnoreCase) Or p_webPart.NamespaceURI.Equals("http://microsoft.com/sharepoint/webpartpages", StringComparison.InvariantCultureIgnoreCase) Then
                    If zoneCollection Is Nothing Then
                        ' The zone details are fetched by PfsbjZ only once, for the first part in
                        ' these namespaces, and are reused for titles and placement of every later
                        ' part.
                        zoneCollection = PfsbjZ(sourceWeb, sourceFileUrl)
                    End If
                    If zoneCollection IsNot Nothing Then
                        ' Matches the zone entry by web part ID, ignoring case, because the Guid
                        ' string and the ID attribute may differ in case.
                        Dim webPartTitle = From c As WebPartZoneDetails In zoneCollection Where String.Equals(c.WebPartID.ToString(), webPartID, StringComparison.InvariantCultureIgnoreCase) Select c.Title
                        If webPartTitle IsNot Nothing AndAlso webPartTitle.Count > 0 Then
                            webwebpartname = webPartTitle.First
                        End If
                    End If
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Create web part", "Webpart title", webwebpartname)
                Else
                    If Not IsNothing(p_webPart.Item("Title")) Then
                        webwebpartname = p_webPart.Item("Title").InnerText
                    End If

                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Create web part", "Webpart title - else", webwebpartname)

                End If
                ' Servers newer than the SharePoint2003 family are read with GetWebPart2 and the
                ' Version3 behavior; older ones use GetWebPart.
                If (sourceWeb.RequestManager.VersionFamily > SPVersionFamily.SharePoint2003) Then
                    webPartXml = webPartManager.GetWebPart2(sourceFileUrl, New Guid(webPartID), Storage.Shared, SPWebServiceBehavior.Version3)
                Else
                    webPartXml = webPartManager.GetWebPart(sourceFileUrl, New Guid(webPartID), Storage.Shared)
                End If
                Dim x As New XmlDocument
                x.LoadXml(webPartXml)

                ' An older-format part names its list in a ListName element under the root,
                ' holding a Guid. The source list is found by that Guid, and the target list by
                ' the source list's title.
                If Not x.DocumentElement("ListName") Is Nothing AndAlso Not x.DocumentElement("ListName").InnerText Is Nothing Then
                    sl = sourceWeb.Lists(New Guid(x.DocumentElement("ListName").InnerText))
                    If Not sl Is Nothing Then
                        dl = targetWeb.Lists(sl.Title)
                    End If
                End If
                ' Newer-format parts keep their settings as property elements. ListName, ListId or
                ' LibraryGuid can hold either a Guid or a list title, and each is resolved in the
                ' same way.
                Dim list As XmlNodeList = x.GetElementsByTagName("properties")
                If Not list Is Nothing And list.Count > 0 Then
                    For Each node As XmlNode In list(0).ChildNodes
                        If Not node.Attributes("name") Is Nothing Then
                            Dim newGuid As Guid
                            Dim attribute As XmlNode = node
                            If (node.Attributes("name").Value.Equals("ListName") Or node.Attributes("name").Value.Equals("ListId") Or node.Attributes("name").Value.Equals("LibraryGuid")) And attribute.InnerText IsNot String.Empty Then
                                If Guid.TryParse(attribute.InnerText, newGuid) Then
                                    sl = sourceWeb.Lists(New Guid(node.InnerText))
                                Else
                                    sl = sourceWeb.Lists(attribute.InnerText)
                                End If

                                If Not sl Is Nothing Then
                                    dl = targetWeb.Lists(sl.Title)
                                End If
                            End If
                        End If
                    Next
                End If

                ' Nothing is rewritten unless a matching list exists on the target web. A part
                ' that references no list passes through unchanged.
                If Not dl Is Nothing Then
                    If list IsNot Nothing AndAlso list.Count > 0 Then
                        ' Points the newer-format part at the target list: the ID in upper case,
                        ' ListId in braces, the list folder URL, the target's default view, and
                        ' the target web ID.
                        SPUtility.SetAttributeValueV3webparts(list, "ListName", dl.ID.ToString().ToUpper())
                        SPUtility.SetAttributeValueV3webparts(list, "ListId", "{" & dl.ID.ToString().ToUpper() & "}")
                        SPUtility.SetAttributeValueV3webparts(list, "TitleUrl", dl.OriginalServerRelativeUrl)
                        SPUtility.SetAttributeValueV3webparts(list, "ViewGuid", dl.Views.DefaultView.ID.ToString().ToUpper())
                        SPUtility.SetAttributeValueV3webparts(list, "WebId", dl.ParentWeb.ID.ToString().ToUpper())
                    Else
                        ' For the older format, when the mapped target list is this very list, the
                        ' part is not added and is reported as failed. Otherwise ListName is set
                        ' to the braced target list ID.
                        Dim listid As String = "{" & ID.ToString() & "}"
                        Dim targetListid As String = "{" & dl.ID.ToString() & "}"
                        If String.Equals(listid, targetListid, StringComparison.InvariantCultureIgnoreCase) Then
                            canCreateWebPart = False
                        End If
                        x.DocumentElement("ListName").InnerText = "{" & dl.ID.ToString() & "}"
                    End If
                ElseIf Not sl Is Nothing AndAlso dl Is Nothing Then
                    ' The source list was found but the target web has no list with that title, so
                    ' the part is reported as failed instead of pointing at a list that does not
                    ' exist.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPlist", "CreateWebPart", "Unable to get the Referenced List[" & sl.Title & "] from the Destination Web")
                    canCreateWebPart = False
                End If
                Try
                    If canCreateWebPart Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Create web part", "Can create", "true")
                        Dim flag As Boolean
                        ' The part goes into the same zone and index as on the source page when
                        ' its ID is in the zone details. Otherwise, or when there are no zone
                        ' details, it is added without a zone.
                        If Not zoneCollection Is Nothing Then
                            flag = False
                            For Each zone As WebPartZoneDetails In zoneCollection
                                If webPartID = zone.WebPartID.ToString() Then
                                    destWebPartManager.AddWebPartToZone(targetFileUrl, x.OuterXml, Storage.Shared, zone.ZoneID, zone.ZoneIndex)
                                    flag = True
                                    Exit For
                                End If
                            Next
                            If Not flag Then
                                destWebPartManager.AddWebPart(targetFileUrl, x.OuterXml, Storage.Shared)
                            End If

                        Else
                            destWebPartManager.AddWebPart(targetFileUrl, x.OuterXml, Storage.Shared)
                        End If
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Create web part", "Can create", "false")
                        ' Records the title, the source zone and index when known, and the final
                        ' XML, so that the caller has what it needs to place the part by other
                        ' means.
                        Dim faildwebpartdetails As New WebpartDetails
                        faildwebpartdetails.Title = webwebpartname
                        If Not zoneCollection Is Nothing Then
                            For Each zone As WebPartZoneDetails In zoneCollection
                                If String.Equals(zone.WebPartID.ToString(), webPartID) Then
                                    faildwebpartdetails.ZoneID = zone.ZoneID
                                    faildwebpartdetails.ZoneIndex = zone.ZoneIndex.ToString()
                                End If
                            Next
                        End If

                        faildwebpartdetails.Xml = x.OuterXml

                        FailedWebparts.Add(faildwebpartdetails)
                        errorMessage += "[" & webwebpartname & "]" & " Webpart could not be created" & vbNewLine
                        ' Resets the flag so that this part's refusal does not block the next part
                        ' in the loop.
                        canCreateWebPart = True
                    End If

                Catch soapex As System.Web.Services.Protocols.SoapException
                    ' A SOAP fault from adding the part appends the fault detail to the result and
                    ' records the part as failed, with the same details as a refused part.
                    errorMessage += soapex.Detail.InnerText & vbNewLine
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("Splist", "CreateWebPart-e4", soapex.Detail.InnerText, webwebpartname, x.OuterXml)

                    Dim faildwebpartdetails As New WebpartDetails
                    faildwebpartdetails.Title = webwebpartname
                    If Not zoneCollection Is Nothing Then
                        For Each zone As WebPartZoneDetails In zoneCollection
                            If String.Equals(zone.WebPartID.ToString(), webPartID) Then
                                faildwebpartdetails.ZoneID = zone.ZoneID
                                faildwebpartdetails.ZoneIndex = zone.ZoneIndex.ToString()
                            End If
                        Next
                    End If

                    faildwebpartdetails.Xml = x.OuterXml

                    FailedWebparts.Add(faildwebpartdetails)
                    Exit Try
                Catch ex As Exception
                    ' Any other error is logged and added to the message, but the part is not
                    ' added to FailedWebparts.
                    errorMessage += ex.Message + vbNewLine
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPlist", "CreateWebPart-e3", ex.Message, webwebpartname, x.OuterXml)
                Finally
                    ' Clears the source and target lists after each part, so the next part does
                    ' not inherit the previous part's list mapping.
                    sl = Nothing
                    dl = Nothing
                End Try
            Next
        Catch ex1 As System.Web.Services.Protocols.SoapException
            ' An error outside the per-part handling, such as while setting up the services or
            ' reading a part, ends the whole loop; the parts already added remain on the target
            ' page.
            errorMessage += ex1.Detail.InnerText
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPlist", "CreateWebPart-e2", ex1.Detail.InnerText, webwebpartname, targetFileUrl)

        Catch ex As Exception
            errorMessage += ex.Message
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "CreateWebPart-e1", ex.Message, targetFileUrl)
        Finally
            webPartManager.Dispose()
            destWebPartManager.Dispose()
            zoneCollection = Nothing
        End Try
        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Create web part", "end")
        Return errorMessage
    End Function
    Public Function GetWebPartDocument(ByVal fileUrl As String, ByVal webPartID As String) As String
        Return RequestManager.Soap.GetWebPartDocument(ParentWeb.Url, fileUrl, webPartID)
    End Function
    ''' <summary>
    ''' Asks SOAP for the list's form pages, then loads each page's web parts into its own
    ''' collection, in the order the pages were returned.
    ''' </summary>
    Private Sub PrepareFormWebParts()
        m_formWebParts = New List(Of SPWebPartCollection)
        Dim formPageList As List(Of String) = RequestManager.Soap.GetFormPages(ParentWeb.Url, ID.ToString(), AbsoluteUrl)

        For Each formPage As String In formPageList
            Dim pageComponentList As XmlNode = RequestManager.Soap.GetWebParts(ParentWeb.Url, formPage)
            Dim webPartCollection As New SPWebPartCollection(pageComponentList, ParentWeb, formPage)
            m_formWebParts.Add(webPartCollection)
        Next
    End Sub
    ''' <summary>
    ''' Overlays the schema's settings on the loaded values. The current value is passed to
    ''' SPUtility.ConvertToBoolean next to each schema value.
    ''' </summary>
    Private Sub ApplyListProperties(ByVal properties As Pelvera.SharePoint.Remoting.Schema.ListPropertiesSchema)
        m_enableAttachments = SPUtility.ConvertToBoolean(properties.EnableAttachments, m_enableAttachments)
        m_enableVersioning = SPUtility.ConvertToBoolean(properties.EnableVersioning, m_enableVersioning)
        m_enableMinorVersion = SPUtility.ConvertToBoolean(properties.EnableMinorVersion, m_enableMinorVersion)
        m_enableModeration = SPUtility.ConvertToBoolean(properties.EnableModeration, m_enableModeration)
        m_allowMultiResponses = SPUtility.ConvertToBoolean(properties.AllowMultiResponses, m_allowMultiResponses)
        m_requireCheckOut = SPUtility.ConvertToBoolean(properties.RequireCheckout, m_requireCheckOut)
        Dim parsedVersion As Integer
        ' Version changes only when the schema value converts to text that parses as an integer;
        ' Nothing or non-numeric text keeps the current version.
        If Integer.TryParse(System.Convert.ToString(properties.Version), parsedVersion) Then
            m_version = parsedVersion
        End If
    End Sub
    ''' <summary>
    ''' Returns a new folder object at the list's own folder URL on every call; nothing is cached.
    ''' </summary>
    Public ReadOnly Property Root() As SPFolder
        Get
            Return New SPFolder(String.Empty, OriginalServerRelativeUrl, Nothing, Me)
        End Get
    End Property

    ''' <summary>
    ''' From the SharePoint2010 family on, the ID comes from CSOM. On older families it is looked up
    ''' in ContentTypes using the first cached default ID. Any exception is swallowed, and the
    ''' property then returns Nothing.
    ''' </summary>
    Public ReadOnly Property GetDefaultContentTypeID() As String
        Get
            Try
                If ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
                    If Me.m_defaultContentTypeIds Is Nothing Then
                        Me.m_defaultContentTypeIds = New List(Of String)
                        Dim m_defaultctype As String = String.Empty
                        Me.m_defaultContentTypeIds.AddRange(m_defaultctype.Split(","c))
                    End If
                    Dim m_defaultctypeobj As SPContentType = Me.ContentTypes(Me.m_defaultContentTypeIds(0))
                    Return m_defaultctypeobj.ID
                Else
                    Return ParentWeb.RequestManager.CSOM.GetListDefaultContentType(Me.m_clientContext, Me.ID)
                End If
            Catch ex As Exception
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Resolves the default content type once and caches it. From the SharePoint2010 family on, the
    ''' ID comes from CSOM and is looked up in ContentTypes. If the lookup yields Nothing, the next
    ''' call tries again; errors are swallowed and return the cached value.
    ''' </summary>
    Public ReadOnly Property GetDefaultContentType() As SPContentType
        Get
            Try
                If m_defaultContentType Is Nothing Then
                    Dim defaultContentTypeID As String = String.Empty
                    If ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
                        Dim defaultContentTypes As String = String.Empty
                        If Not String.IsNullOrEmpty(defaultContentTypes) Then
                            If defaultContentTypes.Contains(",") Then
                                defaultContentTypeID = defaultContentTypes.Split(","c)(0)
                            Else
                                defaultContentTypeID = defaultContentTypes
                            End If
                        End If
                    Else
                        defaultContentTypeID = ParentWeb.RequestManager.CSOM.GetListDefaultContentType(Me.m_clientContext, Me.ID)
                    End If
                    m_defaultContentType = Me.ContentTypes.GetContentTypeByID(defaultContentTypeID)
                End If
            Catch ex As Exception

            End Try


            Return m_defaultContentType
        End Get
    End Property
    ''' <summary>
    ''' Returns the folder's default metadata from the shared MetadataDefaults instance; on an error
    ''' it returns an empty dictionary.
    ''' </summary>
    Public Function GetDefaultValues(folder As SPFolder) As Dictionary(Of String, String)
        Dim defaultvaluecollection As New Dictionary(Of String, String)
        Try

            If Me.m_metadataDefaults Is Nothing Then
                Me.m_metadataDefaults = New MetadataDefaults(Me)
            End If
            defaultvaluecollection = Me.m_metadataDefaults.GetDefaultMetadata(folder)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetDefaultValues", ex.Message)
        End Try

        Return defaultvaluecollection
    End Function
    ''' <summary>
    ''' Refreshes only when the fields have already been loaded. It clears the existing collection
    ''' and reloads through SOAP whatever the version family.
    ''' </summary>
    Friend Sub Reload()
        Try
            If m_fields IsNot Nothing Then
                m_fields.Clear()
                Dim listxml As XmlElement = ParentWeb.RequestManager.Soap.CollectFieldWithListId(Me.ParentWeb.Url, Me.ID, Me.Title, False)
                LoadListXml(listxml)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Reload", "Library is reloaded afresh successfully")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Reload", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a full URL into a server-relative one before building the file. For example, the web
    ''' Url followed by "/Docs/a.txt" becomes "/Docs/a.txt"; with a ServerRelativeUrl of "/sites/a"
    ''' it becomes "/sites/a/Docs/a.txt", and the name is "a.txt". A URL that does not start with
    ''' the web Url is used as given.
    ''' </summary>
    Public Function GetFile(ByVal url As String) As SPFile
        Dim relativeUrl As String = url
        If (relativeUrl.StartsWith(Me.ParentWeb.Url, StringComparison.InvariantCultureIgnoreCase)) Then
            relativeUrl = relativeUrl.Substring(Me.ParentWeb.Url.Length)
            If ServerRelativeUrl <> "/" Then
                relativeUrl = ServerRelativeUrl + relativeUrl
            End If
        End If
        ' When the URL has no "/", LastIndexOf returns -1, so the whole string becomes the name.
        Dim fileName As String = relativeUrl.Substring(relativeUrl.LastIndexOf("/") + 1S)
        Return GetFastFile(fileName, relativeUrl)
    End Function
    Public Function GetFile(ByVal fileNode As XmlNode) As SPFile
        Return New SPFile(CType(fileNode, XmlElement), Nothing, Me)
    End Function
    ''' <summary>
    ''' Uses the same URL conversion as GetFile, with the last segment as the folder name.
    ''' </summary>
    Public Function GetFolder(ByVal url As String) As SPFolder
        Dim relativeUrl As String = url
        If (relativeUrl.StartsWith(Me.ParentWeb.Url, StringComparison.InvariantCultureIgnoreCase)) Then
            relativeUrl = relativeUrl.Substring(Me.ParentWeb.Url.Length)
            If ServerRelativeUrl <> "/" Then
                relativeUrl = ServerRelativeUrl + relativeUrl
            End If
        End If
        Dim fileName As String = relativeUrl.Substring(relativeUrl.LastIndexOf("/") + 1S)
        Return GetFastFolder(fileName, relativeUrl)
    End Function
    ''' <summary>
    ''' Same as the single-argument overload, but the server-relative URL is passed explicitly; it
    ''' shares the cached MetadataDefaults.
    ''' </summary>
    Public Function GetDefaultValues(ByVal serverRelativeUrl As String, ByVal folder As SPFolder) As Dictionary(Of String, String)
        Dim defaultvaluecollection As New Dictionary(Of String, String)
        Try
            If Me.m_metadataDefaults Is Nothing Then
                Me.m_metadataDefaults = New MetadataDefaults(Me)
            End If
            defaultvaluecollection = Me.m_metadataDefaults.GetDefaultMetadata(serverRelativeUrl, folder)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetDefaultValues", ex.Message)
        End Try
        Return defaultvaluecollection
    End Function
    Public Function GetFolder(ByVal folderNode As XmlNode) As SPFolder
        Return New SPFolder(CType(folderNode, XmlElement), Nothing, Me)
    End Function
    ''' <summary>
    ''' Uses the same URL conversion as GetFile, with the last segment as the item name. No item ID
    ''' is passed, so GetFastItem's default of 0 applies.
    ''' </summary>
    Public Function GetItem(ByVal url As String) As SPListItem
        Dim relativeUrl As String = url
        If (relativeUrl.StartsWith(Me.ParentWeb.Url, StringComparison.InvariantCultureIgnoreCase)) Then
            relativeUrl = relativeUrl.Substring(Me.ParentWeb.Url.Length)
            If ServerRelativeUrl <> "/" Then
                relativeUrl = ServerRelativeUrl + relativeUrl
            End If
        End If
        Dim itemName As String = relativeUrl.Substring(relativeUrl.LastIndexOf("/") + 1S)
        Return GetFastItem(itemName, relativeUrl)
    End Function
    Public Function GetItem(ByVal itemNode As XmlElement) As SPListItem
        Return New SPListItem(itemNode, Nothing, Me)
    End Function
    ''' <summary>
    ''' Asks the field to resolve the value into relative URLs and uses only the first result. The
    ''' item is built only when no error text came back and the URL is not empty. An empty result
    ''' list makes l(0) throw, which returns Nothing.
    ''' </summary>
    Public Function GetItemByReference(ByVal [field] As SPField, ByVal value As String) As SPListItem
        Try
            Dim s As String = String.Empty
            Dim l As List(Of RelativeUrlDetails) = [field].GetRelativeUrlForColumnValue(value, String.Empty, s)
            Dim reference As RelativeUrlDetails = l(0)

            If String.IsNullOrEmpty(s) And Not String.IsNullOrEmpty(reference.RelativeUrl) Then
                Dim itemName As String = reference.RelativeUrl.Substring(reference.RelativeUrl.LastIndexOf("/") + 1S)
                Return GetFastItem(itemName, reference.RelativeUrl, reference.ItemID)
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetItemByReference", s)
                Return Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetItemByReference - Exception", ex.Message)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' These GetFast members only construct the object from the name and URL they are given; no
    ''' lookup is made in these methods.
    ''' </summary>
    Public Function GetFastFile(ByVal fileName As String, ByVal siteRelativeUrl As String) As SPFile

        Return New SPFile(fileName, siteRelativeUrl, Nothing, Me)
    End Function
    Public Function GetFastFile(ByVal fileName As String, ByVal siteRelativeUrl As String, ByVal fieldValuesText As Dictionary(Of String, String), ByVal fieldValues As Dictionary(Of String, Object)) As SPFile
        Return New SPFile(fileName, siteRelativeUrl, fieldValuesText, fieldValues, Nothing, Me)
    End Function
    Public Function GetFastFolder(ByVal folderName As String, ByVal siteRelativeUrl As String) As SPFolder
        Return New SPFolder(folderName, siteRelativeUrl, Nothing, Me)
    End Function
    Public Function GetFastFolder(ByVal folderName As String, ByVal siteRelativeUrl As String, ByVal fieldValuesText As Dictionary(Of String, String), ByVal fieldValues As Dictionary(Of String, Object)) As SPFolder
        Return New SPFolder(folderName, siteRelativeUrl, fieldValuesText, fieldValues, Nothing, Me)
    End Function
    Public Function GetFastItem(ByVal itemName As String, ByVal siteRelativeUrl As String, Optional ByVal itemId As Integer = 0) As SPListItem
        Return New SPListItem(itemName, siteRelativeUrl, itemId, Nothing, Me)
    End Function
    Public Function GetFastItem(ByVal itemName As String, ByVal siteRelativeUrl As String, ByVal fieldValuesText As Dictionary(Of String, String), ByVal fieldValues As Dictionary(Of String, Object), Optional ByVal itemId As Integer = 0) As SPListItem
        Return New SPListItem(itemName, siteRelativeUrl, itemId, fieldValuesText, fieldValues, Nothing, Me)
    End Function
    ''' <summary>
    ''' The server's choice text is used only when ModerationLanguageNeutral is False and the
    ''' choices were loaded. With the default True, status 2 returns "Pending", and an unknown
    ''' status such as 7 returns "7".
    ''' </summary>
    Public Function GetApprovalStatusText(ByVal approvalStatus As Integer) As String
        If Not ModerationLanguageNeutral And m_moderationStatusText IsNot Nothing Then
            If (m_moderationStatusText.ContainsKey(approvalStatus)) Then
                Return m_moderationStatusText.Item(approvalStatus)
            End If
        End If
        Select Case approvalStatus
            Case 0
                Return "Approved"
            Case 1
                Return "Rejected"
            Case 2
                Return "Pending"
            Case 3
                Return "Draft"
            Case 4
                Return "Scheduled"
            Case Else
                Return CStr(approvalStatus)
        End Select
    End Function
    ''' <summary>
    ''' Sends the queued changes in one SOAP call and reloads the list from the reply when one comes
    ''' back. It returns True only when something was sent. If there is nothing queued or the call
    ''' fails, it returns False, and after a failure the queue is kept for the next attempt.
    ''' </summary>
    Public Function Update() As Boolean

        Try
            If m_pendingUpdates.Count > 0 Then
                Dim listXml As XmlNode = RequestManager.Soap().UpdateListProperties(ParentWeb.Url, ID.ToString(), m_pendingUpdates)
                If listXml IsNot Nothing Then
                    LoadListXml(CType(listXml, XmlElement))
                End If

                ' The queue is cleared only after a successful call, which lets the private
                ' setters accept new values for the same properties again.
                m_pendingUpdates.Clear()
                Return True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "Update", ex.Message)
        End Try
        Return False
    End Function
    Public Function GetAssociatedPermission() As List(Of Microsoft.SharePoint.Client.RoleAssignment)
        Return RequestManager.CSOM.GetAssociatedPermissions(ParentWeb, Me.ID)
    End Function
    ''' <summary>
    ''' Finds the field whose display name matches the trimmed input, ignoring case, and returns its
    ''' internal name. It returns an empty string when nothing matches or an error occurs. The first
    ''' matching field wins.
    ''' </summary>
    Public Function GetAbsoluteNameForFileSystemProperty(ByVal displayName As String) As String
        Dim columnInternalName As String = ""
        Try
            If m_fields Is Nothing Then
                m_fields = Me.Fields
            End If
            If m_fields IsNot Nothing Then
                For Each field As SPField In m_fields
                    If String.Compare(field.DisplayName, displayName.Trim, True) = 0 Then
                        Return field.InternalName
                    End If
                Next
            End If
            'to return empty string. same happens when the columnname  is not found.
            columnInternalName = ""
        Catch ex As Exception
            columnInternalName = ""
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetAbsoluteNameForFileSystemProperty", ex.Message)
        End Try
        Return columnInternalName
    End Function
    ''' <summary>
    ''' Delegates to SPDefinitionManager.UpdateList with this list's ID; it returns False when any
    ''' step throws.
    ''' </summary>
    Private Function UpdateListDefinition(ByVal schema As Pelvera.SharePoint.Remoting.Schema.ListUpdateSchema) As Boolean
        Dim o_strasmxrelativeurl As String = String.Empty
        Dim o_serviceManager As ServiceManagement.SPDefinitionManager
        Dim strdisplayname As String = String.Empty
        Try
            o_strasmxrelativeurl = RequestManager.GetServiceManagementAsmxRelativeUrl.Invoke(HttpRequestManager.RomServiceManagementType.Definition)
            strdisplayname = RequestManager.GetServiceManagementDisplayName.Invoke(HttpRequestManager.RomServiceManagementType.Definition)
            o_serviceManager = New ServiceManagement.SPDefinitionManager(Me.ParentWeb)
            Return o_serviceManager.UpdateList(Me.ID, schema)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "UpdateListService", ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' In explorer mode, a size-only request goes to DetermineInventory and any other request to
    ''' DetermineExplorerSubInventory, which takes no versions flag; outside explorer mode
    ''' DetermineInventory is used. The method returns Nothing in every path, so results reach the
    ''' caller only through inventoryRequest or the list.
    ''' </summary>
    Public Function GetInventory(ByVal inventoryRequest As ICollectInventoryRequest, ByVal collectVersions As Boolean, Optional ByVal isExplorerInventory As Boolean = False) As Object
        Try
            If isExplorerInventory Then
                If (inventoryRequest.CollectSizeOnly) Then
                    RequestManager.CSOM.DetermineInventory(inventoryRequest, Me, collectVersions)
                Else
                    RequestManager.CSOM.DetermineExplorerSubInventory(inventoryRequest, Me)
                End If

            Else
                RequestManager.CSOM.DetermineInventory(inventoryRequest, Me, collectVersions)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPList", "GetInventory", ex.Message)
        End Try
        Return Nothing
    End Function
    Private disposed As Boolean = False
    ''' <summary>
    ''' Follows the standard dispose pattern. No resources are released yet; only the disposed flag
    ''' is set.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then

            End If
        End If
        Me.disposed = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' A new list is created from the title, the description and the server template only; every
    ''' other setting comes later from GetUpdateSchema.
    ''' </summary>
    Public Function GetCreateSchema() As ListCreateSchema Implements ICopyable(Of SPList, ListCreateSchema, ListUpdateSchema).GetCreateSchema
        Return New ListCreateSchema(Title, Description, ServerTemplate)
    End Function

    ''' <summary>
    ''' The schema always carries this list's ID, because the target list receives the settings.
    ''' Equivalent copies all the listed settings from source. DataLossSafe starts from this list's
    ''' own settings and only switches on attachments, versioning or moderation when source has
    ''' them. For example, versioning off here and on in source gives on, while on here and off in
    ''' source stays on. Any other copy type sets only the ID.
    ''' </summary>
    Public Function GetUpdateSchema(ByVal source As SPList, ByVal copy As RemoteObjectCopyType) As ListUpdateSchema Implements ICopyable(Of SPList, ListCreateSchema, ListUpdateSchema).GetUpdateSchema
        Dim schema As ListUpdateSchema = New ListUpdateSchema
        schema.ID = ID.ToString()
        If copy = RemoteObjectCopyType.Equivalent Then
            schema.RequireCheckout = source.RequireCheckOut
            schema.EnableAttachments = source.EnableAttachments
            schema.EnableVersioning = source.EnableVersioning
            schema.EnableMinorVersion = source.EnableMinorVersion
            schema.EnableModeration = source.EnableModeration
            schema.AllowMultiResponses = source.AllowMultiResponses
            schema.MajorVersionLimit = source.MajorVersionLimit
            schema.MajorWithMinorVersionsLimit = source.MajorWithMinorVersionsLimit
            schema.DraftVersionVisibility = source.DraftVersionVisibility
            schema.OnQuickLaunch = source.OnQuickLaunch
            schema.AllowContentTypes = source.AllowContentTypes

        ElseIf copy = RemoteObjectCopyType.DataLossSafe Then
            ' The recursive call with Me as the source copies this list's current settings, so
            ' that the checks below can only add features, never remove them.
            schema = GetUpdateSchema(Me, RemoteObjectCopyType.Equivalent)
            If source.EnableAttachments Then
                schema.EnableAttachments = True
            End If
            If source.EnableVersioning Then
                schema.EnableVersioning = True
            End If
            If source.EnableModeration Then
                schema.EnableModeration = True
            End If
        End If
        Return schema
    End Function
End Class
End Namespace
