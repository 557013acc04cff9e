Imports Pelvera.XPlica

' The form's state that its halves read and write and that no half declares (the first commit holds no field list of
' this form). Several things stand under two names in its halves (another version's renames); they are joined here.
Namespace ActivityLogExport

    Partial Public Class MappingSettingsForm

        ' The tree's root groups in the order the layout creates them (Added/MappingSettingsForm.Layout.vb); the
        ' other version's group names are the same roots under its names.
        Private Const DomainNodeIndex As Integer = 0
        Private Const UserNodeIndex As Integer = 1
        Private Const PermissionNodeIndex As Integer = 2
        Private Const MappingNodeIndex As Integer = 3
        Private Const BcsNodeIndex As Integer = 4
        Private Const BulkAttributeNodeIndex As Integer = 5
        Private Const ListTemplateNodeIndex As Integer = 6
        Private Const ColumnStoreNodeIndex As Integer = 7
        Private Const ListNodeIndex As Integer = DomainNodeIndex
        Private Const ReportNodeIndex As Integer = UserNodeIndex
        Private Const PreferenceNodeIndex As Integer = PermissionNodeIndex
        Private Const TemplateDirectoryNodeIndex As Integer = BcsNodeIndex
        Private Const ColumnOptionsNodeIndex As Integer = BulkAttributeNodeIndex
        Private Const ListTemplateOptionsNodeIndex As Integer = ListTemplateNodeIndex
        Private Const permissionParent As Integer = DomainNodeIndex
        Private Const userParent As Integer = UserNodeIndex
        Private Const pmView As Integer = PermissionNodeIndex
        Private Const mapView As Integer = MappingNodeIndex
        Private Const userPerm As Integer = BcsNodeIndex
        Private Const fieldOption As Integer = BulkAttributeNodeIndex
        Private Const listTempOpt As Integer = ListTemplateNodeIndex
        Private Const DefaultColumnIndex As Integer = 13

        ' The rows of the metadata values list, in the order PopulateMetadataItems adds them (MappingSettingsForm.MetadataItems.vb).
        Private Const intFolderName As Integer = 0
        Private Const intFolderCreatedDate As Integer = 1
        Private Const intFolderModifiedDate As Integer = 2
        Private Const intFolderCreatedBy As Integer = 3
        Private Const intFolderModifiedBy As Integer = 4
        Private Const intFolderContentTypeBinding As Integer = 5
        Private Const intFileName As Integer = 6
        Private Const intFileCreatedDate As Integer = 7
        Private Const intFileModifiedDate As Integer = 8
        Private Const intFileCreatedBy As Integer = 9
        Private Const intFileModifiedBy As Integer = 10
        Private Const intFileContentType As Integer = 11
        Private Const intCheckInComments As Integer = 12
        Private Const intdiscussionBoardLastUpdated As Integer = 13
        Private Const LastStandardItemIndex As Integer = intdiscussionBoardLastUpdated
        Private Const metadataIndex As Integer = intdiscussionBoardLastUpdated

        ' The selected mapping row (IFormState).
        Private _destination As String = String.Empty
        Private _sourceType As String = String.Empty
        Private _source As String = String.Empty
        Private _alternateValue As String = String.Empty
        Private _isFile As Boolean
        Private _isCustomField As Boolean
        Private fieldKey As String = String.Empty
        Private alternateValueIndex As Integer
        Private currentIndex As Integer
        ' The edited column's row and the list's row count under the names the column editor's opener sets
        ' (EditSelectedItem) and the row loader and the editor's Next/Previous read.
        Private Property columnIndex As Integer
            Get
                Return currentIndex
            End Get
            Set(ByVal value As Integer)
                currentIndex = value
            End Set
        End Property
        Private Property columnsCount As Integer
            Get
                Return totalItems
            End Get
            Set(ByVal value As Integer)
                totalItems = value
            End Set
        End Property
        Private SelectedItemIndex As Integer
        Private selectedMappingIndex As Integer = MappingNodeIndex
        ' The image of a new template node (the tree's template image list: 3, the selected one beside it).
        Private Const mappingNodeSelectedImage As Integer = 3

        ' The templates being edited (part 035's stores).
        Private currentMappingSettings As MappingSettings
        ' The same template under the names the load (currentMappingSettings), the save (columnMapping) and the
        ' metadata rows (MetadataDefaults) use.
        Private Property columnMapping As MappingSettings
            Get
                Return currentMappingSettings
            End Get
            Set(ByVal value As MappingSettings)
                currentMappingSettings = value
            End Set
        End Property
        Private ReadOnly Property MetadataDefaults As MappingSettings
            Get
                Return currentMappingSettings
            End Get
        End Property
        Private columns As List(Of MappingColumns)
        Private userMapping As UserMappingSettings
        Private userMappings As UserMappingSettings
        Private currentUserMapping As UserMappingSettings
        Private currentMappings As UserMappingSettings
        Private columnCreationOptions As ColumnCreationOptionsmanager
        Private currentColumnOptions As ColumnCreationOptionsmanager
        Private columnOptionsManager As ColumnCreationOptionsmanager
        Private listOptionManager As ListTemplateOptionsManager
        Private currentListTemplateOptions As ListTemplateOptionsManager
        Private currentTemplateOptions As ListTemplateOptionsManager
        Private columnStore As Pelvera.XPlica.ColumnStoreManager
        ' The column store page's store: the one the root's select retrieves is the one its boxes rebuild and save.
        Private Property columnMappingStore As Pelvera.XPlica.ColumnStoreManager
            Get
                Return columnStore
            End Get
            Set(ByVal value As Pelvera.XPlica.ColumnStoreManager)
                columnStore = value
            End Set
        End Property
        Private columnSource As AppHost.DataSourceHelper

        ' The grids' tables.
        Private itemTable As DataTable
        Private listMappingTable As New DataTable
        ' The list template page's pairs under the name the template's load fills.
        Private ReadOnly Property templateTable As DataTable
            Get
                Return listMappingTable
            End Get
        End Property
        ' The permission page's pairs (its grid's table, siteTable) under the names the load, the new template's
        ' rows, the add and the save use; each reads and writes them by position (the source, then the target, the key).
        Private ReadOnly Property permissionTable As DataTable
            Get
                Return siteTable
            End Get
        End Property
        Private ReadOnly Property dtObjectsList As DataTable
            Get
                Return siteTable
            End Get
        End Property
        Private ReadOnly Property filterTable As DataTable
            Get
                Return siteTable
            End Get
        End Property
        Private ReadOnly Property spView As DataTable
            Get
                Return siteTable
            End Get
        End Property
        Private columnRowTable As New DataTable
        ' The bulk attribute page's column options (its grid's table, userMappingTable) under the names the load, the add,
        ' the remove and the clear use.
        Private ReadOnly Property columnOptionTable As DataTable
            Get
                Return userMappingTable
            End Get
        End Property
        Private ReadOnly Property columnOptionsTable As DataTable
            Get
                Return userMappingTable
            End Get
        End Property
        ' The domain page's table (its grid's, keyed on the target) and the user page's (keyed on the source) under
        ' the names the load, the add and the save use.
        Private ReadOnly Property mappingTable As DataTable
            Get
                Return sourceTable
            End Get
        End Property
        Private ReadOnly Property domainTable As DataTable
            Get
                Return sourceTable
            End Get
        End Property
        Private Property dmView As DataTable
            Get
                Return sourceTable
            End Get
            Set(ByVal value As DataTable)
                sourceTable = value
            End Set
        End Property
        Private ReadOnly Property singleReportMapingTable As DataTable
            Get
                Return targetTable
            End Get
        End Property
        Private ReadOnly Property userTable As DataTable
            Get
                Return targetTable
            End Get
        End Property
        Private Property suView As DataTable
            Get
                Return targetTable
            End Get
            Set(ByVal value As DataTable)
                targetTable = value
            End Set
        End Property
        Private currentColumnRow As DataRow
        Private reportBuilder As StringBuilder

        ' What changed since the last save.
        Private IsClearConstituentChanges As Boolean = True
        Private IsConstituentListChanges As Boolean
        Private IsReportChange As Boolean
        Private IsMappingChange As Boolean
        Private IsTemplateDirectoryChanges As Boolean
        Private IsListTemplateOptionsChanges As Boolean
        Private IsColumnCreationOptionsChanges As Boolean
        Private IsUserPreferenceChanges As Boolean
        Private settingsChanged As Boolean
        Private isMapCreated As Boolean
        Private hasPerm As Boolean
        Private isPerm As Boolean
        Private isDomainSaved As Boolean
        Private isMappingModified As Boolean
        Private isPermMappingModified As Boolean
        Private isUserPermMappingModified As Boolean
        Private isLduModified As Boolean
        Private isEditingNode As Boolean
        Private triggerListChanged As Boolean
        Private mappingsChanged As Boolean
        Private listMappingsChanged As Boolean
        Private columnOptionsChanged As Boolean
        Private isAdministratorViewChanged As Boolean
        Private modifiedFlag As Boolean
        ' Set while the column store page's boxes are filled (the flag ApplyColumnLists reads as isLoading).
        Private Property metadataColumnLoading As Boolean
            Get
                Return isLoading
            End Get
            Set(ByVal value As Boolean)
                isLoading = value
            End Set
        End Property
        Private XMLNeedToSave As Boolean
        Private IsDeleteMapping As Boolean
        Private entriesChanged As Boolean

        ' Names the form lists and the site it reads them from.
        Private domainNames As New List(Of String)
        Private groupNames As New List(Of String)
        Private existingLists As New List(Of String)
        Private loadedItemNames As New List(Of String)
        Private providerType As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.None
        Private selectedConstituentList As String
        Private selectedConstituentsTemplateIDs As Object
        Private selectedKeys As Object
        Private selectedMatchingConstituentList As Object

        ' The tab pages captured by their position in the constructor.
        Private step1Page, step2Page, step3Page, step4Page, step6Page, step7Page, step8Page, step9Page, step10Page, step11Page As TabPage

    End Class

End Namespace

Namespace ActivityLogExport

    Partial Public Class MappingSettingsForm

        ' The site whose lists the list pickers load (HandleActionRequest), signed in with the current user.
        Private siteUrl As String = String.Empty
        Private serverUrl As System.Net.ICredentials = System.Net.CredentialCache.DefaultCredentials
        Private userCredentials As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Ntlm
        ' The rows of the settings list the editors step through.
        Private totalItems As Integer

        ''' <summary>Adds an item to a list view group (invoked on the list's thread).</summary>
        Private Delegate Function AddDataItem(ByVal item As ListViewItem) As ListViewItem

        ''' <summary>Writes the settings report: all the tree's templates, or those under the given root groups.</summary>
        Private Sub ShowReport(ByVal allGroups As Boolean, ByVal ParamArray groups As TreeNode())
            Dim roots As IEnumerable(Of TreeNode) = If(allGroups, NavigationTreeView.Nodes.Cast(Of TreeNode)(), groups.Where(Function(node) node IsNot Nothing))
            For Each root As TreeNode In roots
                reportBuilder.AppendLine(root.Text)
                For Each template As TreeNode In root.Nodes
                    reportBuilder.AppendLine(vbTab & template.Text)
                Next
            Next
        End Sub

        ''' <summary>Shows the written report on the select-node page.</summary>
        Private Sub CompleteReport()
            SettingsTypeLabel.Text = reportBuilder.ToString()
        End Sub

        ''' <summary>The settings tree is owner-drawn (the constructor sets OwnerDrawAll): each node drawn as the tree draws it.</summary>
        Private Sub OnFolderTreeDrawNode(ByVal sender As Object, ByVal e As DrawTreeNodeEventArgs)
            e.DrawDefault = True
        End Sub

        Private Sub OnFolderTreeAfterCollapse(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            NavigationTreeView.Invalidate()
        End Sub

        ''' <summary>Whether a saved task names the template (the task settings keep the template's name).</summary>
        Private NotInheritable Class MappingValidator
            Public Shared Function IsMappingInUse(ByVal templateName As String, ByVal groupIndex As Integer) As Boolean
                If Not Directory.Exists(TaskManagerBase.TasksFolderPath) Then Return False
                For Each taskFile As String In Directory.GetFiles(TaskManagerBase.TasksFolderPath, "*.xml", SearchOption.AllDirectories)
                    If File.ReadAllText(taskFile).IndexOf(">" & templateName & "<", StringComparison.InvariantCultureIgnoreCase) >= 0 Then Return True
                Next
                Return False
            End Function
        End Class

        Partial Public Class ItemCollector
            Private count As Integer
            Private lst As ListView
            Private ctrl_ As MappingSettingsForm
            Private mUrl As String
            Private mFamily As Pelvera.SharePoint.Remoting.SPVersionFamily
            Private m_Type As CollectionModel.ListDefinitions.DefinitionType
        End Class

        Partial Friend Class ErrorDialog
            Public Property ErrorInfo As Exception
            Private ReadOnly Property LastException As Exception
                Get
                    Return ErrorInfo
                End Get
            End Property
        End Class

    End Class

End Namespace

Namespace CollectionModel

    Partial Public Class NodeFilter

        Private connectedSite As Pelvera.SharePoint.Remoting.SPWeb

        ''' <summary>Connects to the site (the mapping templates window's list pickers).</summary>
        Public Function ConnectToWeb(ByVal url As String, ByVal fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As RemoteSiteModel.SiteConnection
            connectedSite = Connect(url, fileUrl, updater)
            Return New RemoteSiteModel.SiteConnection(connectedSite)
        End Function

        ''' <summary>Hands the connected site's lists to the collector (GetLists).</summary>
        Public Sub SendRequest(ByVal requestType As Pelvera.SharePoint.Remoting.RequestManagement.RequestType, ByVal collector As CollectorBase, ByVal includeAll As Boolean, ByVal filter As String)
            If connectedSite Is Nothing OrElse requestType <> Pelvera.SharePoint.Remoting.RequestManagement.RequestType.GetLists Then Return
            For Each list As Pelvera.SharePoint.Remoting.SPList In connectedSite.Lists()
                collector.OnCollect(New ItemCollectResult(list.Title, connectedSite.Url, ItemCollectResult.MemberType.OtherMember))
            Next
        End Sub

    End Class

End Namespace

Namespace RemoteSiteModel

    ''' <summary>A connected site as the mapping templates window reads it: its address and its version.</summary>
    Public Class SiteConnection

        Private ReadOnly web As Pelvera.SharePoint.Remoting.SPWeb

        Public Sub New(ByVal web As Pelvera.SharePoint.Remoting.SPWeb)
            Me.web = web
        End Sub

        Public Function GetObjectUrl() As String
            Return web.Url
        End Function

        Public Function GetObjectVersion() As Pelvera.SharePoint.Remoting.SPVersion
            Return web.Version
        End Function

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class StatusEventArgs

        ''' <summary>The arguments the screen packed with its command key.</summary>
        Public Function GetArguments() As Object()
            Return CType(Argument, Object())
        End Function

    End Class

    Partial Public Class ProgressReporter

        Public Sub UpdateProcessStatus(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub UpdateProcessStatus(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub SetBusyStatus(ByVal busy As Boolean)
            ProgressMarquee = busy
        End Sub

    End Class

End Namespace

Namespace AppHost

    ''' <summary>The template folders of the mapping templates window: part 035's template folders (the tree's groups –
    ''' domain, user, column, column creation and list template mappings; the permission mappings' folder with its
    ''' separator, where the default permission mapping is written).</summary>
    Partial Public NotInheritable Class AccountSettingsStore

        Public Shared Function GetListsFolder() As String
            Return TaskManagerBase.DomainMappingFolderPath
        End Function

        Public Shared Function GetReportsFolder() As String
            Return TaskManagerBase.UserMappingFolderpath
        End Function

        Public Shared Function GetMappingsFolder() As String
            Return TaskManagerBase.ColumnMappingFolderPath
        End Function

        Public Shared Function GetColumnOptionsFolder() As String
            Return TaskManagerBase.ColumnCreationOptionsFolderPath
        End Function

        Public Shared Function GetListTemplateOptionsFolder() As String
            Return TaskManagerBase.ListCreationOptionFolderPath
        End Function

        Public Shared Function GetPermissionMappingFolder() As String
            Directory.CreateDirectory(TaskManagerBase.PermissionMappingFolderPath)
            Return TaskManagerBase.PermissionMappingFolderPath & Path.DirectorySeparatorChar
        End Function

    End Class

End Namespace

' The connected site's version family under the name the mapping templates window reads it by.
Namespace Pelvera.SharePoint.Remoting

    Public Module SiteConnectionVersion

        <System.Runtime.CompilerServices.Extension()>
        Public Function GetServerFamily(ByVal version As SPVersion) As SPVersionFamily
            Return version.Family
        End Function

    End Module

End Namespace

Namespace MessageResourcesNamespace

    Partial Friend NotInheritable Class MessageResources

        Public Shared ReadOnly Property ProductCaption() As String
            Get
                Return NameOf(ProductCaption)
            End Get
        End Property

    End Class

End Namespace

Namespace MetadataViewer

    Partial Public Class SharePointLoginForm

        ''' <summary>The metadata columns the dialog set (what the mapping templates window keeps of its choice).</summary>
        Public ReadOnly Property SelectedKeys() As List(Of String)
            Get
                Return setMetaColumns
            End Get
        End Property

    End Class

End Namespace

Namespace ActivityLogExport

    ''' <summary>The metadata columns to pick: the column picker opened for metadata.</summary>
    Public Class MetadataColumnPicker
        Inherits LoginForm

        Public Sub New()
            MyBase.New(False, String.Empty, String.Empty, True)
        End Sub

    End Class

    ''' <summary>Values read from a file (Pelvera.XPlica.UIManagement.Dialogs.LoadFromFileDialog): SelectedValues.</summary>
    Public Class ListItemsDialog
        Inherits Pelvera.XPlica.UIManagement.Dialogs.LoadFromFileDialog

        Public Sub New(ByVal loadUsers As Boolean, ByVal loadPermissions As Boolean)
            MyBase.New(loadUsers, loadPermissions)
        End Sub

        Public ReadOnly Property SelectedValues() As List(Of String)
            Get
                Return ExtractedList
            End Get
        End Property

    End Class

    ''' <summary>Users and groups read from the domain (Pelvera.XPlica.UIManagement.Dialogs.LoadFromDCDialog).</summary>
    Public Class GroupValuesDialog
        Inherits Pelvera.XPlica.UIManagement.Dialogs.LoadFromDCDialog

        Public ReadOnly Property PrimaryGroups() As List(Of String)
            Get
                Return UsersList
            End Get
        End Property

        Public ReadOnly Property SecondaryGroups() As List(Of String)
            Get
                Return GroupsList
            End Get
        End Property

    End Class

End Namespace
