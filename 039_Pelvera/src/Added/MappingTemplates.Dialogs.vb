Imports Pelvera.XPlica

' The mapping templates' contracts, stores and pickers that no file of the first commit declares under these names,
' written from their callers: the mapping templates window ActivityLogExport.MappingSettingsForm (its Implements
' clauses) and its dialogs (ActivityLogExport MappingEditorForm, ColumnMappingForm; MetadataViewer DestinationNameForm,
' MappingOptionsForm).
Namespace AppHost

    ''' <summary>The mapping templates window as its column editors see it (nothing calls a member of it).</summary>
    Public Interface IColumnEditor
    End Interface

    ''' <summary>The column list the mapping editors step through and write back to (MappingSettingsForm.NavigationAndSettings.vb).</summary>
    Public Interface IColumnPage
        Function CanMoveNext() As Boolean
        Function CanMovePrevious() As Boolean
        Function DoNext() As Boolean
        Function DoPrevious() As Boolean
        Function DoSelect(ByVal destination As String) As Boolean
        Function IsFileContentApprovalEnabled() As Boolean
        Function IsFolderContentApprovalEnabled() As Boolean
        Sub ModifyListView(ByVal destination As String, ByVal sourcetype As String, ByVal source As String, ByVal defaultvalue As String, ByVal isItemExists As Boolean)
    End Interface

    ''' <summary>The selected mapping row and the user/domain tables of the mapping templates window.</summary>
    Public Interface IFormState
        Property Destination As String
        Property SourceType As String
        Property Source As String
        Property AlternateValue As String
        Property ISFile As Boolean
        Property ISCustomField As Boolean
        ReadOnly Property SelectedNodeText As String
        Property IsModified As Boolean
        Property DomainMappingTable As DataTable
        Property UserMappingTable As DataTable
        Function GetMappedUsersList() As Dictionary(Of String, String)
        Sub ModifyDomainGridView(ByVal sourceUser As String, ByVal destinationUser As String)
        Sub ModifyUserGridView(ByVal sourceUser As String, ByVal destinationUser As String)
    End Interface

End Namespace

' The other version's collection of a web's members (MappingSettingsForm's ItemCollector; MetadataViewer.SiteCollector
' implements the same): the request manager hands each member it finds to the collector.
Namespace Pelvera.SharePoint.Remoting

    ''' <summary>Where a collection runs: the site's address and its version family.</summary>
    Public Interface ISPVersion
        ReadOnly Property Family As SPVersionFamily
        ReadOnly Property Url As String
    End Interface

End Namespace

Namespace CollectionModel

    Public Interface CollectorBase
        Inherits Pelvera.SharePoint.Remoting.ISPVersion
        Sub OnCollect(ByVal result As CollectResult)
        ReadOnly Property Name As String
        ReadOnly Property Type As ListDefinitions.DefinitionType
    End Interface

    ''' <summary>One member a collection hands on.</summary>
    Public Class CollectResult
    End Class

    Namespace ListDefinitions
        Public Enum DefinitionType
            List
        End Enum
    End Namespace

End Namespace

Namespace AppHost

    ''' <summary>The mapping templates window's store of named groups of (name, value) rows – the user-permission mappings,
    ''' the template directory's entries and the column rows (MappingSettingsForm, DestinationNameForm, MappingOptionsForm,
    ''' ItemOptionsPage) – kept in one XML file in part 035's column mapping folder.</summary>
    Public Class DataSourceHelper

        Private Const GroupColumn As String = "Group"
        Private ReadOnly store As New DataTable("Entries")

        Public Sub New()
            store.Columns.Add(GroupColumn, GetType(String))
            store.Columns.Add(ExportWizard.Strings2.TemplateNameColumn(), GetType(String))
            store.Columns.Add(ExportWizard.Strings2.TemplateValueColumn(), GetType(String))
            ' The column rows read the same two values under their own names.
            AddAlias(ExportWizard.Strings2.DESTINATION_ManagedProperty(), ExportWizard.Strings2.TemplateNameColumn())
            AddAlias(ExportWizard.Strings2.VALUE_Value(), ExportWizard.Strings2.TemplateValueColumn())
            If File.Exists(StorePath) Then store.ReadXml(StorePath)
        End Sub

        Private Sub AddAlias(ByVal name As String, ByVal column As String)
            If Not store.Columns.Contains(name) Then store.Columns.Add(name, GetType(String), "[" & column & "]")
        End Sub

        Private Shared ReadOnly Property StorePath As String
            Get
                Directory.CreateDirectory(TaskManagerBase.ColumnMappingFolderPath)
                Return Path.Combine(TaskManagerBase.ColumnMappingFolderPath, "DataSources.xml")
            End Get
        End Property

        Private Function FindRows(ByVal group As String, ByVal withValues As Boolean) As DataRow()
            Dim filter As String = GroupColumn & " = '" & group.Replace("'", "''") & "'"
            If withValues Then filter &= " AND [" & ExportWizard.Strings2.TemplateNameColumn() & "] IS NOT NULL"
            Return store.Select(filter)
        End Function

        ''' <summary>The group's (name, value) rows.</summary>
        Public Function GetRows(ByVal group As String) As DataRow()
            Return FindRows(group, True)
        End Function

        Public Function GetFolderEntries(ByVal group As String) As DataRow()
            Return FindRows(group, True)
        End Function

        ''' <summary>Starts a group (a row with no values).</summary>
        Public Sub WriteEntry(ByVal group As String)
            If Not NameExists(group) Then store.Rows.Add(group, Nothing, Nothing)
        End Sub

        Public Sub WriteFolderStart(ByVal group As String)
            WriteEntry(group)
        End Sub

        Public Sub WriteEntry(ByVal group As String, ByVal name As String, ByVal value As String)
            store.Rows.Add(group, name, value)
        End Sub

        Public Function NameExists(ByVal group As String) As Boolean
            Return FindRows(group, False).Length > 0
        End Function

        Public Function IsGroupMappingName(ByVal group As String) As Boolean
            Return NameExists(group)
        End Function

        Public Function GetTemplateNames() As List(Of String)
            Dim names As New List(Of String)
            For Each row As DataRow In store.Rows
                Dim group As String = CStr(row(GroupColumn))
                If Not names.Contains(group) Then names.Add(group)
            Next
            Return names
        End Function

        ''' <summary>Empties a group's rows (the group stays).</summary>
        Public Sub ResetUserPermmapping(ByVal group As String)
            For Each row As DataRow In FindRows(group, True)
                store.Rows.Remove(row)
            Next
            WriteEntry(group)
        End Sub

        Public Sub ResetUserPermmapping(ByVal group As String, ByVal source As String, ByVal target As String)
            WriteEntry(group, source, target)
        End Sub

        Public Sub DeleteUserPermmapping(ByVal group As String)
            For Each row As DataRow In FindRows(group, False)
                store.Rows.Remove(row)
            Next
        End Sub

        Public Sub RemoveUserPermMapping(ByVal group As String)
            DeleteUserPermmapping(group)
        End Sub

        Public Sub Save()
            store.WriteXml(StorePath, XmlWriteMode.WriteSchema)
        End Sub

    End Class

End Namespace

Namespace CollectionModel

    ''' <summary>A member a site collection hands on: its name and kind (a list, a user, another member).</summary>
    Public Class ItemCollectResult
        Inherits CollectResult

        Public Enum MemberType
            MiscMember
            UserMember
            OtherMember
        End Enum

        Public Sub New(ByVal name As String, ByVal url As String, ByVal kind As MemberType)
            Me.Name = name
            Me.Url = url
            MemberKind = kind
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Url As String
        Public ReadOnly Property MemberKind As MemberType

        Public Function ItemName() As String
            Return Name
        End Function

        Public Function ItemUrl() As String
            Return Url
        End Function
    End Class

