' What the task run's log tables (ActivityLogExport.ActivityLogReport2: the pages of MetadataViewer.TaskActivityForm that
' ExportWizard.TaskRunView's "View Task Log" opens) call and no file holds, written from the class's files:
'  - ActivityLogReport2.ReportWriter: what a page's writer is to the page's fill (.2-.7: OnPrepare, OnBeginPage, AddRow,
'    OnEndPage, OnEnd, ProcessText, the row counts). The nested writers (.8 GridContext, MetadataTableWriter,
'    BatchTableWriter, PageCounter; .9 PageWriter) hold these members under the same names and declare no contract:
'    their halves here join them (GridContext, the grid on screen, has nothing to prepare).
'  - the report's fields (its pages and their toolbar controls, as the constructor sets them), and the controls its
'    handlers read under another version's form names, joined to the page controls the constructor wires each handler
'    to: chkDeleted/showDetailsCheckBox = the resolution tip toggle, grpDeletedItems/detailsPanel = the tip browser,
'    vyFiles = the resolution tip page, vyFolders = the problematic documents page, cmbItemLevel/cmbItemLevel1 = the tip
'    page's view/sort filters, cmbItemLevel2/cmbItemLevel3 = the problematic page's view/sort filters, chkHideFiletest =
'    the advanced view button, chkFolderOption1/2 = the problematic page's warning/error buttons, chkFileOption1-4 = the
'    tip page's error/warning/ignored/resolved buttons. The count labels of that form (lblAllInfo, lblAllErrors,
'    pageViewsLabel, searchesLabel, sharePointCallsLabel, uniqueVisitsLabel) stand on no page: plain labels.
'  - AppendSummary/AppendLog (called after the five pages): the two pages that Initialize/Load (library comparison) and
'    RunTaskExport (the task report browser, m_taskLogView; its links go to OnWebBrowserNavigating) address and the
'    constructor does not create.
'  - GridControls.GridPage/ToolbarGridPage/BrowserPage: the viewer's pages, the migrator's page views (035 App.Views
'    through 039's Pelvera.XPlica.Controls) as 012's page views (GridControls.ActivityPage) with their members public.
'  - ActivityLogStore: the holder of the run's XML data sets (export results, library settings, history, project
'    settings) that the pages fill with ReadXml.
'  - the base's progress reporter (ProgressReporter, StatusDisplay) and its calls under this version's names; the
'    GridHelper, CsvFormatter and ConnectionBuilder calls; the grid delegates the pages invoke on the UI thread.
Imports System.Data
Imports Pelvera.XPlica.Exporting.Schema

Namespace ActivityLogExport

    Partial Public Class ActivityLogReport2

        ''' <summary>A page's writer: the grid on screen, or a sheet of the file the page is saved to.</summary>
        Private Interface ReportWriter
            Sub OnPrepare()
            Sub OnBeginPage()
            Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False)
            Sub OnEndPage()
            Sub OnEnd()
            ReadOnly Property ProcessText() As String
            Property TotalRowCount() As Long
            ReadOnly Property PageRowCount() As Long
        End Interface

        Private Delegate Function RowAddDelegate(ByVal row As DataGridViewRow) As Integer
        Private Delegate Sub RowInsertDelegate(ByVal index As Integer, ByVal row As DataGridViewRow)
        Private Delegate Sub RowClearDelegate()
        Private Delegate Function ColumnAddDelegate(ByVal columnName As String, ByVal headerText As String) As Integer

        Private m_summaryView As GridControls.GridPage
        Private m_comparisonView As GridControls.GridPage
        Private m_sourceSiteView As GridControls.GridPage
        Private m_sourceSiteSummary As DataGridView
        Private m_resolutionTipView As GridControls.ToolbarGridPage
        Private m_resolutionTipBrowser As WebBrowser
        Private m_resolutionTipToggleButton As ToolStripButton
        Private m_resolutionTipViewFilter As ToolStripComboBox
        Private m_resolutionTipFilter As ToolStripComboBox
        Private m_resolutionTipViewBy As ToolStripLabel
        Private m_resolutionTipGroupBy As ToolStripLabel
        Private m_simpleViewButton As ToolStripButton
        Private m_advancedViewButton As ToolStripButton
        Private m_errorButton As ToolStripButton
        Private m_warningButton As ToolStripButton
        Private m_ignoreButton As ToolStripButton
        Private m_resolvedButton As ToolStripButton
        Private m_problematicDocumentView As GridControls.ToolbarGridPage
        Private m_problematicDocumentBrowser As WebBrowser
        Private m_problematicDocumentToggleButton As ToolStripButton
        Private m_problematicDocumentGroupBy As ToolStripLabel
        Private m_problematicDocumentFilter As ToolStripComboBox
        Private m_problematicDocumentViewFilter As ToolStripComboBox
        Private m_errorButtonForProblematic As ToolStripButton
        Private m_warningButtonForProblematic As ToolStripButton
        Private m_resolvedButtonForProblematic As ToolStripButton
        Private m_ignoredButtonForProblematic As ToolStripButton
        Private m_activityLogView As GridControls.BrowserPage
        Private m_taskLogView As GridControls.BrowserPage
        ''' <summary>The page whose window owns the dialogs the task report's links open.</summary>
        Private XPLicaApp As GridControls.ActivityPage
        Private resolvedProblematicDocumentsAppendedInResolutionTip As Boolean

        Private ReadOnly lblAllInfo As New Label()
        Private ReadOnly lblAllErrors As New Label()
        Private ReadOnly pageViewsLabel As New Label()
        Private ReadOnly searchesLabel As New Label()
        Private ReadOnly sharePointCallsLabel As New Label()
        Private ReadOnly uniqueVisitsLabel As New Label()

        Private ReadOnly Property chkDeleted() As ToolStripButton
            Get
                Return m_resolutionTipToggleButton
            End Get
        End Property

        Private ReadOnly Property showDetailsCheckBox() As ToolStripButton
            Get
                Return m_resolutionTipToggleButton
            End Get
        End Property

        Private ReadOnly Property grpDeletedItems() As WebBrowser
            Get
                Return m_resolutionTipBrowser
            End Get
        End Property

        Private ReadOnly Property detailsPanel() As WebBrowser
            Get
                Return m_resolutionTipBrowser
            End Get
        End Property

        Private ReadOnly Property vyFiles() As GridControls.ActivityPage
            Get
                Return m_resolutionTipView
            End Get
        End Property

        Private ReadOnly Property vyFolders() As GridControls.ActivityPage
            Get
                Return m_problematicDocumentView
            End Get
        End Property

        Private ReadOnly Property cmbItemLevel() As ToolStripComboBox
            Get
                Return m_resolutionTipViewFilter
            End Get
        End Property

        Private ReadOnly Property cmbItemLevel1() As ToolStripComboBox
            Get
                Return m_resolutionTipFilter
            End Get
        End Property

        Private ReadOnly Property cmbItemLevel2() As ToolStripComboBox
            Get
                Return m_problematicDocumentViewFilter
            End Get
        End Property

        Private ReadOnly Property cmbItemLevel3() As ToolStripComboBox
            Get
                Return m_problematicDocumentFilter
            End Get
        End Property

        Private ReadOnly Property chkHideFiletest() As ToolStripButton
            Get
                Return m_advancedViewButton
            End Get
        End Property

        Private ReadOnly Property chkFolderOption1() As ToolStripButton
            Get
                Return m_warningButtonForProblematic
            End Get
        End Property

        Private ReadOnly Property chkFolderOption2() As ToolStripButton
            Get
                Return m_errorButtonForProblematic
            End Get
        End Property

        Private ReadOnly Property chkFileOption1() As ToolStripButton
            Get
                Return m_errorButton
            End Get
        End Property

        Private ReadOnly Property chkFileOption2() As ToolStripButton
            Get
                Return m_warningButton
            End Get
        End Property

        Private ReadOnly Property chkFileOption3() As ToolStripButton
            Get
                Return m_ignoreButton
            End Get
        End Property

        Private ReadOnly Property chkFileOption4() As ToolStripButton
            Get
                Return m_resolvedButton
            End Get
        End Property

        ''' <summary>The host's progress reporter (the status dialog the file writers report to).</summary>
        Public ReadOnly Property StatusDisplay() As WizardViews.ProgressReporter
            Get
                Return ProgressReporter
            End Get
        End Property

        ''' <summary>Adds the library comparison page (Initialize and Load address it by its name).</summary>
        Private Sub AppendSummary(ByVal include As Boolean)
            If include Then
                m_comparisonView = New GridControls.GridPage(Strings2.LibraryComparison())
                m_pageViews.Add(m_comparisonView)
            End If
        End Sub

        ''' <summary>Creates the task report page (RunTaskExport writes the task's report into its browser; the report's
        ''' links go to OnWebBrowserNavigating, with the page's window as the owner of the dialogs they open).</summary>
        Private Sub AppendLog(ByVal include As Boolean)
            If include Then
                m_taskLogView = New GridControls.BrowserPage(Strings2.TaskReport())
                XPLicaApp = m_taskLogView
                AddHandler CType(m_taskLogView.ContentView, WebBrowser).Navigating, AddressOf OnWebBrowserNavigating
                m_pageViews.Add(m_taskLogView)
            End If
        End Sub

        Partial Private Class GridContext
            Implements ReportWriter

            ''' <summary>The grid's columns are set by the page's Initialize: nothing to prepare.</summary>
            Public Sub OnPrepare() Implements ReportWriter.OnPrepare
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements ReportWriter.AddRow
                AddRow(values, isHeader, isLinkRow, isError)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportWriter.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportWriter.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportWriter.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportWriter.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportWriter.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportWriter.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

        Partial Private Class MetadataTableWriter
            Implements ReportWriter

            Private Sub WriterOnPrepare() Implements ReportWriter.OnPrepare
                OnPrepare()
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements ReportWriter.AddRow
                AddRow(values, isHeader, isLinkRow, isError)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportWriter.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportWriter.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportWriter.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportWriter.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportWriter.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportWriter.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

        Partial Private Class BatchTableWriter
            Implements ReportWriter

            Private Sub WriterOnPrepare() Implements ReportWriter.OnPrepare
                OnPrepare()
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements ReportWriter.AddRow
                AddRow(values, isHeader, isLinkRow, isError)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportWriter.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportWriter.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportWriter.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportWriter.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportWriter.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportWriter.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

        Partial Private Class PageCounter
            Implements ReportWriter

            Private Sub WriterOnPrepare() Implements ReportWriter.OnPrepare
                OnPrepare()
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements ReportWriter.AddRow
                AddRow(values, isHeader, isLinkRow, isError)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportWriter.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportWriter.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportWriter.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportWriter.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportWriter.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportWriter.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

        Partial Private Class PageWriter
            Implements ReportWriter

            Private Sub WriterOnPrepare() Implements ReportWriter.OnPrepare
                OnPrepare()
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False) Implements ReportWriter.AddRow
                AddRow(values, isHeader, isLinkRow, isError)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportWriter.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportWriter.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportWriter.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportWriter.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportWriter.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportWriter.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

    End Class

    ''' <summary>The run's XML data sets a report page reads (each filled by the page with ReadXml from the run's folder).</summary>
    Public Class ActivityLogStore

        Private ReadOnly _processResult As New ExportProcessResult()
        Private ReadOnly _librarySettings As New Pelvera.XPlica.Exporting.Schema.LibrarySettings()
        Private ReadOnly _historyData As New DataSet()
        Private ReadOnly _projectSettings As New DataSet()

        ''' <summary>The site, account and authentication of a store that reads SharePoint; the pages use none of them.</summary>
        Public Sub New(ByVal siteUrl As String, ByVal userName As String, ByVal credentials As Object, ByVal secondaryCredentials As Object,
                       ByVal authenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode,
                       ByVal secondaryAuthenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode)
        End Sub

        Public Function GetProcessResult() As ExportProcessResult
            Return _processResult
        End Function

        Public Function GetExportProcessResult() As ExportProcessResult
            Return _processResult
        End Function

        Public Function GetLibrarySettings() As Pelvera.XPlica.Exporting.Schema.LibrarySettings
            Return _librarySettings
        End Function

        Public Function LibrarySettings() As Pelvera.XPlica.Exporting.Schema.LibrarySettings
            Return _librarySettings
        End Function

        Public Function GetTaskLibrarySettings() As Pelvera.XPlica.Exporting.Schema.LibrarySettings
            Return _librarySettings
        End Function

        ''' <summary>The task's run history (the library comparison page reads it).</summary>
        Public Function HistoryData() As DataSet
            Return _historyData
        End Function

        ''' <summary>The task's project settings (the source site page reads its tables).</summary>
        Public Function ProjectSettingsData() As DataSet
            Return _projectSettings
        End Function

    End Class

End Namespace

Namespace GridControls

    ''' <summary>A grid page of the viewer with a banner and a footer (the migrator's advanced page view).</summary>
    Public Class GridPage
        Inherits Pelvera.XPlica.Controls.AdvancedActivityPageView
        Implements ActivityPage

        Public Sub New(ByVal pageViewName As String)
            MyBase.New(pageViewName)
        End Sub

        Public ReadOnly Property PageViewName() As String Implements App.Grid.IPageView.PageViewName
            Get
                Return CType(Me, App.Views.IPageView).PageViewName
            End Get
        End Property

        Public Property Description() As String Implements App.Grid.IPageView.Description
            Get
                Return CType(Me, App.Views.IPageView).Description
            End Get
            Set(ByVal value As String)
                CType(Me, App.Views.IPageView).Description = value
            End Set
        End Property

        Public Property IsLoaded() As Boolean Implements App.Grid.IPageView.IsLoaded
            Get
                Return CType(Me, App.Views.IPageView).IsLoaded
            End Get
            Set(ByVal value As Boolean)
                CType(Me, App.Views.IPageView).IsLoaded = value
            End Set
        End Property

        Public Property BannerText() As String
            Get
                Return CType(Me, App.Views.IBannerPage).BannerText
            End Get
            Set(ByVal value As String)
                CType(Me, App.Views.IBannerPage).BannerText = value
            End Set
        End Property

        Public Property FooterText() As String
            Get
                Return CType(Me, App.Views.IBannerPage).FooterText
            End Get
            Set(ByVal value As String)
                CType(Me, App.Views.IBannerPage).FooterText = value
            End Set
        End Property

        Private ReadOnly Property PageView_View() As Object Implements App.Grid.IPageView.View
            Get
                Return View
            End Get
        End Property

        Private ReadOnly Property PageView_ContentView() As Object Implements App.Grid.IPageView.ContentView
            Get
                Return ContentView
            End Get
        End Property

        Public Property ContentTreeView() As Object Implements App.Grid.IPageView.ContentTreeView

    End Class

    ''' <summary>A grid page with the result filters, grouping, views and resolution tips on its toolbar (the migrator's
    ''' filterable page view).</summary>
    Public Class ToolbarGridPage
        Inherits Pelvera.XPlica.Controls.FilterableActivityPageView
        Implements ActivityPage

        Public Sub New(ByVal pageViewName As String)
            MyBase.New(pageViewName)
        End Sub

        Public ReadOnly Property PageViewName() As String Implements App.Grid.IPageView.PageViewName
            Get
                Return CType(Me, App.Views.IPageView).PageViewName
            End Get
        End Property

        Public Property Description() As String Implements App.Grid.IPageView.Description
            Get
                Return CType(Me, App.Views.IPageView).Description
            End Get
            Set(ByVal value As String)
                CType(Me, App.Views.IPageView).Description = value
            End Set
        End Property

        Public Property IsLoaded() As Boolean Implements App.Grid.IPageView.IsLoaded
            Get
                Return CType(Me, App.Views.IPageView).IsLoaded
            End Get
            Set(ByVal value As Boolean)
                CType(Me, App.Views.IPageView).IsLoaded = value
            End Set
        End Property

        Public Property BannerText() As String
            Get
                Return CType(Me, App.Views.IBannerPage).BannerText
            End Get
            Set(ByVal value As String)
                CType(Me, App.Views.IBannerPage).BannerText = value
            End Set
        End Property

        Private ReadOnly Property Controls() As App.Views.IAdvancedPageView
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property FilterControl() As Object
            Get
                Return Controls.FilterControl
            End Get
        End Property

        Public ReadOnly Property ErrorControl() As Object
            Get
                Return Controls.ErrorControl
            End Get
        End Property

        Public ReadOnly Property WarningControl() As Object
            Get
                Return Controls.WarningControl
            End Get
        End Property

        Public ReadOnly Property IgnoredControl() As Object
            Get
                Return Controls.IgnoredControl
            End Get
        End Property

        Public ReadOnly Property SuccessControl() As Object
            Get
                Return Controls.SuccessControl
            End Get
        End Property

        Public ReadOnly Property GroupByControl() As Object
            Get
                Return Controls.GroupByControl
            End Get
        End Property

        Public ReadOnly Property ResolutionTipBrowserControl() As Object
            Get
                Return Controls.ResolutionTipBrowserControl
            End Get
        End Property

        Public ReadOnly Property ShowResolutionTipControl() As Object
            Get
                Return Controls.ShowResolutionTipControl
            End Get
        End Property

        Public ReadOnly Property SimpleViewControl() As Object
            Get
                Return Controls.SimpleViewControl
            End Get
        End Property

        Public ReadOnly Property AdvancedViewControl() As Object
            Get
                Return Controls.AdvancedViewControl
            End Get
        End Property

        Public ReadOnly Property ViewByControl() As Object
            Get
                Return Controls.ViewByControl
            End Get
        End Property

        Public ReadOnly Property ViewFilterControl() As Object
            Get
                Return Controls.ViewFilterControl
            End Get
        End Property

        Private ReadOnly Property PageView_View() As Object Implements App.Grid.IPageView.View
            Get
                Return View
            End Get
        End Property

        Private ReadOnly Property PageView_ContentView() As Object Implements App.Grid.IPageView.ContentView
            Get
                Return ContentView
            End Get
        End Property

        Public Property ContentTreeView() As Object Implements App.Grid.IPageView.ContentTreeView

    End Class

    ''' <summary>A browser page of the viewer (the migrator's browser page view).</summary>
    Public Class BrowserPage
        Inherits Pelvera.XPlica.Controls.ActivityPageBrowserView
        Implements ActivityPage

        Public Sub New(ByVal pageViewName As String)
            MyBase.New(pageViewName)
        End Sub

        Public ReadOnly Property PageViewName() As String Implements App.Grid.IPageView.PageViewName
            Get
                Return CType(Me, App.Views.IPageView).PageViewName
            End Get
        End Property

        Public Property Description() As String Implements App.Grid.IPageView.Description
            Get
                Return CType(Me, App.Views.IPageView).Description
            End Get
            Set(ByVal value As String)
                CType(Me, App.Views.IPageView).Description = value
            End Set
        End Property

        Public Property IsLoaded() As Boolean Implements App.Grid.IPageView.IsLoaded
            Get
                Return CType(Me, App.Views.IPageView).IsLoaded
            End Get
            Set(ByVal value As Boolean)
                CType(Me, App.Views.IPageView).IsLoaded = value
            End Set
        End Property

        Public Property BannerText() As String
            Get
                Return CType(Me, App.Views.IBannerPage).BannerText
            End Get
            Set(ByVal value As String)
                CType(Me, App.Views.IBannerPage).BannerText = value
            End Set
        End Property

        Private ReadOnly Property PageView_View() As Object Implements App.Grid.IPageView.View
            Get
                Return View
            End Get
        End Property

        Private ReadOnly Property PageView_ContentView() As Object Implements App.Grid.IPageView.ContentView
            Get
                Return ContentView
            End Get
        End Property

        Public Property ContentTreeView() As Object Implements App.Grid.IPageView.ContentTreeView

    End Class

End Namespace

Namespace AppHost

    Partial Public Class ExportTaskBase

        ''' <summary>The host's progress reporter (set by SetUpdator), through which the pages report while they fill.</summary>
        Public ReadOnly Property ProgressReporter() As WizardViews.ProgressReporter
            Get
                Return m_progressReporter
            End Get
        End Property

    End Class

    Partial Public NotInheritable Class GridHelper

        ''' <summary>Stops the grid's painting while its rows and columns are rebuilt (IntPtr.Zero ends it).</summary>
        Public Shared Sub gvLockNewControlAddRemoval(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

        ''' <summary>Keeps the filled column widths and lets the grid paint again.</summary>
        Public Shared Sub gvUnLockNewControlAddRemoval(ByVal grid As DataGridView)
            ResizeColumns(grid)
        End Sub

        ''' <summary>Ends a page's painting lock when its writer is done (IntPtr.Zero).</summary>
        Public Shared Sub SetCurrentProcessExplicitAppUserModelID(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

        ''' <summary>Frees what a large page's load left behind.</summary>
        Public Shared Sub FlushMemory(ByVal handle As IntPtr)
            GC.Collect()
        End Sub

        Public Shared Sub AutoFitColumns(ByVal grid As DataGridView)
            ResizeColumns(grid)
        End Sub

    End Class

    Partial Public NotInheritable Class ConnectionBuilder

        ''' <summary>The connection string of a run's Access log, with its password.</summary>
        Public Shared Function BuildConnectionString(ByVal databasePath As String, ByVal password As String) As String
            Return Pelvera.XPlica.FileInfoFetcher.GenerateConnectionString(databasePath, password)
        End Function

    End Class

End Namespace

Namespace RemotingHelpers

    Partial Public NotInheritable Class CsvFormatter

        ''' <summary>A value quoted for a DataTable.Select filter.</summary>
        Public Shared Function ToFilter(ByVal value As Object) As String
            Return FormatValue(value)
        End Function

        Public Shared Function QuoteFilterValue(ByVal value As Object) As String
            Return FormatValue(value)
        End Function

    End Class

