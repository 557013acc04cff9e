' The report framework 015's ActivityReports.ActivityLogReport is written against and no file holds: its base
' AppEnvironment.ReportBase (an implementation of 012's App.Core.IActivityLogViewer, every base member the report
' reads), the writer contract ReportWriter, the tree grid ExportControls.ContentTree/GridRow (017's TreeGridView/
' TreeGridRow with the report's three event hooks) and the page types (012's IPageFrame/IViewControls shapes).
' Written from their callers in ActivityReports/ActivityLogReport*.vb.

Namespace AppEnvironment

    ''' <summary>A viewer of one run's activity log whose pages are built by a report.</summary>
    Public MustInherit Class ReportBase
        Implements App.Core.IActivityLogViewer, ItemImport.IProcessStatusHost

        ''' <summary>The report's pages (the viewer's TaskActivityPages).</summary>
        Protected viewerPages As List(Of ReportPages.ContentTreeForm)

        Public Property TaskName As String Implements App.Core.IActivityLogViewer.TaskName
        Public Property TaskType As String Implements App.Core.IActivityLogViewer.TaskType
        Public Property ActivityLogPath As String Implements App.Core.IActivityLogViewer.ActivityLogPath
        Public Property ActivityDialog As Form Implements App.Core.IActivityLogViewer.ActivityDialog
        Public Property IsLoaded As Boolean

        Public Property TaskActivityPages As List(Of App.Grid.IPageView) Implements App.Core.IActivityLogViewer.TaskActivityPages
            Get
                If viewerPages Is Nothing Then Return New List(Of App.Grid.IPageView)()
                Return viewerPages.Cast(Of App.Grid.IPageView)().ToList()
            End Get
            Set(ByVal value As List(Of App.Grid.IPageView))
                viewerPages = value.Cast(Of ReportPages.ContentTreeForm)().ToList()
            End Set
        End Property

        Public Overridable Sub Initialize(ByVal pageViewName As String) Implements App.Core.IActivityLogViewer.Initialize
        End Sub

        Public MustOverride Sub Load(ByVal pageViewName As String) Implements App.Core.IActivityLogViewer.Load

        Public Overridable Function CancelLoad(ByVal pageViewName As String) As Boolean Implements App.Core.IActivityLogViewer.CancelLoad
            Return False
        End Function

        ''' <summary>Saves the named page.</summary>
        Public Overridable Sub Serialize(ByVal pageViewName As String, ByVal fileName As String, ByVal selectedTasks As Dictionary(Of String, Boolean)) Implements ItemImport.IProcessStatusHost.Serialize
        End Sub

        ' The activity dialog's host calls (ItemImport.IProcessStatusHost): the save of a page, the run's log folder
        ' and the dialog's status reporter; the report turns the save and the log folder on (ActivityLogReport.vb:199-200).
        Private exportEnabled As Boolean
        Private logFolderShown As Boolean

        Protected Sub EnableSave(ByVal enabled As Boolean)
            exportEnabled = enabled
        End Sub

        Protected Sub EnableLogFolder(ByVal shown As Boolean)
            logFolderShown = shown
        End Sub

        Public Function IsExportEnabled() As Boolean Implements ItemImport.IProcessStatusHost.IsExportEnabled
            Return exportEnabled
        End Function

        Public Function PromptForActivityLogFolderDisplay() As Boolean Implements ItemImport.IProcessStatusHost.PromptForActivityLogFolderDisplay
            Return logFolderShown AndAlso System.IO.Directory.Exists(ActivityLogPath)
        End Function

        Public Sub OpenLogFolder() Implements ItemImport.IProcessStatusHost.OpenLogFolder
            Process.Start(ActivityLogPath)
        End Sub

        ''' <summary>The dialog's status reporter, which shows the report's page loads.</summary>
        Protected Property StatusReporter As ItemImport.TaskActivityForm.ProcessStatusReporter

        Public Sub [AddHandler](ByVal reporter As ItemImport.TaskActivityForm.ProcessStatusReporter) Implements ItemImport.IProcessStatusHost.AddHandler
            StatusReporter = reporter
        End Sub

        ''' <summary>Receives the rows a report writes for one page.</summary>
        Public Interface ReportWriter
            Sub OnPrepare()
            Sub OnPrepareTreeView()
            Sub OnBeginPage()
            Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False)
            Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "")
            Sub AddTreeRootRow(ByVal connectionString As String, ByVal folderProcessedPath As String)
            Sub AddSubNode()
            Sub OnEndPage()
            Sub OnEnd()
            ReadOnly Property ProcessText As String
            Property TotalRowCount As Long
            ReadOnly Property PageRowCount As Long
        End Interface
    End Class

End Namespace

Namespace ReportPages

    ''' <summary>A page of the report (012's IPageView).</summary>
    Public Interface ContentTreeForm
        Inherits App.Grid.IPageView
    End Interface

    ''' <summary>A grid page with a banner and a footer (012's IPageFrame shape).</summary>
    Public Class BannerGridPage
        Inherits UserControl
        Implements ContentTreeForm, App.Grid.IPageFrame

        Private ReadOnly grid As New DataGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Private ReadOnly banner As New Label() With {.Dock = DockStyle.Top}
        Private ReadOnly footer As New Label() With {.Dock = DockStyle.Bottom}

        Public Sub New(ByVal name As String)
            PageViewName = name
            Controls.Add(grid)
            Controls.Add(banner)
            Controls.Add(footer)
        End Sub

        Public ReadOnly Property PageViewName As String Implements App.Grid.IPageView.PageViewName
        Public Property Description As String Implements App.Grid.IPageView.Description
        Public Property IsLoaded As Boolean Implements App.Grid.IPageView.IsLoaded
        ''' <summary>The page's tree grid (the activity dialog hides it on the pages that show the grid).</summary>
        Public Overridable Property ContentTreeView As Object = New ExportControls.ContentTree() Implements App.Grid.IPageView.ContentTreeView

        Public ReadOnly Property View As Object Implements App.Grid.IPageView.View
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The page's docking in the dialog's tab (ItemImport.TaskActivityForm sets it so).</summary>
        Public Property dockStyle As DockStyle
            Get
                Return Dock
            End Get
            Set(ByVal value As DockStyle)
                Dock = value
            End Set
        End Property

        Public Overridable ReadOnly Property ContentView As Object Implements App.Grid.IPageView.ContentView
            Get
                Return grid
            End Get
        End Property

        Public Property BannerText As String Implements App.Grid.IPageFrame.BannerText
            Get
                Return banner.Text
            End Get
            Set(ByVal value As String)
                banner.Text = value
            End Set
        End Property

        Public Property FooterText As String Implements App.Grid.IPageFrame.FooterText
            Get
                Return footer.Text
            End Get
            Set(ByVal value As String)
                footer.Text = value
            End Set
        End Property
    End Class

    ''' <summary>A page with the grid, the tree grid and the filter strip (012's IViewControls shape).</summary>
    Public Class FilterGridPage
        Inherits BannerGridPage

        Public ReadOnly Property FilterControl As New ToolStripComboBox()
        Public ReadOnly Property ErrorControl As New ToolStripButton() With {.CheckOnClick = True, .Checked = True}
        Public ReadOnly Property WarningControl As New ToolStripButton() With {.CheckOnClick = True, .Checked = True}
        Public ReadOnly Property IgnoredControl As New ToolStripButton() With {.CheckOnClick = True, .Checked = True}
        Public ReadOnly Property SuccessControl As New ToolStripButton() With {.CheckOnClick = True, .Checked = True}
        Public ReadOnly Property StatusControl As New ToolStrip()
        Public ReadOnly Property GroupByControl As New ToolStripLabel()
        Public ReadOnly Property ShowResolutionTipControl As New ToolStripButton() With {.CheckOnClick = True}
        Public ReadOnly Property ResolutionTipBrowserControl As New WebBrowser()

        Public Sub New(ByVal name As String)
            MyBase.New(name)
            ContentTreeView = New ExportControls.ContentTree() With {.Dock = DockStyle.Fill}
            Controls.Add(CType(ContentTreeView, Control))
            ' The sort choices the filter's handler tells apart: the first sorts by name, the other by the second column.
            FilterControl.Items.AddRange(New Object() {App.Export.Forms.ReportStrings.cwo(), App.Export.Forms.ReportStrings.cwm()})
            StatusControl.Items.AddRange(New ToolStripItem() {FilterControl, GroupByControl, ErrorControl, WarningControl, IgnoredControl, SuccessControl, ShowResolutionTipControl})
            Controls.Add(StatusControl)
        End Sub
    End Class

    ''' <summary>A browser page.</summary>
    Public Class BrowserPage
        Inherits BannerGridPage

        Private ReadOnly browser As New WebBrowser() With {.Dock = DockStyle.Fill}

        Public Sub New(ByVal name As String)
            MyBase.New(name)
            Controls.Add(browser)
        End Sub

        Public Overrides ReadOnly Property ContentView As Object
            Get
                Return browser
            End Get
        End Property
    End Class

End Namespace

Namespace ExportControls

    ''' <summary>A row of the report's tree grid (017's TreeGridRow).</summary>
    Partial Public Class GridRow
        Inherits Pelvera.DMS.Controls.TreeGridRow

        Public Function GetChildRows() As Pelvera.DMS.Controls.TreeRowCollection
            Return ChildRows()
        End Function
    End Class

    Public Class BandEventArgs
        Inherits EventArgs

        Private ReadOnly row As GridRow

        Public Sub New(ByVal row As GridRow)
            Me.row = row
        End Sub

        Public Function GetRow() As GridRow
            Return row
        End Function
    End Class

    Public Class ExportEventArgs
        Inherits EventArgs
    End Class

    Public Delegate Sub BandExpandingHandler(ByVal sender As Object, ByVal e As BandEventArgs)
    Public Delegate Sub ExportHookHandler(ByVal sender As Object, ByVal e As ExportEventArgs)
    Public Delegate Sub TreeFinishedHandler(ByVal sender As Object, ByVal e As TreeGridControls.TreeFinishedEventArgs)

    ''' <summary>The tree column.</summary>
    Public Class TreeColumn
        Inherits Pelvera.DMS.Controls.TreeGridColumn
    End Class

    ''' <summary>The report's tree grid (017's TreeGridView) with its expand, export and finish hooks.</summary>
    Public Class ContentTree
        Inherits Pelvera.DMS.Controls.TreeGridView

        Private expanding As BandExpandingHandler
        Private exporting As ExportHookHandler
        Private finished As TreeFinishedHandler

        Public Sub SetExpandingHandler(ByVal handler As BandExpandingHandler)
            expanding = handler
        End Sub

        Public Sub SetExportHandler(ByVal handler As ExportHookHandler)
            exporting = handler
        End Sub

        Public Sub SetFinishedHandler(ByVal handler As TreeFinishedHandler)
            finished = handler
        End Sub

        Public Function GetTreeRows() As Pelvera.DMS.Controls.TreeRowCollection
            Return ChildRows()
        End Function

        Public ReadOnly Property TreeRows As Pelvera.DMS.Controls.TreeRowCollection
            Get
                Return ChildRows()
            End Get
        End Property

        Public Function GetSelectedRow() As GridRow
            If CurrentRow Is Nothing Then Return Nothing
            Return TryCast(CurrentRow, GridRow)
        End Function
    End Class

End Namespace

Namespace TreeGridControls
    Public Class TreeFinishedEventArgs
        Inherits EventArgs
    End Class
End Namespace

Namespace ActivityReports
    Partial Public Class ActivityLogReport
        Partial Private Class GridExporter
            Public Sub OnPrepare() Implements ReportWriter.OnPrepare
            End Sub

            Public Sub OnPrepareTreeView() Implements ReportWriter.OnPrepareTreeView
            End Sub
        End Class
    End Class
End Namespace

Namespace WizardViews
    ''' <summary>The activity report's names for the status dialog's work (ActivityLogReport.LinksAndHtmlReport.vb:248-262).</summary>
    Partial Public Class StatusUpdater
        Public Event TaskCompleted(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Public Sub Start(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Private Sub OnTaskCompletedProcessing(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent TaskCompleted(sender, New ProgressEventArgs(e.Key, e.Argument))
        End Sub
    End Class
End Namespace

Namespace ActivityReports
    ''' <summary>Adds a row of values under a row of the report's tree grid (ActivityLogReport.GridExport.vb:388-427, .GridRowsAndWorkbook.vb:23-143).</summary>
    Public Module GridRowCollectionAdd
        <System.Runtime.CompilerServices.Extension>
        Public Function Add(ByVal rows As Pelvera.DMS.Controls.TreeRowCollection, ByVal values As Object()) As ExportControls.GridRow
            Dim row As New ExportControls.GridRow()
            rows.Add(row)
            row.SetValues(values)
            Return row
        End Function
    End Module
End Namespace
