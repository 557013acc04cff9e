' The dialogs of the template mappings window (ActivityLogReports.PermissionsForm) under the names and members it calls
' them by: the built dialogs of the mapping templates window (ActivityLogExport.MappingSettingsForm) that open at the same
' places – the new template name (TemplateNameDialog), the copied template's name (DestinationNameForm), the names read
' from a file and from the domain (ListItemsDialog, GroupValuesDialog), the site sign-in (SharePointLoginForm), the
' column pickers (LoginForm, MetadataViewer's column picker), the column option (TermCreationDialog) and the new
' template's group (MappingOptionsForm).
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ActivityLogReports

    Public Class MappingNameDialog
        Inherits ActivityLogExport.TemplateNameDialog

        Public ReadOnly Property MappingName() As String
            Get
                Return TemplateName
            End Get
        End Property
    End Class

    Public Class ItemEditDialog
        Inherits MetadataViewer.DestinationNameForm

        Public Sub New(ByVal sourceName As String, ByVal isProfile As Boolean, ByVal group As Integer)
            MyBase.New(sourceName, isProfile, group)
        End Sub

        Public ReadOnly Property ItemName() As String
            Get
                Return DestinationName
            End Get
        End Property
    End Class

    Public Class IncludeItemsDialog
        Inherits ActivityLogExport.ListItemsDialog

        Public Sub New(ByVal loadUsers As Boolean, ByVal loadPermissions As Boolean)
            MyBase.New(loadUsers, loadPermissions)
        End Sub

        Public ReadOnly Property ItemNames() As List(Of String)
            Get
                Return SelectedValues
            End Get
        End Property
    End Class

    Public Class ExcludeItemsDialog
        Inherits ActivityLogExport.GroupValuesDialog

        Public ReadOnly Property ItemNames() As List(Of String)
            Get
                Return PrimaryGroups.Concat(SecondaryGroups).ToList()
            End Get
        End Property
    End Class

    Public Class SiteSelectionDialog
        Inherits MetadataViewer.SharePointLoginForm

        Public Sub New(ByVal showUrl As Boolean, ByVal showProvider As Boolean)
            MyBase.New(showUrl, showProvider)
        End Sub

        Public ReadOnly Property SiteUrl() As String
            Get
                Return SharePointUrl
            End Get
        End Property

        ''' <summary>The request manager of the site signed in to (its credentials, authentication and provider).</summary>
        Public ReadOnly Property RequestManager() As HttpRequestManager
            Get
                Return New HttpRequestManager(Credentials, String.Empty, AuthenticationMode, STSProvider, Me)
            End Get
        End Property
    End Class

    Public Class ColumnSelectionDialog
        Inherits ActivityLogExport.LoginForm

        Public Sub New(ByVal isMetadata As Boolean, ByVal userName As String, ByVal password As String, ByVal showLists As Boolean)
            MyBase.New(isMetadata, userName, password, showLists)
        End Sub

        Public ReadOnly Property CheckedColumns() As Dictionary(Of String, String)
            Get
                Return CheckedLibraries
            End Get
        End Property
    End Class

    Public Class SourceSelectionDialog
        Inherits ActivityLogExport.MetadataColumnPicker

        Public ReadOnly Property CheckedMetadataColumns() As Dictionary(Of String, String)
            Get
                Return CheckedLibraries
            End Get
        End Property
    End Class

    Public Class ColumnOptionDialog
        Inherits ActivityLogExport.TermCreationDialog

        Public ReadOnly Property SourceList() As String
            Get
                Return EmptyString
            End Get
        End Property

        Public ReadOnly Property SourceColumn() As String
            Get
                Return SourceColumnName
            End Get
        End Property

        Public ReadOnly Property SourceColumnType() As String
            Get
                Return ContentType
            End Get
        End Property

        Public ReadOnly Property TargetValue() As String
            Get
                Return ShowFieldName
            End Get
        End Property

        Public ReadOnly Property LookupList() As String
            Get
                Return TargetListName
            End Get
        End Property

        Public ReadOnly Property TermStore() As String
            Get
                Return TermStoreName
            End Get
        End Property

        Public ReadOnly Property TermGroup() As String
            Get
                Return GroupName
            End Get
        End Property

        Public ReadOnly Property hsx() As String
            Get
                Return LookupListName
            End Get
        End Property
    End Class

End Namespace

Namespace CollectRequests

    Public Class SelectionDialog
        Inherits MetadataViewer.MappingOptionsForm

        Public Sub New(ByVal initialGroup As Integer)
            MyBase.New(initialGroup)
        End Sub

        Public ReadOnly Property mappingName() As String
            Get
                Return SavedDestinationName
            End Get
        End Property

        Public ReadOnly Property NodeType() As String
            Get
                Return SelectedGroupName
            End Get
        End Property
    End Class

End Namespace