End Namespace

Namespace WizardViews

    ''' <summary>The status dialog's calls under the names the log tables use.</summary>
    Partial Public Class ProgressReporter

        Public Sub SetWorkDone(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub UpdateProgress(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub SetProgress(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub ProgressChanged(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub ReportProgress(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub Refresh(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        ''' <summary>CancelProcess(True) lets the user cancel the fill that starts; CancelProcess() asks whether he did.</summary>
        Public Function CancelProcess(Optional ByVal allowCancel As Boolean = False) As Boolean
            If allowCancel Then
                CancelEnabled = True
            End If
            Return IsCancelRequested
        End Function

        Public Function IsCancel() As Boolean
            Return IsCancelRequested
        End Function

        Public Function GetOwnerWindow() As IWin32Window
            Return Dialog
        End Function

        Public Function OwnerWindow() As IWin32Window
            Return Dialog
        End Function

        Public Function MainForm() As Form
            Return Dialog
        End Function

        Public Sub ShowProgress(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

        ''' <summary>False while a file writer writes a page (the dialog shows it busy), True when it is done.</summary>
        Public Sub CanUpdateUI(ByVal canUpdate As Boolean)
            ProgressMarquee = Not canUpdate
        End Sub

    End Class

End Namespace

Namespace ExportWizard

    Partial Friend Class Strings2
        ''' <summary>The task report page's name (placeholder, its own name).</summary>
        Public Shared Function [TaskReport]() As String
            Return NameOf([TaskReport])
        End Function
    End Class

End Namespace
