' Sets up a multi-step settings form that maps source names to target names, with sites,
' properties, users and items. The constructor ties tab pages to step fields by position and
' builds in-memory DataTables, each bound as the data source of its own grid, so rows added to a
' table appear in that grid. Each table's primary key decides which duplicates it rejects. The
' fields keep connection defaults, name lists and fixed column positions.
Imports System.Text
Imports Pelvera.XPlica
Imports Pelvera.Windows.Application.UI
Imports ExportWizard

Namespace ActivityLogExport
Partial Public Class MappingSettingsForm : Inherits Windows.Forms.Form : Implements AppHost.IColumnEditor, AppHost.IColumnPage, AppHost.IFormState
    Private currentUrl As String = String.Empty
    ''' <summary>
    ''' Connections start with NTLM authentication and the BpcAd token provider until something in
    ''' the form changes these fields.
    ''' </summary>
    Private authenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode = Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Ntlm
    Private tokenProvider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.BpcAd
    Private folderService As New TaskFolderService
    Private selectedIndex As Integer = 0
    Private siteLookup As New Dictionary(Of String, String)
    Dim isFirstLoad As Boolean = True
    Dim pageIndex As Integer = 0
    Dim itemCount As Integer = 0
    Dim sourceItems As New List(Of String)
    Dim targetItems As New List(Of String)
    Dim selectedSources As New List(Of String)
    Dim selectedTargets As New List(Of String)
    Private siteUrls As New List(Of String)
    Private columnMappings As New List(Of MappingColumns)
    Private includedLists As New List(Of String)
    Private excludedLists As New List(Of String)
    Private isLoading As Boolean = False
    Private logBuilder As StringBuilder = New StringBuilder
    Private sourceTable As DataTable = New DataTable
    Private targetTable As DataTable = New DataTable
    Private rowIndex As Integer = 0
    Private modeText As String = Strings2.DefaultModeText()
    Private siteTable As DataTable
    Private propertyTable As DataTable
    Private isDirty As Boolean = False
    Private canClose As Boolean = True
    Private isConnected As Boolean = False
    Private isCancelled As Boolean = False
    ''' <summary>
    ''' Fixed cell positions in a grid row, with message at 7 after start at 5 and end at 6, so
    ''' changing grid columns means changing these numbers too.
    ''' </summary>
    Private selectIndex As Integer = 0
    Private nameIndex As Integer = 1
    Private urlIndex As Integer = 2
    Private typeIndex As Integer = 3
    Private statusIndex As Integer = 4
    Private messageIndex As Integer = 7
    Private startIndex As Integer = 5
    Private endIndex As Integer = 6

    ''' <summary>
    ''' A second set of positions, running from 0 to 12, plus a default position taken from
    ''' DefaultColumnIndex.
    ''' </summary>
    Private idIndex As Integer = 0
    Private titleIndex As Integer = 1
    Private pathIndex As Integer = 2
    Private ownerIndex As Integer = 3
    Private createdIndex As Integer = 4
    Private modifiedIndex As Integer = 5
    Private sizeIndex As Integer = 6
    Private versionIndex As Integer = 7
    Private authorIndex = 8
    Private editorIndex = 9
    Private permissionIndex = 10
    Private inheritIndex = 11
    Private itemTypeIndex = 12
    Private defaultIndex = DefaultColumnIndex
    ''' <summary>
    ''' Built once per form instance, so every use in this form shares the same progress reporter.
    ''' </summary>
    Private processStatusUpdater As New WizardViews.ProgressReporter(True, ProcessStartThreadUsage.OnlyForEveryProcessThread)

    Public Sub New(ByVal e As Boolean)
        InitializeComponent()
        ' TabPages is indexed from zero, so step4Page gets the fourth tab; the control needs at
        ' least eleven tabs or this throws ArgumentOutOfRangeException.
        step4Page = MainTabControl.TabPages(3)
        step3Page = MainTabControl.TabPages(2)
        step1Page = MainTabControl.TabPages(0)
        step2Page = MainTabControl.TabPages(1)
        step6Page = MainTabControl.TabPages(5)
        step7Page = MainTabControl.TabPages(6)
        step9Page = MainTabControl.TabPages(8)
        step10Page = MainTabControl.TabPages(9)
        step11Page = MainTabControl.TabPages(10)
        step8Page = MainTabControl.TabPages(7)

        ' Replaces the table made by the field initializer, so the grid binds only to this fully
        ' defined instance.
        sourceTable = New DataTable
        sourceTable.Columns.Add(New DataColumn(Strings2.SourceNameKey(), GetType(String), "", MappingType.Attribute))
        sourceTable.Columns.Add(New DataColumn(Strings2.TargetNameKey(), GetType(String), "", MappingType.Attribute))
        ' Keyed on the target name, so two rows that both map to "Title" raise a
        ' ConstraintException, while one source name may feed several targets.
        sourceTable.PrimaryKey = New DataColumn() {sourceTable.Columns(Strings2.TargetNameKey)}
        RecordsGrid.DataSource = sourceTable
        targetTable = New DataTable
        targetTable.Columns.Add(New DataColumn(Strings2.SourceNameKey(), GetType(String), "", MappingType.Attribute))
        targetTable.Columns.Add(New DataColumn(Strings2.TargetNameKey(), GetType(String), "", MappingType.Attribute))
        ' Keyed the other way, on the source name, so each source name appears at most once here.
        targetTable.PrimaryKey = New DataColumn() {targetTable.Columns(Strings2.SourceNameKey)}
        EditableGrid.DataSource = targetTable
        siteTable = New DataTable
        siteTable.Columns.Add(New DataColumn(Strings2.SiteNameKey(), GetType(String), "", MappingType.Attribute))
        siteTable.Columns.Add(New DataColumn(Strings2.SiteUrlKey(), GetType(String), "", MappingType.Attribute))
        ' Keyed on the site URL, so a site can be listed only once even if two sites share a
        ' display name.
        siteTable.PrimaryKey = New DataColumn() {siteTable.Columns(Strings2.SiteUrlKey)}
        SiteListGrid.DataSource = siteTable
        propertyTable = New DataTable
        ' A hidden auto-increment integer numbers each row, but the key is the property name, so
        ' the number only orders rows and never prevents duplicates.
        propertyTable.Columns.Add(New DataColumn(Strings2.DataColumnKey(), GetType(Int32), "", MappingType.Hidden))
        propertyTable.Columns.Add(New DataColumn(Strings2.PropertyNameKey(), GetType(String), "", MappingType.Attribute))
        propertyTable.Columns.Add(New DataColumn(Strings2.PropertyValueKey(), GetType(String), "", MappingType.Attribute))
        propertyTable.Columns(Strings2.DataColumnKey).AutoIncrement = True
        propertyTable.PrimaryKey = New DataColumn() {propertyTable.Columns(Strings2.PropertyNameKey)}
        PropertiesGrid.DataSource = propertyTable
        columnSource = New AppHost.DataSourceHelper()

        userMappingTable = New DataTable
        userMappingTable.Columns.Add(New DataColumn(Strings2.SourceUserKey(), GetType(String), "", MappingType.Attribute))
        userMappingTable.Columns.Add(New DataColumn(Strings2.TargetUserKey(), GetType(String), "", MappingType.Attribute))
        userMappingTable.Columns.Add(New DataColumn(Strings2.UserTypeKey(), GetType(String), "", MappingType.Attribute))
        userMappingTable.Columns.Add(New DataColumn(Strings2.UserValueKey(), GetType(String), "", MappingType.Attribute))
        ' Keyed on an auto-increment id rather than on the user names, so each new row gets the
        ' next number and the same source and target user pair may be added more than once.
        userMappingTable.Columns.Add(New DataColumn(Strings2.MappingIdKey(), GetType(Int32), "", MappingType.Attribute))
        userMappingTable.Columns(Strings2.MappingIdKey).AutoIncrement = True
        userMappingTable.PrimaryKey = New DataColumn() {userMappingTable.Columns(Strings2.MappingIdKey)}
        UserMappingGrid.DataSource = userMappingTable
        itemTable = New DataTable
        itemTable.Columns.Add(New DataColumn(Strings2.ItemNameKey(), GetType(String), "", MappingType.Attribute))
        itemTable.Columns.Add(New DataColumn(Strings2.ItemValueKey(), GetType(String), "", MappingType.Attribute))
        ' Keyed on the item name, so adding a second row with the same name raises a
        ' ConstraintException.
        itemTable.PrimaryKey = New DataColumn() {itemTable.Columns(Strings2.ItemNameKey)}
        ItemsGrid.DataSource = itemTable

        FolderTreeView.LineColor = SystemColors.GrayText
        ' With OwnerDrawAll, OnFolderTreeDrawNode must paint each node's text, lines and glyphs,
        ' using the GrayText line color set just above; a node the handler skips shows nothing.
        FolderTreeView.DrawMode = TreeViewDrawMode.OwnerDrawAll
        AddHandler FolderTreeView.DrawNode, AddressOf OnFolderTreeDrawNode
        AddHandler FolderTreeView.AfterCollapse, AddressOf OnFolderTreeAfterCollapse

    End Sub

End Class
End Namespace
