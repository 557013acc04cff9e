' Declares the controls and working state of a Windows Forms dialog with a source pane and a
' destination pane, each having path and folder text boxes, browse and view drop-downs, search
' boxes with back/next paging strips, and a grid of export entries with remove and reordering
' buttons. Every control sits in a Friend WithEvents field, so handlers bound with Handles clauses
' follow whichever instance a field holds. Construction runs the field initializers first and then
' calls InitializeControls followed by JoinLayoutControls. Dispose releases the component
' container before the base Form cleans up.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.XPlica.Exporting

Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SharePointBrowserForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each Friend WithEvents field is Nothing until a control is stored in it, and reassigning one
    ''' detaches Handles-bound handlers from the old control and attaches them to the new one. Code
    ''' that runs before the controls are assigned must not touch these fields.
    ''' </summary>
    Friend WithEvents _buttonImageList As System.Windows.Forms.ImageList
    Friend WithEvents _okButton As System.Windows.Forms.Button
    Friend WithEvents _destinationUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _destinationTitleLabel As System.Windows.Forms.Label
    Friend WithEvents _destinationTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents _sourcePanel As System.Windows.Forms.Panel
    Friend WithEvents _titlePanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' The Splitter sits between the source and destination panels declared around it. The panels
    ''' themselves are plain Panel fields with no layout rules of their own here.
    ''' </summary>
    Friend WithEvents _sourceDestinationSplitter As System.Windows.Forms.Splitter
    Friend WithEvents _destinationPanel As System.Windows.Forms.Panel
    Friend WithEvents _backGroundPanel As System.Windows.Forms.Panel
    Friend WithEvents _sourceTitlePanel As System.Windows.Forms.Panel
    Friend WithEvents _sourcePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _sourceTitleLabel As System.Windows.Forms.Label
    Friend WithEvents _sourceSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents _sourceViewPage As System.Windows.Forms.TabPage
    Friend WithEvents _destinationSplitContainer As System.Windows.Forms.SplitContainer
    ''' <summary>
    ''' The destination tab control groups TabPage fields such as _exportItemsPage and
    ''' _destinationViewPage. The search-result pages are declared separately further down.
    ''' </summary>
    Friend WithEvents _destinationTabControl As System.Windows.Forms.TabControl
    Friend WithEvents _exportItemsPage As System.Windows.Forms.TabPage
    Friend WithEvents _destinationViewPage As System.Windows.Forms.TabPage
    Friend WithEvents _exportItemsPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' The export grid is the only DataGridView declared in this class. The many
    ''' DataGridViewTextBoxColumn fields below are its likely columns, but nothing in this
    ''' declaration ties them to it.
    ''' </summary>
    Friend WithEvents _exportItemsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents _toolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents _toolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _removeAllButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _removeButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _orderingPanel As System.Windows.Forms.Panel
    Friend WithEvents _moveLastButton As System.Windows.Forms.Button
    Friend WithEvents _moveTopButton As System.Windows.Forms.Button
    ''' <summary>
    ''' The source and destination view lists are ContextMenuStrip fields, not ListView controls,
    ''' despite their names.
    ''' </summary>
    Friend WithEvents _sourceViewList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _destinationViewList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _sourceExploreButton As System.Windows.Forms.Button
    Friend WithEvents _sourceFolderLabel As System.Windows.Forms.Label
    Friend WithEvents _sourceFolderUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _sourceToolStrip As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Three menu items (folders only, files only, folders and files) hang under this drop-down.
    ''' The destination side declares the same trio under _destinationBrowseLevelOption, singular as
    ''' it stands.
    ''' </summary>
    Friend WithEvents _sourceBrowseLevelOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents _sourceFoldersOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _sourceFilesOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _sourceFoldersAndFilesOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _refreshSourceButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _sourceItemsCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _sourceUpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _sourceHomeToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents _sourceConnectedSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _sourceRootSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _destinationViewOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents _destinationGoToToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _destinationBrowseLevelOption As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents _destinationFoldersOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _destinationFilesOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _destinationFoldersAndFilesOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _refreshDestinationButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _destinationItemsCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _destinationUpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _destinationHomeToolStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents _destinationConnectedSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _destinationRootSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _destinationExploreButton As System.Windows.Forms.Button
    Friend WithEvents _destinationFolderLabel As System.Windows.Forms.Label
    Friend WithEvents _destinationFolderUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _sourceSearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _sourceSearchButton As System.Windows.Forms.Button
    Friend WithEvents _searchResultsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _columnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _columnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _searchToolStrip As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' Next, page-count label, page-count text box and back button make up the source paging strip.
    ''' The destination side repeats the same four controls under matching names.
    ''' </summary>
    Friend WithEvents _sourceNextButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _sourcePageCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _sourcePageCountTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents _sourceBackButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _addButton As System.Windows.Forms.Button
    Friend WithEvents _destinationSearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents _destinationSearchResultsTabPage As System.Windows.Forms.TabPage
    Friend WithEvents _destinationSearchToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents _destinationNextButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _destinationPageCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents _destinationPageCountTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents _destinationBackButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents _columnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _destinationAdvancedSearchLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents _sourceAdvancedSearchLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents _columnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents _sourceSearchResultsCountLabel As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' _sourceDestResultsCountLabel is a second ToolStripLabel distinct from
    ''' _sourceSearchResultsCountLabel. Keep the two apart when wiring counts.
    ''' </summary>
    Friend WithEvents _sourceDestResultsCountLabel As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' The numbered grid columns run from 1 to 17 and are all plain text-box columns.
    ''' _sourceViewOptions, declared between the eleventh and twelfth, is a ToolStripDropDownButton,
    ''' not a column.
    ''' </summary>
    Friend WithEvents _exportGridColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _sourceViewOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents _exportGridColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _exportGridColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _snoColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' _traversalButtonColumn is the only DataGridViewButtonColumn among the column fields. Every
    ''' other column field is a text-box column.
    ''' </summary>
    Friend WithEvents _traversalButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents _sourceTitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _sourceDataColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _destinationDataColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _sourceListUrlColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _itemTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _siteTemplateColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _featureActivationOptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _traversalOptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _createRootFolderColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _createUnavailableFolderColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _siteCreationOptionColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _webPartHandlerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _landingPageHandlerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _formHandlerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _listViewHandlerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _pageWpHandlerColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents _existingWpHandlerColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' _taskSettings has no initializer and stays Nothing until some code assigns it. Any reader
    ''' must allow for that.
    ''' </summary>
    Private _taskSettings As Model.TaskSettings
    ''' <summary>
    ''' These path and title strings start as Nothing. VB's = operator treats Nothing and "" as
    ''' equal, but Is Nothing and IsNothing do not.
    ''' </summary>
    Private _initialSourcePath As String
    Private _initialSourceBase As String
    Private _initialTargetPath As String
    Private _destinationTitle As String
    ''' <summary>
    ''' Of these flags, only _hasSubPath starts True. The loaded, prompt-shown and exporting flags
    ''' all start False.
    ''' </summary>
    Private _sourceLoaded As Boolean = False
    Private _closePromptShown As Boolean = False
    Private _exporting As Boolean = False
    Private _hasSubPath As Boolean = True
    ''' <summary>
    ''' Unlike _searchText, _searchFilter and the other query strings further down, these two start
    ''' as String.Empty. So a .Length call on them cannot throw a NullReferenceException before
    ''' first assignment.
    ''' </summary>
    Private _sourceSearchQuery As String = String.Empty
    Private _destinationSearchQuery As String = String.Empty
    ''' <summary>
    ''' These enum fields have no initializer and hold the zero value of their enum type until set.
    ''' </summary>
    Private _sourceListTemplateType As SPListTemplateType
    Private _destinationListTemplateType As SPListTemplateType
    Private _sourceBaseType As SPBaseType
    Private _destinationBaseType As SPBaseType
    ''' <summary>
    ''' Both lists are created by field initializers, which run before InitializeControls. They are
    ''' never Nothing unless some code reassigns them.
    ''' </summary>
    Private _exportNames As New List(Of String)
    Private _destinationSelectedItems As New List(Of String)
    ''' <summary>
    ''' The form starts in the busy state. Code that checks _isBusy sees True until something clears
    ''' it.
    ''' </summary>
    Private _isBusy As Boolean = True
    ''' <summary>
    ''' The page counters are Long and all start at 1 with a page size of 100, so the first forward
    ''' request begins from page 1.
    ''' </summary>
    Private _forwardPageNumber As Long = 1
    Private _destinationPageIndex As Long = 1
    Private _backwardStartRow As Long = 1
    Private _backwardPageNumber As Long = 1
    Private _pageSize As Long = 100
    ''' <summary>
    ''' Forward paging is the starting direction. The backward start row and page number are kept as
    ''' separate counters from the forward page number.
    ''' </summary>
    Private _isForwardPaging As Boolean = True
    ''' <summary>
    ''' The search item count starts at zero and is Long, like the page counters.
    ''' </summary>
    Private _searchItemCount As Long = 0
    Private _errorMessage As String
    ''' <summary>
    ''' _currentSearchPage is an Integer while the other page counters are Long. Mixing them in
    ''' arithmetic widens the result to Long, so assigning back into this field needs a narrowing
    ''' conversion.
    ''' </summary>
    Private _currentSearchPage As Integer = 1
    ''' <summary>
    ''' Both panes default to the SharePoint search service type and can be changed independently.
    ''' </summary>
    Private _sourceSearchServiceType As SearchServiceType = SearchServiceType.SharePoint
    Private _destinationSearchServiceType As SearchServiceType = SearchServiceType.SharePoint
    ''' <summary>
    ''' A search counts as requested from the start, while destination search starts disabled and
    ''' outside destination search mode.
    ''' </summary>
    Private _isSearchRequested As Boolean = True
    Private _destinationSearchEnabled As Boolean = False
    Private _isDestinationSearchMode As Boolean = False
    ''' <summary>
    ''' The search rules, filters, keyword, title and destination folder path have no initializers
    ''' and stay Nothing until assigned.
    ''' </summary>
    Private _selectedSearchRules As SearchRules
    Private _searchText As String
    Private _destinationSearchFilter As String
    Private _searchFilter As String
    Private _destinationSearchKeyword As String
    Private _destinationSearchRules As SearchRules
    Private _advancedSearchRules As SearchRules
    Private _destinationSearchTitle As String
    Private _destinationFolderPath As String

    ''' <summary>
    ''' Field initializers run after the implicit base Form constructor and before this body. So
    ''' defaults such as _isBusy and the page size are already set when InitializeControls runs.
    ''' </summary>
    Public Sub New()
        ' InitializeControls is called before JoinLayoutControls. Swapping the two calls changes
        ' the order in which these methods see the control fields.
        InitializeControls()
        JoinLayoutControls()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' AndAlso short-circuits, so Dispose is never called on a Nothing container. When
        ' disposing is False, on the finalizer path, managed components are left untouched.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' The base Form dispose runs on every call, whether or not the container existed or
        ' disposing was True.
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
