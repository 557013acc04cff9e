' ActivityExport.MetadataMappingForm (the other version's mapping-templates window, beside the built
' MappingWizard.MappingWizardForm): what its files call and no file holds, written from its calls. Its contracts are
' the mapping wizard's under this version's names (IDesignerHost = MetadataMappingContracts.IMappingGrids,
' IDesignerState = IPermissionMapping: the same members), joined by inheritance so that either name's callers reach it.
Namespace AppEnvironmentHost

    ''' <summary>The domain and user mapping grids (MetadataMappingContracts.IMappingGrids under this version's name).</summary>
    Public Interface IDesignerHost
        Inherits MetadataMappingContracts.IMappingGrids
    End Interface

    ''' <summary>The permission mapping grid (MetadataMappingContracts.IPermissionMapping under this version's name).</summary>
    Public Interface IDesignerState
        Inherits MetadataMappingContracts.IPermissionMapping
    End Interface

End Namespace

' The other version's listing of a web's members, as MetadataMappingForm's ListViewLoader collects it (the same
' listing as the mapping wizard's ListingNamespace under this version's names): a handler gets each member in turn,
' a list member (its id, title and kind) or a sheet (its name).
Namespace SharePointClientHost

    Public Interface SPUpdateHandler
        Sub OnCollect(ByVal result As SPBrowserObject)
        ReadOnly Property Name As String
        ReadOnly Property Type As SPDefinitions.DefinitionType
        ReadOnly Property Family As Pelvera.SharePoint.Remoting.SPVersionFamily
        ReadOnly Property Url As String
    End Interface

    ''' <summary>One member the listing hands on.</summary>
    Public Class SPBrowserObject
    End Class

    ''' <summary>A member of a web: a list, a document library or another member (a user, a permission level).</summary>
    Public Class ListMemberBrowserObject
        Inherits SPBrowserObject

        Public Enum MemberType
            CustomList
            DocumentLibrary
            Other
        End Enum

        Private ReadOnly id As String
        Private ReadOnly title As String
        Private ReadOnly kind As MemberType

        Public Sub New(ByVal id As String, ByVal title As String, ByVal kind As MemberType)
            Me.id = id
            Me.title = title
            Me.kind = kind
        End Sub

        Public Function MemberId() As String
            Return id
        End Function

        Public Function DisplayText() As String
            Return title
        End Function

        Public Function GetMemberType() As MemberType
            Return kind
        End Function
    End Class

    ''' <summary>A member known by its name only.</summary>
    Public Class XLListMemberBrowserObject
        Inherits SPBrowserObject

        Private ReadOnly name As String

        Public Sub New(ByVal name As String)
            Me.name = name
        End Sub

        Public Function DisplayText() As String
            Return name
        End Function
    End Class

    Namespace SPDefinitions
        Public Enum DefinitionType
            [None]
            [User]
        End Enum
    End Namespace

End Namespace

' MetadataMappingForm's constructor and fields (its files declare neither), by their use.
Namespace ActivityExport

    Partial Public Class MetadataMappingForm

        ''' <summary>The window as its opener (the column mapping page's manage button) creates it; isNewTemplate: a
        ''' template that is not saved yet may be left empty. The constructor is the built MappingWizardForm's: the three
        ''' mapping tables are built and bound to their grids (the domain table keyed on the destination, the user and
        ''' permission tables on the source, as the form's Upsert rows look them up), the tree draws its own nodes.</summary>
        Public Sub New(ByVal isNewTemplate As Boolean)
            InitializeComponent()
            isAddingTemplate = isNewTemplate
            statusUpdater = New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False, Pelvera.Windows.Application.UI.ProcessStartThreadUsage.SeparateThread)
            domainMapTable = NewMappingTable(UiText.ч())
            DomainGridView.DataSource = domainMapTable
            userMapTable = NewMappingTable(UiText.Џ())
            UserGridView.DataSource = userMapTable
            permissionMapTable = NewMappingTable(UiText.Џ())
            permissionsGridview.DataSource = permissionMapTable
            TemplateTreeView.LineColor = SystemColors.GrayText
            TemplateTreeView.DrawMode = TreeViewDrawMode.OwnerDrawAll
        End Sub

        ''' <summary>A source/destination table keyed on one of its two columns.</summary>
        Private Shared Function NewMappingTable(ByVal keyColumn As String) As DataTable
            Dim table As New DataTable()
            table.Columns.Add(New DataColumn(UiText.Џ(), GetType(String), "", MappingType.Attribute))
            table.Columns.Add(New DataColumn(UiText.ч(), GetType(String), "", MappingType.Attribute))
            table.PrimaryKey = New DataColumn() {table.Columns.Item(keyColumn)}
            Return table
        End Function

        ''' <summary>The form's process updater under its second name (statusUpdater).</summary>
        Friend ReadOnly Property processStatusUpdater As Pelvera.Windows.Application.UI.ProcessStatusUpdater
            Get
                Return statusUpdater
            End Get
        End Property

        ''' <summary>The selected column mapping template (columnMappingSettings) under the name its metadata rows are read
        ''' and saved by; a new template until one is selected.</summary>
        Private Property MetadataSettingsHolder As Pelvera.DocKIT.Controls.MappingSettings
            Get
                If columnMappingSettings Is Nothing Then columnMappingSettings = New Pelvera.DocKIT.Controls.MappingSettings()
                Return columnMappingSettings
            End Get
            Set(ByVal value As Pelvera.DocKIT.Controls.MappingSettings)
                columnMappingSettings = value
            End Set
        End Property
        Private columnMappingSettings As Pelvera.DocKIT.Controls.MappingSettings
        Private folderSettingsCollection As Pelvera.DocKIT.Controls.MappingSettings
        Private CurrentPermissionsMapping As Pelvera.DocKIT.Controls.PermissionsMappingSettings
        Private permissionSettings As Pelvera.DocKIT.Controls.PermissionsMappingSettings
        Private ColumnMappingTemplate As Pelvera.DocKIT.Controls.ColumnManagerSettings
        Private columnSettings As Pelvera.DocKIT.Controls.ColumnManagerSettings
        Private ChMpExpUsrCrdntlObj As AppEnvironmentHost.CharacterConverter
        Private htmlbuilder As StringBuilder = New StringBuilder()
        Private activityReport As StringBuilder = New StringBuilder()
        Private userMapTable As DataTable
        Private permissionMapTable As DataTable
        Private domainMapTable As DataTable
        Private itemsTOReadChangesListBox As List(Of String) = New List(Of String)
        Private userMappingFiles As List(Of String) = New List(Of String)
        Private settingsFolders As List(Of String) = New List(Of String)
        Private permissionMappingFiles As List(Of String) = New List(Of String)
        Private domainMappingFiles As List(Of String) = New List(Of String)
        Private loadedSharePointColumns As List(Of String) = New List(Of String)
        Private loadedMetadataColumns As List(Of String) = New List(Of String)
        Private DomainUserObjects As List(Of String) = New List(Of String)
        Private userMappingNames As List(Of String) = New List(Of String)
        Private domainNames As List(Of String) = New List(Of String)
        Private TemplateName As String = String.Empty
        Private destinationValue As String = String.Empty
        Private sourceValue As String = String.Empty
        Private sourceTypeValue As String = String.Empty
        Private alternateValueText As String = String.Empty
        Private itemTagValue As String = String.Empty
        Private SiteURLForImport As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
        Private spUrl As String = String.Empty
        Private siteUrl As String = String.Empty
        Private spProvider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
        Private authenticationProvider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
        Private m_ProviderType As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
        Private spAuthenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
        Private authenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
        Private spCredentials As System.Net.ICredentials
        Private siteCredentials As System.Net.ICredentials
        Private TargetCredentials As System.Net.ICredentials
        Private TrgtUserCredential As String = String.Empty
        Private alternateValueType As Integer
        Private totalItemCount As Integer
        Private currentItemIndex As Integer
        Private processedItemCount As Integer
        Private itemCount As Integer
        Private MappingItemCount As Integer
        Private SelectedMappingIndex As Integer
        Private isAddingTemplate, isFileItem, LevelEnabled, IsTemplateSame, folderSettingsLoaded, isCloningTemplate As Boolean
        Private usersEdited, userLoaded, trackHandle, permissionLoaded, permissionEdited, isUserMappingModified As Boolean
        Private isLoadingColumns, domainLoaded, domainEdited, chMapEdited, PermissionsGroupsAvailable, IsMappingChanged As Boolean
        Private IsFiredByNavigation, FODirtyBit, ColumnMappingEdited, isPermissionMappingModified, isListModified As Boolean
        Private IsDialogCancelled, FONodeCheck, FOLoaded, isModified, domainMappingChanged, permissionMappingChanged As Boolean
        Private userMappingChanged, sourceDomainTextEnabled, suppressColumnUpdate, IsLoading As Boolean

    End Class

End Namespace
