Namespace Pelvera.SharePoint.Remoting
#Region "Methods Add-Off"

    Public Enum Command
        OverWrite = 0
        DonotOverwrite = 1
        HigherProcifiency = 2
        DefaultAction = 3
    End Enum

    Public Enum ConnectionType
        ConnectedThroughCollator = 0
        ConectedThroughProduct = 1
        ConnectedThroughProductWithoutWS = 2
        ' The list exporter (013) connects its remote clients this way.
        ADO = 3
    End Enum

#End Region

#Region "remove interface"

    ''' <summary>
    ''' No explicit values, so SharePointOnline is 0 and is the default.
    ''' </summary>
    Public Enum SharePointType
        SharePointOnline
        SharePointOnPremise
    End Enum

    Public Enum FieldAction
        FieldDoNotCreater = 0
        FieldCreater = 1
        FieldIntelligent = 2
    End Enum

    Public Enum FillInFieldAppendType
        DoNotAddNewValues = 0
        AlwaysAddNewValues = 1
        UseSharePointDefault = 2
        Replace = 3
        ' The names that 022's fill-in settings dialog uses for the first two choices.
        AddNewValuesRegardless = AlwaysAddNewValues
        AddNewValuesOnlyFillInChoiceEnabled = UseSharePointDefault
        ' The names that 027's fill-in settings dialog uses for its three choices.
        None = DoNotAddNewValues
        AlwaysAppend = AlwaysAddNewValues
        AppendIfEnabled = UseSharePointDefault
        ' The names that 022's other-version metadata page (AllListUpdatingWizard/MetadataLookupView) uses.
        DoNotAppend = DoNotAddNewValues
        AppendAlways = AlwaysAddNewValues
        AppendIfFillInEnabled = UseSharePointDefault
    End Enum
#End Region

    Public Enum TaxonomyServiceSearchType
        SearchByLabel = 0
        SearchByAbsoluteTermPath = 1
    End Enum

    ''' <summary>
    ''' Values are fixed template ids rather than a sequence, so new members must use their exact
    ''' id. They cannot simply be appended.
    ''' </summary>
    Public Enum SPListTemplateType
        Announcements = 104
        AdministratorTasks = 1200
        AssetLibrary = 851
        BlogPosts = 301
        BlogComments = 302
        BlogCategories = 303
        Circulations = 405
        Contacts = 105
        CustomGrid = 120
        CustomWorkflow = 118
        DashboardsLibrary = 480
        DataConnectionLibrary = 130
        DataSources = 110
        DiscussionBoard = 108
        DocumentLibrary = 101
        Events = 106
        GenericList = 100
        IMEDictionary = 499
        ''' <summary>
        ''' The only negative value, so it cannot clash with a real template id.
        ''' </summary>
        InvalidType = -1
        IssueTracking = 1100
        Links = 103
        ListTemplateCatalog = 114
        MasterPagesGallery = 116
        MeetingSeries = 200
        MeetingAgenda = 201
        MeetingAttendees = 202
        MeetingDecisions = 204
        MeetingObjectives = 207
        MeetingTextBox = 210
        MeetingThingsToBring = 211
        MeetingWorkspacePages = 212
        NoCodeWorkflows = 117
        PhoneCallMemo = 404
        PictureLibrary = 109
        ProjectTasks = 150
        ' The name 039's item selection dialog (SelectItemsDialog) uses.
        GanttTasks = ProjectTasks
        ReportLibrary = 433
        Resources = 402
        ExternalList = 600
        SlideLibrary = 2100
        StatusList = 432
        Survey = 102
        Tasks = 107
        UserInformation = 112
        WebPartCatalog = 113
        WebTemplateCatalog = 111
        Whereabouts = 403
        WikiPageLibrary = 119
        WorkflowHistory = 140
        XMLForm = 115
    End Enum

    ''' <summary>
    ''' Brackets are needed because Default is a Visual Basic keyword.
    ''' </summary>
    Public Enum SPViewScope
        [Default] = 0
        FilesOnly = 1
        Recursive = 2
        RecursiveAll = 3
    End Enum

    Public Enum DraftVisibilityType
        Reader = 0
        Author = 1
        Approver = 2
    End Enum
    Public Enum UserGroupType
        User = 0
        DomainGroup = 1
        SharePointGroup = 2
    End Enum

    ''' <summary>
    ''' Bit flags in a 64-bit mask. Combine them with Or; for example, ViewListItems Or
    ''' EditListItems = 5. There is no Flags attribute, so ToString on a combination prints the
    ''' number.
    ''' </summary>
    Public Enum SPBasePermission As ULong
        EmptyMask = 0UL
        ViewListItems = 1UL
        AddListItems = 2UL
        EditListItems = 4UL
        DeleteListItems = 8UL
        ApproveItems = 16UL
        OpenItems = 32UL
        ViewVersions = 64UL
        DeleteVersions = 128UL
        CancelCheckOut = 256UL
        ManagePersonalViews = 512UL
        ''' <summary>
        ''' Bit 10 (1024) is skipped here. Bits 13–15 and 31–35 are also unnamed.
        ''' </summary>
        ManageLists = 2048UL
        ViewFormPages = 4096UL
        Open = 65536UL
        ViewPages = 131072UL
        AddAndCustomizePages = 262144UL
        ApplyThemeAndBorder = 524288UL
        ApplyStyleSheets = 1048576UL
        ViewUsageData = 2097152UL
        CreateSSCSite = 4194304UL
        ManageSubWebs = 8388608UL
        CreateGroups = 16777216UL
        ManagePermissions = 33554432UL
        BrowseDirectories = 67108864UL
        BrowseUserInfo = 134217728UL
        AddDelPrivateWebParts = 268435456UL
        UpdatePersonalWebParts = 536870912UL
        ManageWeb = 1073741824UL
        ''' <summary>
        ''' 2^36 is beyond Integer range, which is why the enum is ULong.
        ''' </summary>
        UseClientIntegration = 68719476736UL
        UseRemoteAPIs = 137438953472UL
        ManageAlerts = 274877906944UL
        CreateAlerts = 549755813888UL
        EditMyUserInfo = 1099511627776UL
        ''' <summary>
        ''' 2^62, the highest single bit named in this enum.
        ''' </summary>
        EnumeratePermissions = 4611686018427387904UL
        ''' <summary>
        ''' 2^63 − 1, which sets every bit except bit 63.
        ''' </summary>
        FullMask = 9223372036854775807UL
    End Enum

    ''' <summary>
    ''' Names every bit from 0 to 63, so any 64-bit mask can be split into named members.
    ''' </summary>
    Public Enum SPBasePermissionsComplete As ULong
        EmptyMask = 0UL
        ViewListItems = 1UL
        AddListItems = 2UL
        EditListItems = 4UL
        DeleteListItems = 8UL
        ApproveItems = 16UL
        OpenItems = 32UL
        ViewVersions = 64UL
        DeleteVersions = 128UL
        CancelCheckOut = 256UL
        ManagePersonalViews = 512UL
        HiddenManageLists = 1024UL
        ManageLists = 2048UL
        ViewFormPages = 4096UL
        HiddenOpen1 = 8192UL
        HiddenOpen2 = 16384UL
        HiddenOpen3 = 32768UL
        Open = 65536UL
        ViewPages = 131072UL
        AddAndCustomizePages = 262144UL
        ApplyThemeAndBorder = 524288UL
        ApplyStyleSheets = 1048576UL
        ViewUsageData = 2097152UL
        CreateSSCSite = 4194304UL
        ManageSubWebs = 8388608UL
        CreateGroups = 16777216UL
        ManagePermissions = 33554432UL
        BrowseDirectories = 67108864UL
        BrowseUserInfo = 134217728UL
        AddDelPrivateWebParts = 268435456UL
        UpdatePersonalWebParts = 536870912UL
        ManageWeb = 1073741824UL
        ''' <summary>
        ''' 2^31 through 2^35. These fill the gap left in SPBasePermission.
        ''' </summary>
        HiddenUseClientIntegration1 = 2147483648UL
        HiddenUseClientIntegration2 = 4294967296UL
        HiddenUseClientIntegration3 = 8589934592UL
        HiddenUseClientIntegration4 = 17179869184UL
        HiddenUseClientIntegration5 = 34359738368UL
        UseClientIntegration = 68719476736UL
        UseRemoteAPIs = 137438953472UL
        ManageAlerts = 274877906944UL
        CreateAlerts = 549755813888UL
        EditMyUserInfo = 1099511627776UL
        HiddenEnumeratePermission1 = 2199023255552UL
        HiddenEnumeratePermission2 = 4398046511104UL
        HiddenEnumeratePermission3 = 8796093022208UL
        HiddenEnumeratePermission4 = 17592186044416UL
        HiddenEnumeratePermission5 = 35184372088832UL
        HiddenEnumeratePermission6 = 70368744177664UL
        HiddenEnumeratePermission7 = 140737488355328UL
        HiddenEnumeratePermission8 = 281474976710656UL
        HiddenEnumeratePermission9 = 562949953421312UL
        HiddenEnumeratePermission10 = 1125899906842624UL
        HiddenEnumeratePermission11 = 2251799813685248UL
        HiddenEnumeratePermission12 = 4503599627370496UL
        HiddenEnumeratePermission13 = 9007199254740992UL
        HiddenEnumeratePermission14 = 18014398509481984UL
        HiddenEnumeratePermission15 = 36028797018963968UL
        HiddenEnumeratePermission16 = 72057594037927936UL
        HiddenEnumeratePermission17 = 144115188075855872UL
        HiddenEnumeratePermission18 = 288230376151711744UL
        HiddenEnumeratePermission19 = 576460752303423488UL
        HiddenEnumeratePermission20 = 1152921504606846976UL
        HiddenEnumeratePermission21 = 2305843009213693952UL
        EnumeratePermissions = 4611686018427387904UL
        FullMask = 9223372036854775807UL
        ''' <summary>
        ''' Only bit 63 is set here. FullMask Or FullMaskComplete gives all 64 bits.
        ''' </summary>
        FullMaskComplete = 9223372036854775808UL
    End Enum

    Public Enum SPBaseType
        ''' <summary>
        ''' Negative, so it is never confused with a real base type, which starts at 0.
        ''' </summary>
        UnspecifiedBaseType = -1
        GenericList = 0
        DocumentLibrary = 1
        Unused = 2
        DiscussionBoard = 3
        Survey = 4
        Issue = 5
    End Enum

    ''' <summary>
    ''' Integer-based, so it holds only the low 32 bits. Flags from 2^32 up, such as UseRemoteAPIs,
    ''' cannot be stored here.
    ''' </summary>
    Public Enum SPRights
        ''' <summary>
        ''' -1 has all 32 bits set.
        ''' </summary>
        FullMask = -1
        EmptyMask = 0
        ViewListItems = 1
        AddListItems = 2
        EditListItems = 4
        DeleteListItems = 8
        CancelCheckOut = 256
        ManagePersonalViews = 512
        ManageListPermissions = 1024
        ManageLists = 2048
        OpenWeb = 65536
        ViewPages = 131072
        AddAndCustomizePages = 262144
        ApplyThemeAndBorder = 524288
        ApplyStyleSheets = 1048576
        ViewUsageData = 2097152
        CreateSSCSite = 4194304
        ManageSubWebs = 8388608
        CreatePersonalGroups = 16777216
        ManageRoles = 33554432
        BrowseDirectories = 67108864
        BrowseUserInfo = 134217728
        AddDelPrivateWebParts = 268435456
        UpdatePersonalWebParts = 536870912
        ManageWeb = 1073741824
    End Enum

    Public Enum SPRoleType
        None = 0
        Guest = 1
        Reader = 2
        Contributor = 3
        WebDesigner = 4
        Administrator = 5
    End Enum

    Public Enum SPSiteType
        PortalSite = 0
        Area = 1
        Site = 2
    End Enum

    ''' <summary>
    ''' Values rise with each release, so numeric order matches release order.
    ''' </summary>
    Public Enum SPVersionFamily
        SharePoint2003 = 0
        SharePoint2007 = 1
        SharePoint2010 = 2
        SharePoint2013 = 3
        ' 022's metadata options dialog names the 2013 family (version 15) so.
        Family15 = SharePoint2013
        ' 039's publish wizard source page names the 2013 family (web applications of version 15) so.
        WebApp15 = SharePoint2013
        ' The names 013's list exporter (and 018) compare a server's family with.
        Unknown = -1
        Foundation2010 = SharePoint2010
        SP2010ODB = 4
        ' The names 039's item selection dialog (SelectItemsDialog) compares a web's family with.
        webservicesMOSS2007 = SharePoint2007
        webservicesMOSS2010 = SharePoint2010
        ' The short names the migrator engine (018) compares a server's family with.
        SP2007 = SharePoint2007
        SP2010 = SharePoint2010
        ' 027's metadata column-mapping page (Wizard/Pages/ColumnMappingPage) names the 2010 family so.
        SPVersion2010 = SharePoint2010
        SP2013 = SharePoint2013
        MOSS2007 = SharePoint2007
        ' 022's site page of another version (SiteWizard/SiteConnectionView) names the unknown family so.
        Unknow = Unknown
        Sps2010 = SharePoint2010
        SharepointServer2010 = SharePoint2010
        MOSS2010 = SharePoint2010
        SPVersion2013 = SharePoint2013
        ' ... and by the server's major version number (11: 2003, 12: 2007, 14: 2010, 15: 2013).
        OW11 = SharePoint2003
        OW12 = SharePoint2007
        OW14 = SharePoint2010
        OW15 = SharePoint2013
        SP14 = SharePoint2010
        SP15 = SharePoint2013
        ' The hosted (online) family, which 018's runners test for by these names; no server this model connects to reports it.
        SharePointOnline = 5
        SPOnline = SharePointOnline
        SPO = SharePointOnline
        Online = SharePointOnline
        SPVersionFamily_Online = SharePointOnline
        SPOnline2013 = SharePointOnline
        SPOnlineRequest2013 = SharePointOnline
        ' Further names 018's runners use for the on-premises families.
        OSPS2007 = SharePoint2007
        MOSSOrEarlier = SharePoint2007
        SharePoint2010RTM = SharePoint2010
        ' The names the importer's runner (010 TaskRunner.FolderProcess) compares a server's family with.
        VERSION_FAMILY_12 = SharePoint2007
        VERSION_FAMILY_14 = SharePoint2010
        ' Two more families the importer's runner (010 TaskRunner.FileAndUpdateProcess) checks out a file for before its upload; no server
        ' this model connects to reports them, so the metadata-update pass (Update) checks the file out instead.
        CheckOutEnabledLibrary = 6
        Unversioned = 7
        ' The names 018's runners (TaskRunnerCore.MigratePermissions, .PersistMetadata, .PersistSystemData, .ExportProcess) and CAMLSettings compare a family with: the 2010 family by
        ' its version number and as the 64-bit servers the server-service client (the runner's x64 updater) runs on, 2007 as
        ' the 32-bit ones; 2016, which no server this model connects to reports; and a file system source (no server at all).
        SPVersionFamily14 = SharePoint2010
        ' ... and MetadataImporter.ListPermissions (018's list permission step): the first family the client object model reads, and 2007.
        SP2010CSOM = SharePoint2010
        MOSS = SharePoint2007
        X64 = SharePoint2010
        X86 = SharePoint2007
        SharePoint2016 = 8
        SP16 = SharePoint2016
        SharepointServer2016 = SharePoint2016
        FileSystem = 9
        File = FileSystem
        ' 039's site structure options dialog (SiteTraversalOptionDialog) names the services family (the first that the
        ' client object model reads, as SPContentTypeCollection compares it) so.
        SPVersionFamilySpServices = SharePoint2010
    End Enum

    Public Enum SPVersionType
        WSS_Version_2 = 0
        SPS_2003 = 1
        WSS_Version_3 = 2
        MOSS_2007 = 3
        SFS_Version_4 = 4
        SPS_2010 = 5
    End Enum

    ''' <summary>
    ''' Starts at 1, so an unset field (0) matches no member.
    ''' </summary>
    Public Enum SPWebPartVersionType
        Unknown = 1
        V2 = 2
        V3 = 3
    End Enum

    ''' <summary>
    ''' Each member uses the same bit as the same-named SPBasePermission member, so a cast through
    ''' ULong keeps its meaning.
    ''' </summary>
    Public Enum SitePermissions As ULong
        open = 65536UL
        ViewPages = 131072UL
        AddAndCustomizePages = 262144UL
        ApplyThemeAndBorder = 524288UL
        ApplyStyleSheets = 1048576UL
        ViewUsageData = 2097152UL
        CreateSSCSite = 4194304UL
        ManageSubWebs = 8388608UL
        CreateGroups = 16777216UL
        ManagePermissions = 33554432UL
        BrowseDirectories = 67108864UL
        BrowseUserInfo = 134217728UL
        AddDelPrivateWebParts = 268435456UL
        UpdatePersonalWebParts = 536870912UL
        ManageWeb = 1073741824UL
        UseClientIntegration = 68719476736UL
        UseRemoteAPIs = 137438953472UL
        ManageAlerts = 274877906944UL
        EditMyUserInfo = 1099511627776UL
        EnumeratePermissions = 4611686018427387904UL
        FullMask = 9223372036854775807UL
    End Enum

End Namespace
