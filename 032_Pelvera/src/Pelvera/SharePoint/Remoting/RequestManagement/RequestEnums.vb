' Request enums of the remote object model, written from their callers in the whole program.
Namespace Pelvera.SharePoint.Remoting.RequestManagement

    Public Enum StsProvider
        [Default]
        None
        Federated
        Office365
        SharePointOnline
        ADFS
        Windows
        AuthServicesProvider
        Soap
        SysSts
        SharePoint
        Claims
        Saml
        IntegratedWindows
        PowerShell
        Sts1
        ClaimsProvider
        LiveId
        Online
        WindowsIfPossible
        WLID2007
        ClaimsBasedAuthentication
        Microsoft_Online
        Remoting
        Local
        SharePoint2007
        IWA
        Kerberos
        REST
        Windowsintegrated
        NtlmOrKerberos
        Sts0
        OnlineFedAuth
        NativeRpc
        WindowsAD
        Azure
        Other
        OnPremise
        Tenant
        Office365OnlineStaticIP
        AzureAD
        SharePoint2010
        ADFS20
        AdfsV1
        SharePoint2007ClaimsBased
        SPOnline
        Web
        Formbased
        Gallio
        O365
        Usernamepassword
        Live
        ADFSForm
        B4QIu
        WindowsNTLMProvider
        MOSS
        Unknown
        SharePoint_Online
        SiteAuth
        MicrosoftAzureAcs
        ClaimTrustAuthentication
        SharePointOnlineSTS
        FormsBased
        Adfs2007
        BpcAd
        MicrosoftOnlineProvider
        FBA
        Holdingpen
        Sts
        ' The schedule page (015) names the online provider, which the site page sets, spsShared.
        spsShared = SharePointOnline
    End Enum

    Public Enum SPAuthenticationMode
        [Default]
        Claims
        Windows
        Federated
        Forms
        NTLM
        ADFS
        Kerberos
        Anonymous
        Classic
        AutoDetect
        WindowsSSO
        FormsAuthentication
        Basic
        CloudIdentity
        ClaimsAuthentication
        SysAd
        SelAd
        ClaimBased
        IntegratedWindows
        ActiveDirectory
        NTCT
        FBA
        SharePointOnline
        Office365Authentication
        ForIntranet
        AzureAD
        NtlmOrKerberos
        Office365
        Office365Dedicated
        AnotherLogin
        ClaimsBased
        Saml
        Web
        WindowIntegrated
        None
        ForefrontIdentityManager
        OnlineWebApplicationProxy
        S2SPolicy
        ApplicationPoolIdentity
        Claim
        LiveId
        FederatedAuthentication
        Negotiate
        WindowsNT
        SC
        Default_FBA_Windows
        TrustedProvider
        Legacy
        SharePoint_2013_ADFS_Form
        OnlineSingleSignOn
        OnlineMultiFactor
        Online
        OAuth2
        WebLogin
        ' 039's task settings page names the first (default) mode of its list so.
        sharepointsamples = [Default]
    End Enum

    Public Enum RemoteObjectType
        Unknown
        None
        Web
        List
        Folder
        File
        ListItem
        Site
        SPList
        Item
        SPFolder
        SourceFolder
        SourceList
        SPListItem
        SPFile
        TargetFolderItem
        DocumentLibrary
        SPWeb
        Library
        LibraryLibraryDocumentEntries
        RootFolder
        RetrievedFolder
        RetrievedSite
        List_Server
        List_Csom
        DocumentSetVersion
        Port
        SPListItemCollection
        RootWeb
        FileObject_WebOperation
        RO_UNKNOWN
        Lists_SPListItemEntries
        OneNote_OneNotePageDocumentEntries
        Empty
        Webs
        RemoteObject
        HierarchicalRowCountCollection
        DocumentLibraryFile
        List_Client
        WebApplication
        RecycleBin
        TaskRunner
        ListView
        Files
        Page
        SiteCollection
        Document
        ' The kinds 013's list exporter tells a url apart by: a folder of a web, a document of a library.
        WebFolder
        DocumentLibraryItem
        ' 039's reference dialogs (ReferenceSelection): a list read through its form (MOSSListType), a kind of its own
        ' that no request of this version returns.
        Form
        ' The list updater UI's names of a list (other versions').
        SharePointList = List
        ListObject = List
        ' 039's reference dialogs: a list (WSSListType).
        WSSListType = List
        MOSSListType = Form
    End Enum

    Public Enum RequestType
        CollectSubArea
        CollectSubWeb
        CollectList
        CollectListAndCache
        CollectListWithXmlResult
        CollectListByExportCondition
        CollectFolderContent
        CollectFilesOnly
        CollectFileCSOM
        CollectFolderCSOM
        CollectListItemWithXmlResult
        CollectFileVersions
        CollectListItemVersions
        CollectFolderVersions
        CollectView
        CollectViewWithXmlResult
        CollectField
        CollectFieldWithXmlResult
        CollectAttachments
        CollectRoleDefinitions
        CollectMember
        CollectPrincipal
        CollectScope
        CollectManagedProperty
        CollectSearchResult
        Search
        ExportListItems
        ListItems
        StopMetaDataExport
        GetListItem
        Read
        List_Operation_Library_Update
        RemoteServer
        S3_1_7
        Export
        Folder
        ExportDocument
        ListItem
        EnumItems
        GetListFolderTreeData
        Folders
        NAVISION_GET_LIST
        GetListItemsWithDocsForExportCacheBasedTraverser
        GetListItemsWithDocsForExport
        CollectFilesPaging
        CollectFoldersPaging
        CollectFolderContentPaging
        CollectPagingPersonalSites
        GettingSPUsers
        GettingSPPermissions
        LoadUsers
        LoadPermissionLevels
        StreamBasedReadWriteOfBinaryDataForContent
        S3_1_6
        ExportFolder
        ExportListItemUsingCAML
        LoadAreaDetails
        LoadWebDetails
        BulkFileDownload
        BulkItemDownload
        Any
        ProcessListItemRemote
        ListExport
        WebService
        ExportMetadata
        MigrateFolders
        CancelQueuedRequests
        List_Operation_Library_Move
        UploadFile
        StopMetadataCollectFolderOnly
        DoesFolderContainingItems
        EnumerateFolders
        RunTask_Preparation_CheckOut_TempDoc
        GetListFolder
        GetLookupValuesRequest
        GetLists
        LiveQueryAll
        CollectListItems
        GetFiles
        GetFolders
        CollectItems
        DocumentUploader_UploadDocumentFolder
        DocumentUploader_DownloadDocumentFolder
        Cancel
        GetListItemTreeData
        MoveHistoryVersionOfFile
        MoveDocument
        Other
        StopSearch
        SharePointListDataOperation
        ExportedSearchRow
        ExportFolders
        FilesCount
        FoldersCount
        Exporting
        SearchAndExport
        ObjectLookup
        NAVISION_GET_BINARY
        Export_GetData
        GetDocumentsForExportCacheBasedTraverser
        GetDocumentsForExport
        SearchWait
        StopProcess
        CancelProcess
        AutoQuery
        ThreadCancelled
        CacheBasedItems
        AddPresetFields
    End Enum

    Public Enum UserIDQueryType
        LoginName
        UserName
        ID
        All
        AuthenticationName
        Automatic
        SharePointRemotingUserName
        ByUserLogin
        TargetServer
        UserLoginName
        BySharePointID
        Email
        LogOnName
        AccountNameOrEmail
        DisplayName
        HandlesFQDNAndMultiValueString
        UserID
        FullName
        DomainName
        UserOrGroup
        USER_LOGINNAME
        USER_ID
        ById
        SystemID
        LogOnNames
        Identity
        Name
        None
        WhenNeeded
        TryRetainPromised
        GroupView
        UserLogin
        FullQueryOnListView
        PermissionMigration
        AccountID
        SystemAccount
        UserMail
        USER_NAME
        ByAll
        IDTYPE_EMAIL
        CDOM
        GetLoginNameFromDisplayName
        UserSearch
        UserIDInfo
        Local
        SourceLogin
        LoginNameWithOutDomain
        UPN
        Both
        Domain
        UseEmail
        LookupID
        IDorLoginName
        UserOrGroupType
        ToValidateUser
        SameAsMapping
        MatchIC
        UDN
        USERLOGINS
        FilteredInformation
        EmailAddress
    End Enum

    Public Enum RequestResultType
        ObjectItem
        ObjectCollection
        RawXml
        DataRow
        ListItems
        Xml
        ParsedXml
        PartialResult
        DataTable
        ReturningXml
        [Partial]
        QuerySucceed
        Item
        ListItem
        GetListItems
        ListItemCollection
        SPRequestResultControl
    End Enum

    Public Enum ListItemCollectState
        Normal
        EndByComplete
        EndByError
        EndBySuspend
        EndByCancel
        Completed
    End Enum

    Public Enum NotificationEventType
        PageChanged
        ExecutingQuery
        ThresholdExceeded
        ThresholdSafeQueryExecution
        CheckIdle
        AbortTask
    End Enum

    Public Enum RemoteObjectStatus
        NotVerified
        Verified
        [Error]
    End Enum

    Public Enum RemoteObjectCopyType
        Equivalent
        DataLossSafe
    End Enum

    Public Enum UserNameQueryType
        DisplayName
        UserName
        LoginName
        FullName
        AccountName
        Email
        UserIdentifier
        Guest
        SourceLogin
        ById
        ShortName
        Online
    End Enum

    Public Enum WindowsAuthenticationType
        Unknown
        Basic
        Digest
        Ntlm
        Negotiate
    End Enum

    Public Enum CheckInType
        MinorCheckIn = 0
        MajorCheckIn = 1
        OverwriteCheckIn = 2
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI

    Public Enum SPTreeNodeType
        None
        Root
        Site
        Web
        Area
        Library
        DocumentLibrary
        CustomList
        Folder
        File
        Search
        DownArrow
        UpArrow
        WebApplication
        ExternalFile
        OneDrivePersonalSites
        OneDriveAdminWeb
        SPContentFolder
        SiteCollection
        SharePointList
        PortalSite
        Document
        Calendar
        SharePointSite
        SharePointLists
        SharePointItem
        VirtualServer
        Item
        SPWeb
        All
        Workflow
        Rule
        SPContentList
        SPContentLibrary
        SPLibraryFolder
        SharePointApplications
        SharePointSiteS
        SharePointFolder
        SearchResultFolder
        SPContentItem
        SPSite
        List
        ListItem
    End Enum

End Namespace
