' What the results viewer of another version (ExportTaskViews/ExportTaskPage, the 8-page set of the built
' UpdateTaskActivityViewer) names and no file of the first commit holds, joined to the built classes that do the same
' under other names:
' - its base AppHost.__nc3601d0239e189703d00cf4d = the viewers' base Pelvera.DMS.Controls.TaskActivityViewerBase, and
'   SharedControls.X04Xc = its page contract IActivityPageView (both renamed in the page); the base's members under the names
'   the page calls (its page list, the save and log-folder switches, the cancel flag and the host's progress window);
' - the page types: BannerGridPage, FilterableGridSection and WebSection = 020's AdvancedActivityPageView,
'   FilterableActivityPageView and ActivityPageBrowserView with their banner and footer texts in reach; (project imports)
'   IFilterablePage = IFilterableActivityPageView, TaskReportPage = the built settings report TaskSummaryViewer;
' - in the namespace the page imports (ResultGridSupport): the grid callbacks (the built viewer's
'   AddGridViewRowCallBack, InsertGridViewRowCallBack, ClearGridCallBack, a column add), SheetReader.GenerateConnectionString = 027's
'   Contracts.ConnectionStringBuilder (an activity log's OLE DB connection string) and SourceType (the content type and
'   column kinds of the library settings: 0 reused, 2 partly reused, as the built viewer reads them);
' - ValueFormatter (project import) = 027's TextUtilities.FilterQuoter, a row filter's quoted value;
' - PageDialogs.LookupDialog: the built data file viewer DataFileViewerDialog (FilePageReader = DataFilePageReader, CountsRowsItself =
'   PrepareRowCountByItself, UpdatesItems = UpdateItemsMode, InUpdateMode = IsUpdateMode, as the built viewer sets them);
' - ExportTaskViews.IRowWriter: the row writers' contract (the built viewer's private IActivityHandler, other member names), and
'   the grid writer's Open (= the built GridViewLoadHandler.OnPrepare: lock painting, clear rows, size columns);
' - ListUpdaterEngine.TaskRunnerCore: the runner whose data sets the loaders read (023's ListUpdaterEngine/TaskRunnerCore*.cs, out of the build, is
'   an obfuscated version of TaskRunnerCore: this class joins the names the page calls to the engine TaskRunnerCore);
' - the progress window's members under the names the page calls (027's WizardViews.BackgroundTask has the same names);
' - AppHost.WindowRedrawLock.FitGridColumns = 027's Contracts.GridHelper (the column widths);
' - the string table MessageText's members: placeholders (their own names); bxo and bxq, which the page calls with
'   parentheses, are functions in ScheduleTaskUi.DestinationSite.vb (its designer reads them without).
Imports System.Runtime.CompilerServices
Imports Pelvera.Windows.Application.UI

Namespace ExportTaskViews

    Partial Public Class ExportTaskPage

        ''' <summary>The viewer's pages, in the order they are shown (the base's page list).</summary>
        Private Property viewerPages As List(Of IActivityPageView)
            Get
                Return _taskActivityPages
            End Get
            Set(ByVal value As List(Of IActivityPageView))
                _taskActivityPages = value
            End Set
        End Property

        ''' <summary>Set by CancelLoad; the loaders stop at their next row.</summary>
        Private Property LoadCancelled As Boolean
            Get
                Return _cancelLoad
            End Get
            Set(ByVal value As Boolean)
                _cancelLoad = value
            End Set
        End Property

        ''' <summary>The host's progress window.</summary>
        Private ReadOnly Property ProgressWindow As ProcessStatusUpdater
            Get
                Return processStatusUpdater
            End Get
        End Property

        ''' <summary>Lets the host save the pages to a workbook.</summary>
        Private Sub EnableSave(ByVal enabled As Boolean)
            CanSerialize = enabled
        End Sub

        ''' <summary>Lets the host open the run's log folder.</summary>
        Private Sub EnableLogFolder(ByVal enabled As Boolean)
            CanOpenLogFolder = enabled
        End Sub

        Partial Private Class GridRowWriter

            ''' <summary>Locks the grid's painting, clears its rows and sizes its columns before the first row; EndLoad unlocks.</summary>
            Public Sub Open() Implements IRowWriter.OnStart
                AppHost.WindowRedrawLock.LockWindowPainting(grid.Handle)
                owner.ClearGridRows(grid)
                grid.Invoke(New Action(Of DataGridView)(AddressOf owner.FitColumns), New Object() {grid})
            End Sub

        End Class

    End Class

    ''' <summary>
    ''' A loader's target: Open runs once, BeginBatch/AddRow/CommitBatch for each batch, EndLoad last; Caption is the
    ''' progress text, ProcessedCount the rows still to read and TotalCount those of the current batch.
    ''' </summary>
    Friend Interface IRowWriter
        Sub OnStart()
        Sub OnBeginPage()
        Sub AppendRow(ByVal values() As Object, Optional ByVal bold As Boolean = False, Optional ByVal link As Boolean = False, Optional ByVal highlight As Boolean = False)
        Sub OnEndPage()
        Sub OnEnd()
        ReadOnly Property ProcessText As String
        ReadOnly Property PageRowCount As Long
        Property TotalRowCount As Long
    End Interface

    ''' <summary>The progress window's members under the names the page calls.</summary>
    Friend Module ProgressWindowNames

        <Extension()>
        Public Sub ShowStatusText(ByVal updater As ProcessStatusUpdater, ByVal statusText As String, ByVal percentageCompleted As Integer)
            updater.OnProcessStatusUpdate(statusText, percentageCompleted)
        End Sub

        <Extension()>
        Public Sub __nf0af8cc65dc0498c2851cd99(ByVal updater As ProcessStatusUpdater, ByVal canCancel As Boolean)
            updater.CanCancel = canCancel
        End Sub

        <Extension()>
        Public Sub SetMarqueeStyle(ByVal updater As ProcessStatusUpdater, ByVal running As Boolean)
            updater.MarqueeStyle = running
        End Sub

        <Extension()>
        Public Function CancelRequested(ByVal updater As ProcessStatusUpdater) As Boolean
            Return updater.IsCancelRequested
        End Function

        <Extension()>
        Public Function StatusWindow(ByVal updater As ProcessStatusUpdater) As Object
            Return updater.UpdaterUI
        End Function

    End Module

End Namespace

Namespace ExportTaskViews

    ''' <summary>020's statistics page with its banner and footer.</summary>
    Public Class BannerGridPage
        Inherits ActivityViews.ActivityPageView2

        Public Sub New(ByVal viewName As String)
            MyBase.New(viewName)
        End Sub

        Public Property BannerText As String
            Get
                Return CType(Me, ActivityViews.IBannerPage).BannerText
            End Get
            Set(ByVal value As String)
                CType(Me, ActivityViews.IBannerPage).BannerText = value
            End Set
        End Property

        Public Property FooterText As String
            Get
                Return CType(Me, ActivityViews.IBannerPage).FooterText
            End Get
            Set(ByVal value As String)
                CType(Me, ActivityViews.IBannerPage).FooterText = value
            End Set
        End Property
    End Class

    ''' <summary>020's log page with the filter and the outcome buttons, with its banner.</summary>
    Public Class FilterableGridSection
        Inherits ActivityViews.FilterableActivityPageView

        Public Sub New(ByVal viewName As String)
            MyBase.New(viewName)
        End Sub

        Public Property BannerText As String
            Get
                Return CType(Me, ActivityViews.IBannerPage).BannerText
            End Get
            Set(ByVal value As String)
                CType(Me, ActivityViews.IBannerPage).BannerText = value
            End Set
        End Property
    End Class

    ''' <summary>020's browser page, with its banner.</summary>
    Public Class WebSection
        Inherits ActivityViews.ActivityPageBrowserView

        Public Sub New(ByVal viewName As String)
            MyBase.New(viewName)
        End Sub

        Public Property BannerText As String
            Get
                Return CType(Me, ActivityViews.IBannerPage).BannerText
            End Get
            Set(ByVal value As String)
                CType(Me, ActivityViews.IBannerPage).BannerText = value
            End Set
        End Property
    End Class

End Namespace

Namespace ResultGridSupport

    Friend Delegate Function AddRowDelegate(ByVal row As DataGridViewRow) As Integer
    Friend Delegate Sub InsertRowDelegate(ByVal rowIndex As Integer, ByVal row As DataGridViewRow)
    Friend Delegate Sub ClearRowsDelegate()
    Friend Delegate Function AddColumnDelegate(ByVal columnName As String, ByVal headerText As String) As Integer

    ''' <summary>The OLE DB connection string of an activity-log file (the table to read comes back in the second argument).</summary>
    Friend NotInheritable Class SheetReader
        Private Sub New()
        End Sub

        Public Shared Function GenerateConnectionString(ByVal filePath As String, ByRef tableName As String) As String
            Return Contracts.ConnectionStringBuilder.GenerateConnectionString(filePath, tableName)
        End Function
    End Class

    ''' <summary>The kinds of a library's content types and columns in its saved settings.</summary>
    Friend Enum SourceType
        InternalContentType = 0
        InternalColumn = 0
        ExternalContentType = 2
    End Enum

End Namespace

Namespace PageDialogs

    ''' <summary>The data file viewer, under the names the results page sets.</summary>
    Public Class LookupDialog
        Inherits Pelvera.Dockit.AllList.UIManagement.Dialogs.DataFileViewerDialog

        Public Property FilePageReader As Object
            Get
                Return DataFilePageReader
            End Get
            Set(ByVal value As Object)
                DataFilePageReader = value
            End Set
        End Property

        Public Property CountsRowsItself As Boolean
            Get
                Return PrepareRowCountByItself
            End Get
            Set(ByVal value As Boolean)
                PrepareRowCountByItself = value
            End Set
        End Property

        Public Property UpdatesItems As Boolean
            Get
                Return UpdateItemsMode
            End Get
            Set(ByVal value As Boolean)
                UpdateItemsMode = value
            End Set
        End Property

        Public Property InUpdateMode As Boolean
            Get
                Return IsUpdateMode
            End Get
            Set(ByVal value As Boolean)
                IsUpdateMode = value
            End Set
        End Property
    End Class

End Namespace

Namespace ListUpdaterEngine

    ''' <summary>The runner whose result and library-settings data sets the viewer's loaders fill from the run's files.</summary>
    Public Class TaskRunnerCore
        Inherits Pelvera.Dockit.AllList.Updating.ProcessManagement.TaskRunnerCore

        Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal credentials As Net.ICredentials)
            MyBase.New(taskName, taskType, credentials, Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Claims, Nothing)
        End Sub

        Public Function GetExportProcessResult() As Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult
            Return ListItemProcessCountSet
        End Function

        Public Function GetTaskLibrarySettings() As Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings
            Return LibrarySettingsSet
        End Function
    End Class

End Namespace

Namespace AppHost

    Partial Class WindowRedrawLock

        Public Shared Sub FitGridColumns(ByVal grid As DataGridView)
            Contracts.GridHelper.FitGridColumns(grid)
        End Sub

    End Class

End Namespace

' The results page's MessageText members (hidden: placeholders, their own names).
Partial Friend NotInheritable Class MessageText
    Public Shared Function [bec]() As String
        Return NameOf([bec])
    End Function
    Public Shared Function [bef]() As String
        Return NameOf([bef])
    End Function
    Public Shared Function [bfe]() As String
        Return NameOf([bfe])
    End Function
    Public Shared Function [bfz]() As String
        Return NameOf([bfz])
    End Function
    Public Shared Function [bkh]() As String
        Return NameOf([bkh])
    End Function
    Public Shared Function [bkj]() As String
        Return NameOf([bkj])
    End Function
    Public Shared Function [bld]() As String
        Return NameOf([bld])
    End Function
    Public Shared Function [ble]() As String
        Return NameOf([ble])
    End Function
    Public Shared Function [blj]() As String
        Return NameOf([blj])
    End Function
    Public Shared Function [byl]() As String
        Return NameOf([byl])
    End Function
    Public Shared Function [cae]() As String
        Return NameOf([cae])
    End Function
    Public Shared Function [cgs]() As String
        Return NameOf([cgs])
    End Function
    Public Shared Function [chv]() As String
        Return NameOf([chv])
    End Function
    Public Shared Function [cim]() As String
        Return NameOf([cim])
    End Function
    Public Shared Function [cin]() As String
        Return NameOf([cin])
    End Function
    Public Shared Function [cio]() As String
        Return NameOf([cio])
    End Function
    Public Shared Function [cip]() As String
        Return NameOf([cip])
    End Function
    Public Shared Function [ciq]() As String
        Return NameOf([ciq])
    End Function
    Public Shared Function [cir]() As String
        Return NameOf([cir])
    End Function
    Public Shared Function [cis]() As String
        Return NameOf([cis])
    End Function
    Public Shared Function [cit]() As String
        Return NameOf([cit])
    End Function
    Public Shared Function [ciu]() As String
        Return NameOf([ciu])
    End Function
    Public Shared Function [civ]() As String
        Return NameOf([civ])
    End Function
    Public Shared Function [ciw]() As String
        Return NameOf([ciw])
    End Function
    Public Shared Function [cix]() As String
        Return NameOf([cix])
    End Function
    Public Shared Function [ciy]() As String
        Return NameOf([ciy])
    End Function
    Public Shared Function [ciz]() As String
        Return NameOf([ciz])
    End Function
    Public Shared Function [cja]() As String
        Return NameOf([cja])
    End Function
    Public Shared Function [cjb]() As String
        Return NameOf([cjb])
    End Function
    Public Shared Function [cjc]() As String
        Return NameOf([cjc])
    End Function
    Public Shared Function [cjd]() As String
        Return NameOf([cjd])
    End Function
    Public Shared Function [cje]() As String
        Return NameOf([cje])
    End Function
    Public Shared Function [cjf]() As String
        Return NameOf([cjf])
    End Function
    Public Shared Function [cjg]() As String
        Return NameOf([cjg])
    End Function
    Public Shared Function [cjh]() As String
        Return NameOf([cjh])
    End Function
    Public Shared Function [cji]() As String
        Return NameOf([cji])
    End Function
    Public Shared Function [cjj]() As String
        Return NameOf([cjj])
    End Function
    Public Shared Function [cjk]() As String
        Return NameOf([cjk])
    End Function
    Public Shared Function [cjl]() As String
        Return NameOf([cjl])
    End Function
    Public Shared Function [cjm]() As String
        Return NameOf([cjm])
    End Function
    Public Shared Function [cjn]() As String
        Return NameOf([cjn])
    End Function
    Public Shared Function [cjo]() As String
        Return NameOf([cjo])
    End Function
    Public Shared Function [cjp]() As String
        Return NameOf([cjp])
    End Function
    Public Shared Function [cjq]() As String
        Return NameOf([cjq])
    End Function
    Public Shared Function [cjr]() As String
        Return NameOf([cjr])
    End Function
    Public Shared Function [cjs]() As String
        Return NameOf([cjs])
    End Function
    Public Shared Function [cjt]() As String
        Return NameOf([cjt])
    End Function
    Public Shared Function [cju]() As String
        Return NameOf([cju])
    End Function
    Public Shared Function [cjv]() As String
        Return NameOf([cjv])
    End Function
    Public Shared Function [cjw]() As String
        Return NameOf([cjw])
    End Function
    Public Shared Function [cjx]() As String
        Return NameOf([cjx])
    End Function
    Public Shared Function [cjy]() As String
        Return NameOf([cjy])
    End Function
    Public Shared Function [cjz]() As String
        Return NameOf([cjz])
    End Function
    Public Shared Function [cka]() As String
        Return NameOf([cka])
    End Function
    Public Shared Function [ckb]() As String
        Return NameOf([ckb])
    End Function
    Public Shared Function [ckc]() As String
        Return NameOf([ckc])
    End Function
    Public Shared Function [ckd]() As String
        Return NameOf([ckd])
    End Function
    Public Shared Function [cke]() As String
        Return NameOf([cke])
    End Function
    Public Shared Function [ckf]() As String
        Return NameOf([ckf])
    End Function
    Public Shared Function [ckg]() As String
        Return NameOf([ckg])
    End Function
    Public Shared Function [ckh]() As String
        Return NameOf([ckh])
    End Function
    Public Shared Function [cki]() As String
        Return NameOf([cki])
    End Function
    Public Shared Function [ckj]() As String
        Return NameOf([ckj])
    End Function
    Public Shared Function [ckk]() As String
        Return NameOf([ckk])
    End Function
    Public Shared Function [ckl]() As String
        Return NameOf([ckl])
    End Function
    Public Shared Function [ckm]() As String
        Return NameOf([ckm])
    End Function
    Public Shared Function [ckn]() As String
        Return NameOf([ckn])
    End Function
    Public Shared Function [cko]() As String
        Return NameOf([cko])
    End Function
    Public Shared Function [ckp]() As String
        Return NameOf([ckp])
    End Function
    Public Shared Function [ckq]() As String
        Return NameOf([ckq])
    End Function
    Public Shared Function [ckr]() As String
        Return NameOf([ckr])
    End Function
    Public Shared Function [cks]() As String
        Return NameOf([cks])
    End Function
    Public Shared Function [ckt]() As String
        Return NameOf([ckt])
    End Function
    Public Shared Function [cku]() As String
        Return NameOf([cku])
    End Function
    Public Shared Function [ckv]() As String
        Return NameOf([ckv])
    End Function
    Public Shared Function [ckw]() As String
        Return NameOf([ckw])
    End Function
    Public Shared Function [ckx]() As String
        Return NameOf([ckx])
    End Function
    Public Shared Function [cky]() As String
        Return NameOf([cky])
    End Function
    Public Shared Function [ckz]() As String
        Return NameOf([ckz])
    End Function
    Public Shared Function [cla]() As String
        Return NameOf([cla])
    End Function
    Public Shared Function [clb]() As String
        Return NameOf([clb])
    End Function
    Public Shared Function [clc]() As String
        Return NameOf([clc])
    End Function
    Public Shared Function [cld]() As String
        Return NameOf([cld])
    End Function
    Public Shared Function [cle]() As String
        Return NameOf([cle])
    End Function
    Public Shared Function [clf]() As String
        Return NameOf([clf])
    End Function
    Public Shared Function [clg]() As String
        Return NameOf([clg])
    End Function
    Public Shared Function [clh]() As String
        Return NameOf([clh])
    End Function
    Public Shared Function [cli]() As String
        Return NameOf([cli])
    End Function
    Public Shared Function [clj]() As String
        Return NameOf([clj])
    End Function
    Public Shared Function [clk]() As String
        Return NameOf([clk])
    End Function
    Public Shared Function [cll]() As String
        Return NameOf([cll])
    End Function
    Public Shared Function [clm]() As String
        Return NameOf([clm])
    End Function
    Public Shared Function [cln]() As String
        Return NameOf([cln])
    End Function
    Public Shared Function [clo]() As String
        Return NameOf([clo])
    End Function
    Public Shared Function [clp]() As String
        Return NameOf([clp])
    End Function
    Public Shared Function [clq]() As String
        Return NameOf([clq])
    End Function
    Public Shared Function [clr]() As String
        Return NameOf([clr])
    End Function
    Public Shared Function [cls]() As String
        Return NameOf([cls])
    End Function
    Public Shared Function [clt]() As String
        Return NameOf([clt])
    End Function
    Public Shared Function [clu]() As String
        Return NameOf([clu])
    End Function
    Public Shared Function [clv]() As String
        Return NameOf([clv])
    End Function
    Public Shared Function [clw]() As String
        Return NameOf([clw])
    End Function
    Public Shared Function [clx]() As String
        Return NameOf([clx])
    End Function
    Public Shared Function [cly]() As String
        Return NameOf([cly])
    End Function
    Public Shared Function [clz]() As String
        Return NameOf([clz])
    End Function
    Public Shared Function [cma]() As String
        Return NameOf([cma])
    End Function
    Public Shared Function [cmb]() As String
        Return NameOf([cmb])
    End Function
    Public Shared Function [cmc]() As String
        Return NameOf([cmc])
    End Function
    Public Shared Function [cmd]() As String
        Return NameOf([cmd])
    End Function
    Public Shared Function [cme]() As String
        Return NameOf([cme])
    End Function
    Public Shared Function [cmf]() As String
        Return NameOf([cmf])
    End Function
    Public Shared Function [cmg]() As String
        Return NameOf([cmg])
    End Function
    Public Shared Function [cmh]() As String
        Return NameOf([cmh])
    End Function
    Public Shared Function [cmi]() As String
        Return NameOf([cmi])
    End Function
    Public Shared Function [cmj]() As String
        Return NameOf([cmj])
    End Function
    Public Shared Function [cmk]() As String
        Return NameOf([cmk])
    End Function
    Public Shared Function [cml]() As String
        Return NameOf([cml])
    End Function
    Public Shared Function [cmm]() As String
        Return NameOf([cmm])
    End Function
    Public Shared Function [cmn]() As String
        Return NameOf([cmn])
    End Function
    Public Shared Function [cmo]() As String
        Return NameOf([cmo])
    End Function
    Public Shared Function [cmp]() As String
        Return NameOf([cmp])
    End Function
    Public Shared Function [cmq]() As String
        Return NameOf([cmq])
    End Function
    Public Shared Function [cmr]() As String
        Return NameOf([cmr])
    End Function
    Public Shared Function [cms]() As String
        Return NameOf([cms])
    End Function
    Public Shared Function [cmt]() As String
        Return NameOf([cmt])
    End Function
    Public Shared Function [cmu]() As String
        Return NameOf([cmu])
    End Function
    Public Shared Function [cmv]() As String
        Return NameOf([cmv])
    End Function
    Public Shared Function [cmw]() As String
        Return NameOf([cmw])
    End Function
    Public Shared Function [cmx]() As String
        Return NameOf([cmx])
    End Function
    Public Shared Function [cmy]() As String
        Return NameOf([cmy])
    End Function
    Public Shared Function [cmz]() As String
        Return NameOf([cmz])
    End Function
    Public Shared Function [cna]() As String
        Return NameOf([cna])
    End Function
    Public Shared Function [cnb]() As String
        Return NameOf([cnb])
    End Function
    Public Shared Function [cnc]() As String
        Return NameOf([cnc])
    End Function
    Public Shared Function [cnd]() As String
        Return NameOf([cnd])
    End Function
    Public Shared Function [cne]() As String
        Return NameOf([cne])
    End Function
    Public Shared Function [cnf]() As String
        Return NameOf([cnf])
    End Function
    Public Shared Function [cng]() As String
        Return NameOf([cng])
    End Function
    Public Shared Function [cnh]() As String
        Return NameOf([cnh])
    End Function
    Public Shared Function [cni]() As String
        Return NameOf([cni])
    End Function
    Public Shared Function [cnj]() As String
        Return NameOf([cnj])
    End Function
    Public Shared Function [cnk]() As String
        Return NameOf([cnk])
    End Function
    Public Shared Function [cnl]() As String
        Return NameOf([cnl])
    End Function
    Public Shared Function [cnm]() As String
        Return NameOf([cnm])
    End Function
    Public Shared Function [cnn]() As String
        Return NameOf([cnn])
    End Function
    Public Shared Function [cno]() As String
        Return NameOf([cno])
    End Function
    Public Shared Function [cnp]() As String
        Return NameOf([cnp])
    End Function
    Public Shared Function [cnq]() As String
        Return NameOf([cnq])
    End Function
    Public Shared Function [cnr]() As String
        Return NameOf([cnr])
    End Function
    Public Shared Function [cns]() As String
        Return NameOf([cns])
    End Function
    Public Shared Function [cnt]() As String
        Return NameOf([cnt])
    End Function
    Public Shared Function [cnu]() As String
        Return NameOf([cnu])
    End Function
    Public Shared Function [cnv]() As String
        Return NameOf([cnv])
    End Function
    Public Shared Function [cnw]() As String
        Return NameOf([cnw])
    End Function
    Public Shared Function [cnx]() As String
        Return NameOf([cnx])
    End Function
    Public Shared Function [cny]() As String
        Return NameOf([cny])
    End Function
    Public Shared Function [cnz]() As String
        Return NameOf([cnz])
    End Function
    Public Shared Function [coa]() As String
        Return NameOf([coa])
    End Function
    Public Shared Function [cob]() As String
        Return NameOf([cob])
    End Function
    Public Shared Function [coc]() As String
        Return NameOf([coc])
    End Function
    Public Shared Function [cod]() As String
        Return NameOf([cod])
    End Function
    Public Shared Function [coe]() As String
        Return NameOf([coe])
    End Function
    Public Shared Function [cof]() As String
        Return NameOf([cof])
    End Function
    Public Shared Function [cog]() As String
        Return NameOf([cog])
    End Function
    Public Shared Function [coh]() As String
        Return NameOf([coh])
    End Function
    Public Shared Function [coi]() As String
        Return NameOf([coi])
    End Function
    Public Shared Function [coj]() As String
        Return NameOf([coj])
    End Function
    Public Shared Function [cok]() As String
        Return NameOf([cok])
    End Function
    Public Shared Function [col]() As String
        Return NameOf([col])
    End Function
    Public Shared Function [com]() As String
        Return NameOf([com])
    End Function
    Public Shared Function [con]() As String
        Return NameOf([con])
    End Function
    Public Shared Function [coo]() As String
        Return NameOf([coo])
    End Function
    Public Shared Function [cop]() As String
        Return NameOf([cop])
    End Function
    Public Shared Function [coq]() As String
        Return NameOf([coq])
    End Function
    Public Shared Function [cor]() As String
        Return NameOf([cor])
    End Function
    Public Shared Function [cos]() As String
        Return NameOf([cos])
    End Function
    Public Shared Function [cot]() As String
        Return NameOf([cot])
    End Function
    Public Shared Function [cou]() As String
        Return NameOf([cou])
    End Function
    Public Shared Function [cov]() As String
        Return NameOf([cov])
    End Function
    Public Shared Function [cow]() As String
        Return NameOf([cow])
    End Function
    Public Shared Function [cox]() As String
        Return NameOf([cox])
    End Function
    Public Shared Function [coy]() As String
        Return NameOf([coy])
    End Function
    Public Shared Function [coz]() As String
        Return NameOf([coz])
    End Function
    Public Shared Function [cpa]() As String
        Return NameOf([cpa])
    End Function
    Public Shared Function [cpb]() As String
        Return NameOf([cpb])
    End Function
    Public Shared Function [cpc]() As String
        Return NameOf([cpc])
    End Function
    Public Shared Function [cpd]() As String
        Return NameOf([cpd])
    End Function
    Public Shared Function [cpe]() As String
        Return NameOf([cpe])
    End Function
    Public Shared Function [cpf]() As String
        Return NameOf([cpf])
    End Function
    Public Shared Function [cpg]() As String
        Return NameOf([cpg])
    End Function
    Public Shared Function [cph]() As String
        Return NameOf([cph])
    End Function
    Public Shared Function [cpi]() As String
        Return NameOf([cpi])
    End Function
    Public Shared Function [cpj]() As String
        Return NameOf([cpj])
    End Function
    Public Shared Function [cpk]() As String
        Return NameOf([cpk])
    End Function
    Public Shared Function [cpl]() As String
        Return NameOf([cpl])
    End Function
    Public Shared Function [cpm]() As String
        Return NameOf([cpm])
    End Function
    Public Shared Function [cpn]() As String
        Return NameOf([cpn])
    End Function
    Public Shared Function [cpo]() As String
        Return NameOf([cpo])
    End Function
    Public Shared Function [cpp]() As String
        Return NameOf([cpp])
    End Function
    Public Shared Function [cpq]() As String
        Return NameOf([cpq])
    End Function
    Public Shared Function [cpr]() As String
        Return NameOf([cpr])
    End Function
    Public Shared Function [cps]() As String
        Return NameOf([cps])
    End Function
    Public Shared Function [cpt]() As String
        Return NameOf([cpt])
    End Function
    Public Shared Function [cpu]() As String
        Return NameOf([cpu])
    End Function
    Public Shared Function [cpv]() As String
        Return NameOf([cpv])
    End Function
    Public Shared Function [cpw]() As String
        Return NameOf([cpw])
    End Function
    Public Shared Function [cpx]() As String
        Return NameOf([cpx])
    End Function
    Public Shared Function [cpy]() As String
        Return NameOf([cpy])
    End Function
    Public Shared Function [cpz]() As String
        Return NameOf([cpz])
    End Function
    Public Shared Function [cqa]() As String
        Return NameOf([cqa])
    End Function
    Public Shared Function [cqb]() As String
        Return NameOf([cqb])
    End Function
    Public Shared Function [cqc]() As String
        Return NameOf([cqc])
    End Function
    Public Shared Function [cqd]() As String
        Return NameOf([cqd])
    End Function
    Public Shared Function [cqe]() As String
        Return NameOf([cqe])
    End Function
    Public Shared Function [cqf]() As String
        Return NameOf([cqf])
    End Function
    Public Shared Function [cqg]() As String
        Return NameOf([cqg])
    End Function
    Public Shared Function [cqh]() As String
        Return NameOf([cqh])
    End Function
    Public Shared Function [cqi]() As String
        Return NameOf([cqi])
    End Function
    Public Shared Function [cqj]() As String
        Return NameOf([cqj])
    End Function
    Public Shared Function [cqk]() As String
        Return NameOf([cqk])
    End Function
    Public Shared Function [cql]() As String
        Return NameOf([cql])
    End Function
    Public Shared Function [cqm]() As String
        Return NameOf([cqm])
    End Function
    Public Shared Function [cqn]() As String
        Return NameOf([cqn])
    End Function
    Public Shared Function [cqo]() As String
        Return NameOf([cqo])
    End Function
    Public Shared Function [cqp]() As String
        Return NameOf([cqp])
    End Function
    Public Shared Function [cqq]() As String
        Return NameOf([cqq])
    End Function
    Public Shared Function [cqr]() As String
        Return NameOf([cqr])
    End Function
    Public Shared Function [cqs]() As String
        Return NameOf([cqs])
    End Function
    Public Shared Function [cqt]() As String
        Return NameOf([cqt])
    End Function
    Public Shared Function [cqu]() As String
        Return NameOf([cqu])
    End Function
    Public Shared Function [cqv]() As String
        Return NameOf([cqv])
    End Function
    Public Shared Function [cqw]() As String
        Return NameOf([cqw])
    End Function
    Public Shared Function [cqx]() As String
        Return NameOf([cqx])
    End Function
    Public Shared Function [cqy]() As String
        Return NameOf([cqy])
    End Function
    Public Shared Function [cqz]() As String
        Return NameOf([cqz])
    End Function
    Public Shared Function [cra]() As String
        Return NameOf([cra])
    End Function
    Public Shared Function [crb]() As String
        Return NameOf([crb])
    End Function
    Public Shared Function [crc]() As String
        Return NameOf([crc])
    End Function
    Public Shared Function [crd]() As String
        Return NameOf([crd])
    End Function
    Public Shared Function [cre]() As String
        Return NameOf([cre])
    End Function
    Public Shared Function [crf]() As String
        Return NameOf([crf])
    End Function
    Public Shared Function [crg]() As String
        Return NameOf([crg])
    End Function
    Public Shared Function [crh]() As String
        Return NameOf([crh])
    End Function
    Public Shared Function [cri]() As String
        Return NameOf([cri])
    End Function
    Public Shared Function [crj]() As String
        Return NameOf([crj])
    End Function
    Public Shared Function [crk]() As String
        Return NameOf([crk])
    End Function
    Public Shared Function [crl]() As String
        Return NameOf([crl])
    End Function
    Public Shared Function [crm]() As String
        Return NameOf([crm])
    End Function
    Public Shared Function [crn]() As String
        Return NameOf([crn])
    End Function
    Public Shared Function [cro]() As String
        Return NameOf([cro])
    End Function
    Public Shared Function [crp]() As String
        Return NameOf([crp])
    End Function
    Public Shared Function [ekk]() As String
        Return NameOf([ekk])
    End Function
    Public Shared Function [ekn]() As String
        Return NameOf([ekn])
    End Function
    Public Shared Function [eko]() As String
        Return NameOf([eko])
    End Function
End Class
