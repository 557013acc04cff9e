' Enumerations of the SharePoint web service contracts that the SOAP proxies of this part use.

Namespace Pelvera.SharePoint.Remoting.WebPartPagesManagement

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/sharepoint/webpartpages")>
    Public Enum Storage
        None
        Personal
        [Shared]
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/sharepoint/webpartpages")>
    Public Enum SPWebServiceBehavior
        Version2
        Version3
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/sharepoint/webpartpages")>
    Public Enum FormatConversionOption
        ConvertToWebPartDesignerPersistenceFormat
        ConvertToWebPartPageDesignerFormat
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.SiteDataManagement

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Enum ObjectType
        VirtualServer
        ContentDatabase
        SiteCollection
        Site
        Folder
        List
        ListItem
        Item
        ListItemAttachments
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.WebManagement

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Enum CustomizedPageStatus
        None
        Uncustomized
        Customized
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.CopyManagement

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Enum FieldType
        Invalid
        [Integer]
        Text
        Note
        DateTime
        Counter
        Choice
        Lookup
        [Boolean]
        Number
        Currency
        URL
        Computed
        Threading
        Guid
        MultiChoice
        GridChoice
        Calculated
        File
        Attachments
        User
        Recurrence
        CrossProjectLink
        ModStat
        AllDayEvent
        [Error]
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.AreaManagement

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/")>
    Public Enum AreaNavigation
        [Default]
        Show
        Hide
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.TaxonomyManagement

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/taxonomy/soap/")>
    Public Enum StringMatchOption
        StartsWith
        ExactMatch
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.ROMDefinitionManagement

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Enum SecurableObjectType
        Web
        List
        Folder
        File
        Item
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Enum RoleInheritanceModifyType
        BreakInheritance
        ResetInheritance
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
    Public Enum AclType
        Inherited
        Unique
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"), System.FlagsAttribute()>
    Public Enum WebUpdateType
        None = 0
        UpdateTimeZone = 1
        UpdateSortOrder = 2
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.Search

    Public Enum SearchServiceType
        FASTSearch = 0
        EnterpriseSearch
        StandardSearch
        None
        ' The search service 013's list exporter starts with.
        ManagedSearchService
        ' The names 015's items editor gives the services (SharePoint 2013's FAST-based search, 2010's enterprise
        ' search, the standard search of Windows/Foundation servers; its default is the enum's first).
        SharepointServer2013Search = FASTSearch
        SharepointServer2010Search = EnterpriseSearch
        WindowsServer2008Search = StandardSearch
        SharePointSearch = StandardSearch
        SharePoint = StandardSearch
        [Default] = FASTSearch
        ' 027's SelectItemsDialog designer sets its destination tree so: the standard search service.
        Search = StandardSearch
        ' 039's SharePointBrowserForm designer sets its trees so (the standard search service, as Search).
        SearchService = StandardSearch
        ' 027's ImportForm designer sets its destination tree so (the SharePoint server's search).
        MOSS = EnterpriseSearch
    End Enum

    Public Enum QueryType
        Keyword
        FullTextSql
    End Enum

    Public Enum SearchResultType
        AllDocuments
        WordDocuments
        ExcelDocuments
        PowerPointPresentation
        Contacts
        DataConnectionLibrary
        DocumentLibrary
        PictureLibrary
        FormLibrary
        Events
        GenericList
        Announcements
        Links
        Survey
        DiscussionBoard
        WikiPageLibrary
        Issues
        KPIList
        Report
        Tasks
        ProjectTasks
        AllResults
        CustomList
        DataConnectionFiles
        DataSourceFiles
        Discussions
        DocumentSite
        ExcelFiles
        FileShares
        ManageSites
        Pictures
        PowerPointFiles
        SiteManagement
        Surveys
        WebPages
        ' The names 015's search rule page offers (result sources of the newer servers): those with a type above
        ' under its name, the others values of their own.
        Crawl = AllResults
        Document = AllDocuments
        Word = WordDocuments
        Excel = ExcelDocuments
        PowerPoint = PowerPointPresentation
        Image = Pictures
        ' 015's items editor names the contacts' results People.
        People = Contacts
        Grouped = 35
        High
        Sponsored
        Top
        Article
        File
        Visio
        OneNote
        Video
        Text
        Json
        pdf
        Data
        xml
        TIFF
        Mypage
        ' 015's advanced search rule page's kinds (searches by a property of the items), values of their own.
        CustomCondition
        ContentTypeSearch
        TitleSearch
        AddedSearch
        ModifiedSearch
        ModificationById
        SharedWith
        CheckedOutTo
        Approval
        Createdby
        Modifiedby
        CheckedoutBy
        Audience
        AddedById
        AllVersionsSearch
        ReadableString
        ReadableStringandType
        Path
        ContentClassSearch
        OnlyFileExtension
        WorkflowInstanceId
        Rank
        ' 015's search rule editor's result kinds (all content under its name; the others values of their own).
        All = AllResults
        Solution = 73
        Web
        DocumentCenter
        Package
        Assembly
        PersonalSite
        ListItem
        Generic
        PageLayout
        SearchSite
        SiteDefinition
        CatalogProduct
        Resource
        List
        WorkspaceTemplate
        LinkResult
        PeopleResult
        UserProfile
        Folder
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting

    <System.Flags()>
    Public Enum PortalRight As Long
        EmptyMask = 0
        ViewArea = &H1L
        ViewPages = &H2L
        AddAndCustomizePages = &H4L
        AddDelPrivateWebParts = &H8L
        AddListItems = &H10L
        ApplyStyleSheets = &H20L
        BrowseDirectories = &H40L
        CancelCheckout = &H80L
        CreateCategory = &H100L
        CreatePersonalSite = &H200L
        CreateSSCSite = &H400L
        DeleteListItems = &H800L
        EditListItems = &H1000L
        ManageAudiences = &H2000L
        ManageCategory = &H4000L
        ManageCategorySecurity = &H8000L
        ManagePeople = &H10000L
        ManagePersonalViews = &H20000L
        ManageSearchIndexing = &H40000L
        ManageSite = &H80000L
        UpdatePersonalWebParts = &H100000L
        UseSearch = &H200000L
        FullMask = &H7FFFFFFFFFFFFFFFL
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.UI

    Public Enum ScopeLevel
        CurrentSiteAndSubSite = 0
        AllContentInIndex
        ' 015's items editor names the whole index the tenant's.
        Tenant = AllContentInIndex
        ' 015's task report: the site's content source (a scope of its own).
        SiteContentSource = 2
    End Enum

    Public Enum SearchEnumerationLevel
        All = 0
        ItemsOnly
        ' 015's items editor: the child sites are enumerated (All), or none of the structure (the current folder's items).
        AllChildSites = All
        AllResults = All
        None = ItemsOnly
        CurrentFolder = ItemsOnly
    End Enum

    Public Enum PropertyComeFrom
        SharePointSystemFields = 0
        UserDefinedFields
        ' 015's search rule page: a column of the task's metadata file, and a SharePoint property (a system field).
        MetadataColumn
        SharePointProperty = SharePointSystemFields
    End Enum

    Public Enum FieldComeFrom
        MetadataFile = 0
        SharePointSystemFields = 1
        UserDefinedFields = 2
    End Enum

    Public Enum SPFieldType
        Text
        DateTime
        User
    End Enum

End Namespace

Namespace Pelvera.SharePoint.Remoting.WebManagement

    ''' <summary>Kind of object an inventory result describes (InventoryRequestResult.ObjectType).</summary>
    Public Enum InventoryRequestResultType
        Web = 0
        List = 1
    End Enum

End Namespace