End Namespace

' The pickers the mapping templates window and its column editor open, under the names they open them by: the built
' dialogs of this part and 027 that do the same work (their constructors and results under the callers' names).
Namespace ActivityLogExport

    ''' <summary>A site's libraries and columns to pick (027's column picker, ActivityExport.LibraryBrowserForm): the
    ''' site's address and user, the picked names (CheckedLibraries).</summary>
    Public Class LoginForm
        Inherits ActivityExport.LibraryBrowserForm

        Public Sub New(ByVal rememberLogin As Boolean, ByVal url As String, ByVal userName As String, ByVal isMetadata As Boolean)
            MyBase.New(Nothing, False, url, userName)
            rememberLoginChoice = rememberLogin
        End Sub

        Public ReadOnly Property CheckedLibraries() As Dictionary(Of String, String)
            Get
                Return SelectedColumns
            End Get
        End Property

    End Class

End Namespace

Namespace ActivityLogExport

    Partial Public Class MappingEditorForm
        ' The column list the editor steps through (its constructor keeps it).
        Private columnPage As AppHost.IColumnPage
    End Class

    Partial Public Class LoginForm
        Private ReadOnly rememberLoginChoice As Boolean

        ''' <summary>The remember-me choice the dialog was opened with.</summary>
        Public ReadOnly Property RememberLogin() As Boolean
            Get
                Return rememberLoginChoice
            End Get
        End Property

        Public Property UserAccount() As String
            Get
                Return UserName
            End Get
            Set(ByVal value As String)
                UserName = value
            End Set
        End Property

        Public Property LastSelectedIndex As Integer
    End Class

End Namespace

Namespace MetadataViewer

    Partial Public Class DestinationNameForm
        Private ColumnDataStore As AppHost.DataSourceHelper
    End Class

    Partial Public Class MappingOptionsForm
        Private ColumnDataStore As AppHost.DataSourceHelper
    End Class

    ''' <summary>The mapping dialogs' message texts by key (a translation table in no file): placeholders, each its key.</summary>
    Friend NotInheritable Class Languages
        Private Sub New()
        End Sub

        Public Shared Function Translation(ByVal key As String) As String
            Return key
        End Function
    End Class

End Namespace

Namespace AppHost

    ''' <summary>The mapping files' folders the destination name dialog checks a new name against (part 035's template
    ''' folders), and the name checks of the mapping dialogs (a file name: no character a file name can't hold).</summary>
    Partial Public NotInheritable Class AccountSettingsStore

        Public Shared Function GetMappingPath() As String
            Return TaskManagerBase.UserMappingFolderpath
        End Function

        Public Shared Function GetProfilesMappingPath() As String
            Return Path.Combine(Path.GetDirectoryName(TaskManagerBase.ColumnMappingFolderPath), "ProfileMapping")
        End Function

        Public Shared Function GetUpsMappingPath() As String
            Return Path.Combine(Path.GetDirectoryName(TaskManagerBase.ColumnMappingFolderPath), "UpsMapping")
        End Function

        Public Shared Function GetChkInColMappingPath() As String
            Return TaskManagerBase.ColumnMappingFolderPath
        End Function

        Public Shared Function GetOwdMappingPath() As String
            Return Path.Combine(Path.GetDirectoryName(TaskManagerBase.ColumnMappingFolderPath), "OwdMapping")
        End Function

        Public Shared Function IsValidName(ByVal name As String) As Boolean
            Return TaskManagerBase.IsValidFileName(name)
        End Function

        Public Shared Function IsValidObjectName(ByVal name As String) As Boolean
            Return TaskManagerBase.IsValidFileName(name)
        End Function

    End Class

End Namespace
