' Holds the wizard form's state and builds the mapping tables behind its domain, user and
' permission grids. The flag-taking constructor first runs the parameterless one so the controls
' exist, then keeps the nine tab pages as step pages, binds a fresh two-column table to each grid
' and makes the template tree owner-drawn. The error helpers show and clear warnings on individual
' controls through one ErrorProvider. The remaining members expose the selected template's name
' and a navigation flag through the approval mapping contract.
Imports System.Text

Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.DocKIT.Controls

Imports Pelvera.Windows.Application.UI
Imports TaskWizard

Namespace MappingWizard

Partial Public Class MappingWizardForm
    Implements MetadataMappingContracts.IMappingGrids
    Implements MetadataMappingContracts.IPermissionMapping
    Implements MetadataMappingContracts.IApprovalMappingView
    Implements MetadataMappingContracts.IColumnMappingHost

    Private _isFirstLoad As Boolean = True
    Private _isFirstShow As Boolean = True
    Private _isLoading As Boolean = False
    Private _currentStep As Integer = 0
    Private _previousStep As Integer = 0
    Private _sourceUsers As List(Of String) = New List(Of String)
    Private _destinationUsers As List(Of String) = New List(Of String)
    Private _sourcePermissions As List(Of String) = New List(Of String)
    Private _destinationPermissions As List(Of String) = New List(Of String)
    Private _taskOperations As TaskOperations = New TaskOperations()
    Private _selectedIndex As Integer = 0
    Private _mappedValues As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Private _retryCount As Integer = 0
    Private _defaultText As String = ResourceStrings.DefaultText()
    Private _selectedItems As List(Of String) = New List(Of String)
    Private _hasChanges As Boolean = False
    Private _domainTable As DataTable = New DataTable
    Private _userTable As DataTable = New DataTable
    Private _permissionTable As DataTable = New DataTable
    Private _columnIndexes As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
    Private _sourceDomains As List(Of String) = New List(Of String)
    Private _destinationDomains As List(Of String) = New List(Of String)
    Private _sourceColumns As List(Of String) = New List(Of String)
    Private _destinationColumns As List(Of String) = New List(Of String)
    Private _excludedColumns As List(Of String) = New List(Of String)
    Private _templateNames As List(Of String) = New List(Of String)
    Private _siteUrl As String = String.Empty
    Private _authenticationMode As SPAuthenticationMode = SPAuthenticationMode.Windows
    Private _stsProvider As StsProvider = StsProvider.None
    Private _mappingColumns As List(Of MappingColumns) = New List(Of MappingColumns)
    Private _selectedLists As List(Of String) = New List(Of String)
    Private _isCancelled As Boolean = False
    Private _logBuilder As StringBuilder = New StringBuilder
    Private _isValid As Boolean = True
    Private _isProcessing As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so that handlers elsewhere in the class can attach to its events with
    ''' Handles clauses.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False, ProcessStartThreadUsage.SeparateThread)

    Private _isFiredByNavigation As Boolean

    ''' <summary>
    ''' Me.New() must stay the first statement, because every following line reads controls that
    ''' InitializeComponent creates.
    ''' </summary>
    Public Sub New(ByVal isEpmInstalled As Boolean)

        ' The parameterless constructor runs InitializeComponent and joins the buttons' and lists' handlers.
        Me.New()

        ' Add any initialization after the InitializeComponent() call.
        _stepPage1 = WizardPages.TabPages.Item(0)
        ' Pages are taken by position, so the tab order in WizardPages must match the step order,
        ' and fewer than nine tabs makes Item throw ArgumentOutOfRangeException.
        _stepPage2 = WizardPages.TabPages.Item(1)
        _stepPage3 = WizardPages.TabPages.Item(2)
        _stepPage4 = WizardPages.TabPages.Item(3)
        _stepPage5 = WizardPages.TabPages.Item(4)
        _stepPage6 = WizardPages.TabPages.Item(5)
        _stepPage7 = WizardPages.TabPages.Item(6)
        _stepPage8 = WizardPages.TabPages.Item(7)
        _stepPage9 = WizardPages.TabPages.Item(8)


        ' The tables built at field declaration are replaced here, so the grids are bound only to
        ' these instances.
        _domainTable = New DataTable
        _domainTable.Columns.Add(New DataColumn(ResourceStrings.SourceColumnName(), GetType(String), "", MappingType.Attribute))
        _domainTable.Columns.Add(New DataColumn(ResourceStrings.DestinationColumnName(), GetType(String), "", MappingType.Attribute))
        ' The domain table is keyed on the destination column. Two rows with the same destination
        ' break the key constraint, while one source domain may appear in several rows.
        _domainTable.PrimaryKey = New DataColumn() {_domainTable.Columns.Item(ResourceStrings.DestinationColumnName())}
        DomainGridView.DataSource = _domainTable

        _userTable = New DataTable
        _userTable.Columns.Add(New DataColumn(ResourceStrings.SourceColumnName(), GetType(String), "", MappingType.Attribute))
        _userTable.Columns.Add(New DataColumn(ResourceStrings.DestinationColumnName(), GetType(String), "", MappingType.Attribute))
        ' Unlike domains, users are keyed on the source column, so each source user maps once, but
        ' several source users can share one destination.
        _userTable.PrimaryKey = New DataColumn() {_userTable.Columns.Item(ResourceStrings.SourceColumnName())}
        UserGridView.DataSource = _userTable

        _permissionTable = New DataTable
        _permissionTable.Columns.Add(New DataColumn(ResourceStrings.SourceColumnName(), GetType(String), "", MappingType.Attribute))
        _permissionTable.Columns.Add(New DataColumn(ResourceStrings.DestinationColumnName(), GetType(String), "", MappingType.Attribute))
        ' Permissions use the same source-keyed rule as users.
        _permissionTable.PrimaryKey = New DataColumn() {_permissionTable.Columns.Item(ResourceStrings.SourceColumnName())}
        permissionsGridview.DataSource = _permissionTable
        TemplateTreeView.LineColor = SystemColors.GrayText
        ' With OwnerDrawAll the control paints no part of a node itself, so OnDrawTreeNode must
        ' draw the text, lines and images.
        TemplateTreeView.DrawMode = TreeViewDrawMode.OwnerDrawAll
        AddHandler TemplateTreeView.DrawNode, AddressOf OnDrawTreeNode
        ' After a collapse, this handler gets the chance to repaint a node whose image is missing.
        AddHandler TemplateTreeView.AfterCollapse, AddressOf RedrawTemplateNodeIfMissingImage

    End Sub

    Public ReadOnly Property TemplateName As String Implements MetadataMappingContracts.IApprovalMappingView.TemplateName
        Get
            ' A node must be selected first, because SelectedNode is Nothing otherwise and reading
            ' its Text throws.
            Return TemplateTreeView.SelectedNode.Text()
        End Get
    End Property

    ''' <summary>
    ''' Plain backing field with no side effects; callers set it and read it back through the
    ''' contract.
    ''' </summary>
    Public Property IsFiredByNavigation As Boolean Implements MetadataMappingContracts.IApprovalMappingView.IsFiredByNavigation
        Get
            Return Me._isFiredByNavigation
        End Get
        Set(ByVal value As Boolean)
            Me._isFiredByNavigation = value
        End Set
    End Property

    ''' <summary>
    ''' The icon marks the control, and a modal box then repeats the message. The control must sit
    ''' on a form, because FindForm returns Nothing otherwise.
    ''' </summary>
    Protected Sub ShowError(ByVal control As Control, ByVal message As String)
        ErrorProvider1.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        ErrorProvider1.SetError(control, message)
        MessageBox.Show(message, control.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Protected Sub ClearError(ByVal control As Control)
        ' An empty message removes the icon from this control only.
        ErrorProvider1.SetError(control, "")
    End Sub

    ''' <summary>
    ''' Returns an empty string when no error is set, so callers can test for an error by checking
    ''' for an empty result.
    ''' </summary>
    Protected Function GetError(ByVal control As Control) As String
        Return ErrorProvider1.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        ' Removes the error settings from every control that this ErrorProvider tracks.
        ErrorProvider1.Clear()
    End Sub

End Class
End Namespace
