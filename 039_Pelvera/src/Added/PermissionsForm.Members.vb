' The members of the template mappings window ActivityLogReports.PermissionsForm (the other version of
' ActivityLogExport.MappingSettingsForm) that no first-commit file declares: its three contracts (from its Implements
' clauses) and the fields, stores and helpers its halves read, written from their uses.
Imports Pelvera.XPlica
Imports Pelvera.Windows.Application.UI
Imports ExportTemplateWizard

Namespace Contracts

    ''' <summary>The selected mapping row's destination column.</summary>
    Public Interface IDesignerSupport
        Property Destination As String
    End Interface

    ''' <summary>The selected mapping row's source (its type, value and alternate value).</summary>
    Public Interface IEntryView
        Property SourceType As String
        Property Source As String
        Property AlternateValue As String
    End Interface

    ''' <summary>The user/domain mapping tables and the kind of the selected destination column.</summary>
    Public Interface IDestinationView
        Property ISFile As Boolean
        Property ISCustomField As Boolean
        Property DomainMappingTable As DataTable
        Property UserMappingTable As DataTable
        Function GetMappedUsersList() As Dictionary(Of String, String)
        Sub ModifyDomainGridView(ByVal sourceUser As String, ByVal destinationUser As String)
        Sub ModifyUserGridView(ByVal sourceUser As String, ByVal destinationUser As String)
    End Interface

End Namespace

Namespace ActivityLogReports

    Partial Public Class PermissionsForm

        ' The tree's root groups in the order the layout creates them (Added/PermissionsForm.Layout.vb), the same order as
        ' the mapping templates window's (domain, user, permission and column mappings, template directory, column
        ' options, list templates, column store).
        Private Const listNodeIndex As Integer = 0
        Private Const documentNodeIndex As Integer = 1
        Private Const viewNodeIndex As Integer = 2
        Private Const pageNodeIndex As Integer = 3
        Private Const tableNodeIndex As Integer = 4
        Private Const formNodeIndex As Integer = 5
        Private Const templateNodeIndex As Integer = 6
        Private Const targetColumnsNodeIndex As Integer = 7

        ' The rows of the metadata values list, in the order PopulateMetadataItems adds them (PermissionsForm.MetadataItems.vb).
        Private Const ImportFolderNameIndex As Integer = 0
        Private Const ImportFolderCreatedDateIndex As Integer = 1
        Private Const ImportFolderModifiedDateIndex As Integer = 2
        Private Const ImportFolderCreatedByIndex As Integer = 3
        Private Const ImportFolderModifiedByIndex As Integer = 4
        Private Const ImportFolderContentTypeIndex As Integer = 5
        Private Const ImportFileNameIndex As Integer = 6
        Private Const ImportFileCreatedDate As Integer = 7
        Private Const ImportFileModifiedDateIndex As Integer = 8
        Private Const ImportFileCreatedBy As Integer = 9
        Private Const ImportFileModifiedByIndex As Integer = 10
        Private Const ImportFileContentTypeIndex As Integer = 11
        Private Const ImportCheckInCommentsIndex As Integer = 12
        Private Const ImportDiscussionBoardLastUpdatedDateIndex As Integer = 13
        Private Const lastEditableIndex As Integer = ImportDiscussionBoardLastUpdatedDateIndex

        ' The resource names of the source kinds and log texts the metadata rows read (placeholders: each its own name).
        Private Const STRCONSTCOLUMN_1_CONTENT As String = NameOf(STRCONSTCOLUMN_1_CONTENT)
        Private Const STRCONSTCOLUMN_1_SQL As String = NameOf(STRCONSTCOLUMN_1_SQL)
        Private Const STRCONSTCOLUMN_1_XML As String = NameOf(STRCONSTCOLUMN_1_XML)
        Private Const STRLOGCAT_EXPIMPORT As String = NameOf(STRLOGCAT_EXPIMPORT)
        Private Const STRLOGCAT_EXTXPIMPORT As String = NameOf(STRLOGCAT_EXTXPIMPORT)
        Private Const STRLOGCAT_FLDNAME As String = NameOf(STRLOGCAT_FLDNAME)
        Private Const STRLOGACTION_SBCFLMDFDTTM As String = NameOf(STRLOGACTION_SBCFLMDFDTTM)
        Private Const STRLOGACTION_SBCFLMODDBY As String = NameOf(STRLOGACTION_SBCFLMODDBY)
        Private Const STRLOGACTION_SEARTHFILECONTENTTYPE As String = NameOf(STRLOGACTION_SEARTHFILECONTENTTYPE)
        Private Const STRLOGACTION_SETDISCBOARDDTTM As String = NameOf(STRLOGACTION_SETDISCBOARDDTTM)
        Private Const STRLOGACTION_SETFLDCNTTYP As String = NameOf(STRLOGACTION_SETFLDCNTTYP)
        Private Const STRLOGACTION_SETFLDCRDT As String = NameOf(STRLOGACTION_SETFLDCRDT)
        Private Const STRLOGACTION_SETFLDCRTBY As String = NameOf(STRLOGACTION_SETFLDCRTBY)
        Private Const STRLOGACTION_SETFLDMDFDATE As String = NameOf(STRLOGACTION_SETFLDMDFDATE)
        Private Const STRLOGACTION_SETUPDATECHKCMTS As String = NameOf(STRLOGACTION_SETUPDATECHKCMTS)
        Private Const STRLOGACTION_SETUPDATEFILECRTDT As String = NameOf(STRLOGACTION_SETUPDATEFILECRTDT)
        Private Const STRLOGACTION_SIMPFILECRDBY As String = NameOf(STRLOGACTION_SIMPFILECRDBY)
        Private Const STRLOGACTION_SIMPFILMDFIEDBY As String = NameOf(STRLOGACTION_SIMPFILMDFIEDBY)
        ''' <summary>The form's resource table: a name it does not hold reads as the name itself.</summary>
        Private ReadOnly resManager As New ResourceNames()

        ' The selected mapping row (the three contracts).
        Private SPDestination As String = String.Empty
        Private SourceFieldType As String = String.Empty
        Private SourceField As String = String.Empty
        Private SourceDefaultValue As String = String.Empty
        Private SPItemIsFile As Boolean
        Private SPItemIsCustom As Boolean
        Private ItemID As String
        Private arrMatch As Integer
        Private CurrentItemIndex As Integer
        Private selectedRowIndex As Integer

        ' The templates being edited (part 035's stores) and the template directory (the window's data source store).
        Private settingsMapping As MappingSettings
        Private activeMapping As UserMappingSettings
        Private columnOptionsMapping As ColumnCreationOptionsmanager
        Private listTemplateMapping As ListTemplateOptionsManager
        Private _columnStoreManager As ColumnStoreManager
        Private m_objColumnStore As ColumnStoreManager
        Private ReadOnly MappingData As New AppHost.DataSourceHelper()
        Private ReadOnly mappingReferences As New TemplateReferences()
        Private processStatusUpdater As New WizardViews.ProgressReporter(True, ProcessStartThreadUsage.OnlyForEveryProcessThread)

        ' The grids' tables: domains, users, permissions (source, destination; keyed where their callers find rows: the
        ' domain and permission on the destination, the user on the source), the column rows, custom fields, created
        ' columns, approval options, column options and list template pairs.
        Private mappingTable As DataTable = NewKeyedTable(1, ReportStrings.TableNameField(), ReportStrings.ListNameKey())
        Private cachedRows As DataTable = NewKeyedTable(0, ReportStrings.TableNameField(), ReportStrings.ListNameKey())
        Private keyedRows As DataTable = NewKeyedTable(1, ReportStrings.MappedListNameField(), ReportStrings.MappedColumnNameField())
        Private memberRowsource As DataTable = NewTable(ReportStrings.day(), ReportStrings.daz(), ReportStrings.dbc())
        Private rowSource As DataRow
        Private dtCustomFields As DataTable = NewKeyedTable(0, ReportStrings.daz(), ReportStrings.dbc())
        Private m_dtCreateAttributes As DataTable = NewKeyedTable(0, ReportStrings.dfc(), ReportStrings.dfe(), ReportStrings.dfg(), ReportStrings.dfi())
        Private m_dtApprovalContentTypeOptions As DataTable = NewKeyedTable(0, ReportStrings.dgq(), ReportStrings.dgt())
        Private DtGridColumOptionPairsList As DataTable = NewTable(ReportStrings.CaptionCellKey(), ReportStrings.ColumnNameCellKey(), ReportStrings.DisplayFormatCellKey(), ReportStrings.ColumnCellKey())
        Private DtGridListTemplateMappings As DataTable = NewTable(ReportStrings.SourceTemplateCellKey(), ReportStrings.SharePointTemplateCellKey())

        ' What changed since the last save.
        Private hasChanges As Boolean
        Private listDirty As Boolean
        Private mappingDirty As Boolean
        Private viewDirty As Boolean
        Private pageDirty As Boolean
        Private tableDirty As Boolean
        Private formDirty As Boolean
        Private templateDirty As Boolean
        Private allowEmptyMapping As Boolean
        Private isBusy As Boolean
        Private m_blnIsLoading As Boolean
        Private _isInitialized As Boolean

        ' Names the form lists.
        Private ReadOnly reservedNames As New List(Of String)
        Private ReadOnly disabledListItems As New List(Of String)
        Private itemNames As List(Of String)
        Private HTML As StringBuilder

        Private Shared Function NewTable(ByVal ParamArray columns As String()) As DataTable
            Dim table As New DataTable()
            For Each column As String In columns
                If Not table.Columns.Contains(column) Then table.Columns.Add(column, GetType(String))
            Next
            Return table
        End Function

        ''' <summary>A table keyed on one column (the callers look rows up by it with Rows.Find).</summary>
        Private Shared Function NewKeyedTable(ByVal keyColumn As Integer, ByVal ParamArray columns As String()) As DataTable
            Dim table As DataTable = NewTable(columns)
            table.PrimaryKey = New DataColumn() {table.Columns(keyColumn)}
            Return table
        End Function

        ' The metadata values list under the names the other halves read it by.
        Private ReadOnly Property SettingsList As ListView
            Get
                Return lv_FileDetails
            End Get
        End Property

        Private ReadOnly Property lvDestination As ListView
            Get
                Return lv_FileDetails
            End Get
        End Property

        Private ReadOnly Property columnListView As ListView
            Get
                Return lv_FileDetails
            End Get
        End Property

        Private ReadOnly Property ItemCount As Integer
            Get
                Return lv_FileDetails.Items.Count
            End Get
        End Property

        ' The permission mappings grid under the names the other halves read it by.
        Private ReadOnly Property assignmentsGrid As DataGridView
            Get
                Return permMappingsGrid
            End Get
        End Property

        Private ReadOnly Property entriesGrid As DataGridView
            Get
                Return permMappingsGrid
            End Get
        End Property

        ' The list template pairs grid under the name the page reset reads it by.
        Private ReadOnly Property ListTemplateGrid As DataGridView
            Get
                Return templateGrid
            End Get
        End Property

        ' The loaded template's rows: a domain, a user and a permission pair (source, destination).
        Private Sub EnumerateDomains(ByVal source As String, ByVal destination As String)
            mappingTable.Rows.Add(source, destination)
        End Sub

        Private Sub enumerateusers(ByVal source As String, ByVal destination As String)
            cachedRows.Rows.Add(source, destination)
        End Sub

        Private Sub EnumeratePermissions(ByVal source As String, ByVal destination As String)
            keyedRows.Rows.Add(source, destination)
        End Sub

        ' A pair the column editors hand back (IDestinationView): the row of that source updated, or a new one.
        Private Sub ModifyDomainGridView_Helper(ByVal sourceUser As String, ByVal destinationUser As String)
            Dim row As DataRow = mappingTable.Rows.Find(destinationUser)
            If row Is Nothing Then
                mappingTable.Rows.Add(sourceUser, destinationUser)
            Else
                row(0) = sourceUser
            End If
            listDirty = True
            hasChanges = True
        End Sub

        Private Sub ModifyUserGridView_Helper(ByVal sourceUser As String, ByVal destinationUser As String)
            Dim row As DataRow = cachedRows.Rows.Find(sourceUser)
            If row Is Nothing Then
                cachedRows.Rows.Add(sourceUser, destinationUser)
            Else
                row(1) = destinationUser
            End If
            mappingDirty = True
            hasChanges = True
        End Sub

        ''' <summary>The permission pairs loaded again from the saved template (the view's refresh and reset).</summary>
        Private Sub LoadEntries()
            keyedRows.Rows.Clear()
            activeMapping = UserMappingSettings.GetInstance(SelectedNodeText.Trim, False, False, True)
            For Each permission As MappingPermissions In activeMapping.PermissionsMapping.PermissionsList
                EnumeratePermissions(permission.Source, permission.Destination)
            Next
            keyedRows.AcceptChanges()
            viewDirty = False
        End Sub

        ''' <summary>Enter in the permission grid: the edited pairs are kept (saved with the template).</summary>
        Private Sub AcceptEntry()
            permMappingsGrid.EndEdit()
            keyedRows.AcceptChanges()
            viewDirty = True
            hasChanges = True
        End Sub

        Private Sub ClearSourceListSelection(ByVal sourceList As ListView)
            ClearListViewSelection(sourceList)
        End Sub

        ''' <summary>The third list (the source permission levels) into its text box, as the first two lists fill theirs.</summary>
        Private Sub RefreshCheckedListThree()
            Dim builder As New StringBuilder
            For Each item As ListViewItem In cmboBoxSrcPermissionLvl.CheckedItems
                builder.AppendFormat(ReportStrings.ListItemFormat, item.Text, ReportStrings.Separator)
            Next
            txtBxSourcePermLvl.Text = builder.ToString.Trim.TrimEnd(","c)
        End Sub

        ' The image of a new user or permission template node beside the group's image (3).
        Private Const userNodeSelectedImageIndex As Integer = 3

        ''' <summary>A new domain template: its page shown, empty, for the first names.</summary>
        Private Sub btnAddDomain_clickh()
            ShowTabPage(0)
            listDirty = True
            summaryBox.Focus()
        End Sub

        Private Sub m_PlayRadioButtonChangeSound()
            System.Media.SystemSounds.Beep.Play()
        End Sub

        ''' <summary>A resource table with no entries of its own: each name reads as itself.</summary>
        Private NotInheritable Class ResourceNames
            Public Function GetString(ByVal name As String) As String
                Return name
            End Function
        End Class

        ''' <summary>Whether a saved task names the template (the task settings keep the template's name).</summary>
        Private NotInheritable Class TemplateReferences
            Public Function IsInUse(ByVal templateName As String, ByVal groupIndex As Integer) As Boolean
                If Not Directory.Exists(TaskManagerBase.TasksFolderPath) Then Return False
                For Each taskFile As String In Directory.GetFiles(TaskManagerBase.TasksFolderPath, "*.xml", SearchOption.AllDirectories)
                    If File.ReadAllText(taskFile).IndexOf(">" & templateName & "<", StringComparison.InvariantCultureIgnoreCase) >= 0 Then Return True
                Next
                Return False
            End Function
        End Class

    End Class

End Namespace

Namespace Logging

    Partial Public NotInheritable Class LogService

        Public Shared ReadOnly Property Current() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Get
                Return Instance
            End Get
        End Property

    End Class

End Namespace

Namespace Contracts

    ' The template folders under the names the template mappings window copies templates in (part 035's folders).
    Partial Public NotInheritable Class CredentialHelper

        Public Shared Function ListsFolder() As String
            Return TaskManagerBase.DomainMappingFolderPath
        End Function

        Public Shared Function DocumentsFolder() As String
            Return TaskManagerBase.UserMappingFolderpath
        End Function

        Public Shared Function MappingsFolder() As String
            Return TaskManagerBase.ColumnMappingFolderPath
        End Function

        Public Shared Function ColumnOptionsFolder() As String
            Return TaskManagerBase.ColumnCreationOptionsFolderPath
        End Function

        Public Shared Function ListTemplateOptionsFolder() As String
            Return TaskManagerBase.ListCreationOptionFolderPath
        End Function

    End Class

End Namespace

Namespace AppHost

    ' The template directory's store (the window's data source store) under the names the template mappings window
    ' calls it by: a template's group started, a (name, value) row added, the rows read, emptied, deleted and saved.
    Partial Public Class DataSourceHelper

        Public Sub AddMapping(ByVal group As String)
            WriteEntry(group)
        End Sub

        Public Sub AddMapping(ByVal group As String, ByVal name As String, ByVal value As String)
            WriteEntry(group, name, value)
        End Sub

        Public Sub AddTable(ByVal group As String)
            WriteEntry(group)
        End Sub

        Public Sub ClearColumns(ByVal group As String)
            ResetUserPermmapping(group)
        End Sub

        Public Sub DeleteMapping(ByVal group As String)
            DeleteUserPermmapping(group)
        End Sub

        Public Function GetcolumnsforLookupList(ByVal group As String) As DataRow()
            Return GetRows(group)
        End Function

        Public Sub SaveSettings()
            Save()
        End Sub

    End Class

End Namespace

Namespace WizardViews

    ' The template mappings window's calls of its progress reporter: a keyed request posted (the reporter's Run), the
    ' status text and percentage, the busy marquee and the progress display.
    Partial Public Class ProgressReporter

        Public Sub InvokeMethod(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub RunWithProgress(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub SetStatus(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub Update(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub StartWork(ByVal busy As Boolean)
            ProgressMarquee = busy
        End Sub

        Public Sub SetVisible(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

    End Class

End Namespace
