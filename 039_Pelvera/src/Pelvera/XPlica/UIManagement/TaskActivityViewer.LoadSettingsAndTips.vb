' Resets and fills the panes of a task activity viewer, with the pane chosen by a page view name.
' Initialize rebuilds the named grid's columns and toolbar state while window drawing is locked,
' or blanks a browser pane. Load reads the same names: for each grid pane it wraps that pane's
' grid in a GridViewLoadHandler and passes it to a loader method, so the handler receives the grid
' whose columns Initialize built. The settings and resolution tips panes are WebBrowser controls
' filled by TaskSummaryViewer or from an embedded resource stream. Load and Serialize both clear
' the shared _cancelLoad flag before starting.
#Region "Imports"

Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms

Imports Pelvera.XPlica
Imports Pelvera.XPlica.Controls

Imports Pelvera.XPlica.Exporting.PowerShell.Interop

Imports Pelvera.Windows.Application.Logging

Imports Pelvera.XPlica.ServerSideObjects
Imports Pelvera.XPlica.UIManagement.XPlicaUI.NodeTypes

Imports Microsoft.SharePoint.Client
Imports Pelvera.SharePoint.Remoting.SharePointClientContext

#End Region

Namespace Pelvera.XPlica.UIManagement

	Partial Public Class TaskActivityViewer
		Inherits TaskActivityViewerBase

#Region "Declarations & Contants (Activity view)"

#End Region

#Region "Methods"

#Region "Activity viewer controls initialization"

#Region "Initialize"

		''' <summary>
		''' Calls the base first, then resets only the pane whose name matches. A name matching no
		''' Case changes nothing beyond the base call. Each grid branch begins by locking drawing on
		''' the grid's handle and ends by releasing it with IntPtr.Zero, so the partly rebuilt grid
		''' is never painted.
		''' </summary>
		Public Overrides Sub Initialize(ByVal pageViewName As String)
			MyBase.Initialize(pageViewName)
			Dim grid As DataGridView
			Select Case pageViewName
				Case ba.bzj()
					grid = CType(_taskStatisticsView.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						' The first argument to Columns.Add is the key used by the Columns(...)
						' lookups below, and the second is the header text. In the last three
						' columns one value serves as both.
						.Columns.Add(ba.zt(), ba.cbx())
						.Columns.Add(ba.zv(), ba.cby())
						.Columns.Add(ba.zx(), ba.cbz())
						.Columns.Add(ba.zz(), ba.zz())
						.Columns.Add(ba.aab(), ba.aab())
						.Columns.Add(ba.aad(), ba.aad())
						' Sorting is turned off on every column, so clicking a header cannot
						' reorder the rows.
						.Columns(ba.zt()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.zv()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.zx()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.zz()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.aab()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.aad()).SortMode = DataGridViewColumnSortMode.NotSortable
						' Setting Fill and then None sizes the columns once to the grid's width
						' and then fixes those widths, so they no longer follow later resizes.
						.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
						.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
						GridView.ResizeGridView(grid)
						' The background uses the system Window colour rather than a fixed colour.
						.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.bzk()
					grid = CType(_migrationSettingsActivityView.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						.Columns.Add(ba.ob(), ba.ob())
						.Columns.Add(ba.im(), ba.im())
						.Columns.Add(ba.io(), ba.io())
						.Columns(ba.ob()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.im()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.io()).SortMode = DataGridViewColumnSortMode.NotSortable
						.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
						.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
						GridView.ResizeGridView(grid)
						.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.bzl()
					grid = CType(_summaryActivityView.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						' These are the same first three columns as the migration settings grid,
						' in the same order, plus one more.
						.Columns.Add(ba.ob(), ba.ob())
						.Columns.Add(ba.im(), ba.im())
						.Columns.Add(ba.io(), ba.io())
						.Columns.Add(ba.Ҹ(), ba.Ҹ())
						.Columns(ba.ob()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.im()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.io()).SortMode = DataGridViewColumnSortMode.NotSortable
						.Columns(ba.Ҹ()).SortMode = DataGridViewColumnSortMode.NotSortable
						.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
						.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
						GridView.ResizeGridView(grid)
						.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.bzn()
					grid = CType(_errorActivityView.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						' AddColumn takes the grid, key, header, value type and a flag that is
						' True only for the Icon column. The columns keyed ªЦ and ecb share the
						' header ba.Ҳ(). Only one of them is visible at a time, as set below.
						Me.AddColumn(grid, ba.ªЦ(), ba.Ҳ(), GetType(String), False)
						Me.AddColumn(grid, ba.im(), ba.ұ(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЪ(), ba.xq(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЫ(), ba.xs(), GetType(String), False)
						Me.AddColumn(grid, ba.ecb(), ba.Ҳ(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЬ(), ba.xv(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЭ(), ba.xx(), GetType(String), False)
						Me.AddColumn(grid, ba.ªз(), ba.bzs(), GetType(Double), False)
						Me.AddColumn(grid, ba.ªи(), ba.bzt(), GetType(Double), False)
						Me.AddColumn(grid, ba.ҹ(), ba.ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.Ҹ(), ba.Ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.cah(), ba.zl(), GetType(System.Drawing.Icon), True)
						Me.AddColumn(grid, ba.yf(), ba.bzu(), GetType(DateTime), False)
						_errorActivityFilterToolStripCombo.Visible = True
						_errorActivityGroupByLabel.Visible = True
						' Combo index 0 shows the ecb column and hides the ªЦ column. Any other
						' index, including -1 when nothing is selected, does the reverse.
						If _errorActivityFilterToolStripCombo.SelectedIndex = 0 Then
							grid.Columns(ba.ªЦ()).Visible = False
							grid.Columns(ba.ecb()).Visible = True
						Else
							grid.Columns(ba.ªЦ()).Visible = True
							grid.Columns(ba.ecb()).Visible = False
						End If
						' The tip browser and the three status filter buttons are hidden again on
						' every Initialize.
						_errorActivityResolutionTipBrowser.Visible = False
						_erroredResolutionTipActivityFilterToolStripButton.Visible = False
						_erroredIgnoredActivityToolStripButton.Visible = False
						_erroredSuccessActivityFilterToolStripButton.Visible = False
						' Forcing index 1 needs the combo to hold at least two items, or the
						' setter throws ArgumentOutOfRangeException.
						_errorActivityViewFilterToolStripCombo.SelectedIndex = 1
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.bzm()
					grid = CType(_detailedActivityView.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						' This is the error grid's column set with one extra Double column, keyed
						' ba.vv(), placed after the other two Double columns.
						Me.AddColumn(grid, ba.ªЦ(), ba.Ҳ(), GetType(String), False)
						Me.AddColumn(grid, ba.im(), ba.ұ(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЪ(), ba.xq(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЫ(), ba.xs(), GetType(String), False)
						Me.AddColumn(grid, ba.ecb(), ba.Ҳ(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЬ(), ba.xv(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЭ(), ba.xx(), GetType(String), False)
						Me.AddColumn(grid, ba.ªз(), ba.bzs(), GetType(Double), False)
						Me.AddColumn(grid, ba.ªи(), ba.bzt(), GetType(Double), False)
						Me.AddColumn(grid, ba.vv(), ba.bzv(), GetType(Double), False)
						Me.AddColumn(grid, ba.ҹ(), ba.ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.Ҹ(), ba.Ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.cah(), ba.zl(), GetType(System.Drawing.Icon), True)
						Me.AddColumn(grid, ba.yf(), ba.bzu(), GetType(DateTime), False)
						_detailedActivityFilterToolStripCombo.Visible = True
						_detailedActivityGroupByLabel.Visible = True
						' Visibility is decided from the combo's current index before the next
						' lines reset it to 0. For example, if the combo was at 2, the ªЦ column
						' is shown even though the combo then reads index 0.
						If _detailedActivityFilterToolStripCombo.SelectedIndex = 0 Then
							grid.Columns(ba.ªЦ()).Visible = False
							grid.Columns(ba.ecb()).Visible = True
						Else
							grid.Columns(ba.ªЦ()).Visible = True
							grid.Columns(ba.ecb()).Visible = False
						End If
						_detailedActivityFilterToolStripCombo.SelectedIndex = 0
						_detailedActivityViewFilterToolStripCombo.SelectedIndex = 1
						_detailedResolutionTipActivityFilterToolStripButton.Visible = False
						' The browser's visibility follows the tip button's Checked state even
						' though the button itself was just hidden. Its document is then emptied.
						_detailedActivityResolutionTipBrowser.Visible = _detailedResolutionTipActivityFilterToolStripButton.Checked
						_detailedActivityResolutionTipBrowser.DocumentText = Nothing
						' BringToFront moves the grid to the top of its siblings' z-order, above
						' the tip browser if the two overlap.
						grid.BringToFront()
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.cbv()
					grid = CType(_detailedActivityViewForX301.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						' Both X301 branches build identical columns: two plain ones, three link
						' columns through AddLinkColumn, then a DateTime column and two string
						' columns.
						Me.AddColumn(grid, ba.im(), ba.ұ(), GetType(String), False)
						Me.AddColumn(grid, ba.io(), ba.Ҳ(), GetType(String), False)
						Me.AddLinkColumn(grid, ba.zc(), ba.cca(), GetType(String))
						Me.AddLinkColumn(grid, ba.ze(), ba.ccb(), GetType(String))
						Me.AddLinkColumn(grid, ba.zg(), ba.ccc(), GetType(String))
						Me.AddColumn(grid, ba.yf(), ba.bzu(), GetType(DateTime), False)
						Me.AddColumn(grid, ba.ҹ(), ba.ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.Ҹ(), ba.Ҹ(), GetType(String), False)
						grid.BringToFront()
						' Here Fill is left on, unlike the first three grids, so the column widths
						' keep following the grid's width.
						grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.cbw()
					grid = CType(_errorActivityViewForX301.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						Me.AddColumn(grid, ba.im(), ba.ұ(), GetType(String), False)
						Me.AddColumn(grid, ba.io(), ba.Ҳ(), GetType(String), False)
						Me.AddLinkColumn(grid, ba.zc(), ba.cca(), GetType(String))
						Me.AddLinkColumn(grid, ba.ze(), ba.ccb(), GetType(String))
						Me.AddLinkColumn(grid, ba.zg(), ba.ccc(), GetType(String))
						Me.AddColumn(grid, ba.yf(), ba.bzu(), GetType(DateTime), False)
						Me.AddColumn(grid, ba.ҹ(), ba.ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.Ҹ(), ba.Ҹ(), GetType(String), False)
						grid.BringToFront()
						grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.cbr()
					grid = CType(_ignoredActivityView.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						' The ignored and overwritten grids share these eleven columns. ªЦ comes
						' fourth rather than first, and there is no Icon column.
						Me.AddColumn(grid, ba.im(), ba.ұ(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЪ(), ba.xq(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЫ(), ba.xs(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЦ(), ba.Ҳ(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЬ(), ba.xv(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЭ(), ba.xx(), GetType(String), False)
						Me.AddColumn(grid, ba.ªз(), ba.bzs(), GetType(Double), False)
						Me.AddColumn(grid, ba.ªи(), ba.bzt(), GetType(Double), False)
						Me.AddColumn(grid, ba.ҹ(), ba.ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.Ҹ(), ba.Ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.yf(), ba.bzu(), GetType(DateTime), False)
						' Only this branch hides toolbar controls. The overwritten branch below
						' leaves its toolbar untouched.
						_ignoredStatusFilterToolStrip.Visible = False
						_ignoredActivityResolutionTipCheckBox.Visible = False
						_ignoredActivityResolutionTipBrowser.Visible = False
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.cbs()
					grid = CType(_overwrittenActivityView.ContentView, DataGridView)
					With grid
						GridView.LockWindowUpdate(.Handle)
						.Rows.Clear()
						.Columns.Clear()
						Me.AddColumn(grid, ba.im(), ba.ұ(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЪ(), ba.xq(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЫ(), ba.xs(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЦ(), ba.Ҳ(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЬ(), ba.xv(), GetType(String), False)
						Me.AddColumn(grid, ba.ªЭ(), ba.xx(), GetType(String), False)
						Me.AddColumn(grid, ba.ªз(), ba.bzs(), GetType(Double), False)
						Me.AddColumn(grid, ba.ªи(), ba.bzt(), GetType(Double), False)
						Me.AddColumn(grid, ba.ҹ(), ba.ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.Ҹ(), ba.Ҹ(), GetType(String), False)
						Me.AddColumn(grid, ba.yf(), ba.bzu(), GetType(DateTime), False)
						GridView.LockWindowUpdate(IntPtr.Zero)
					End With

				Case ba.ali()
					' The settings pane is a WebBrowser, so resetting it means only blanking its
					' document.
					CType(_settingsActivityView.ContentView, WebBrowser).DocumentText = ""
			End Select
		End Sub

#End Region

#Region "Load"

		''' <summary>
		''' Each grid pane gets a GridViewLoadHandler built from this viewer, the pane's grid and a
		''' third value specific to that pane. The settings and tips panes need no handler. The X301
		''' names have no Case here, so Load does nothing for them. The tips name has no Initialize
		''' case.
		''' </summary>
		Public Overrides Sub Load(ByVal pageViewName As String)
			_cancelLoad = False
			Select Case pageViewName
				Case ba.bzj()
					Dim loadHandler = New GridViewLoadHandler(Me, CType(_taskStatisticsView.ContentView, DataGridView), ba.bzp())
					Me.LoadTaskStatistics(loadHandler)
				Case ba.bzk()
					Dim loadHandler = New GridViewLoadHandler(Me, CType(_migrationSettingsActivityView.ContentView, DataGridView), ba.bzq())
					Me.LoadMigrationSettings(loadHandler)
				Case ba.bzl()
					Dim loadHandler = New GridViewLoadHandler(Me, CType(_summaryActivityView.ContentView, DataGridView), ba.bzr())
					Me.LoadTaskResults(loadHandler)
				Case ba.bzm()
					Dim loadHandler = New GridViewLoadHandler(Me, CType(_detailedActivityView.ContentView, DataGridView), ba.ªФ())
					Me.LoadDetailedActivityLog(loadHandler, True, True, True, True)
				Case ba.bzn()
					Dim loadHandler = New GridViewLoadHandler(Me, CType(_errorActivityView.ContentView, DataGridView), ba.ªЧ())
					Me.LoadErrorsActivityLog(loadHandler, True, True)
				Case ba.cbr()
					Dim loadHandler = New GridViewLoadHandler(Me, CType(_ignoredActivityView.ContentView, DataGridView), ba.cbt())
					LoadIgnoredFilesActivityLog(loadHandler)
				Case ba.cbs()
					Dim loadHandler = New GridViewLoadHandler(Me, CType(_overwrittenActivityView.ContentView, DataGridView), ba.cbu())
					LoadOverwrittenFilesActivityLog(loadHandler)
				Case ba.ali()
					Me.LoadTaskSettings()
				Case ba.bzo()
					Me.LoadResolutionTips()
			End Select
		End Sub

		Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
			' A cancel requested during an earlier load or save does not stop this one.
			_cancelLoad = False
			' The base serialization runs first, then SaveResult writes to the same file name.
			MyBase.Serialize(pageViewName, fileName)
			SaveResult(fileName)
		End Sub

#End Region

#End Region

#Region "Get the required information from the log"

#Region "Declarations & Constants"

		''' <summary>
		''' Maps True and False to two fixed values, one for each state.
		''' </summary>
		Private Function SayYesOrNo(ByVal value As Boolean) As String
			If value = True Then
				Return ba.sx()
			Else
				Return ba.sy()
			End If
		End Function

#End Region

#Region "Load task settings"

		Private Sub LoadTaskSettings()
			' Progress is reported at 0 before the load and 100 after it, with no steps in
			' between. If taskSummaryViewer.Load throws, the 100 is never reported.
			processStatusUpdater.OnProcessStatusUpdate(ba.bzi(), 0)
			' The summary viewer gets the settings browser to write into and a path made by
			' appending a fixed suffix to ActivityLogPath.
			Dim taskSummaryViewer As TaskSummaryViewer = New TaskSummaryViewer(Me.TaskName, Me.TaskType, CType(_settingsActivityView.ContentView, WebBrowser), Me.ActivityLogPath & ba.ªЛ())
			taskSummaryViewer.Load()
			processStatusUpdater.OnProcessStatusUpdate(ba.bzi(), 100)
		End Sub

#End Region

#Region "Load Resolution Tips"
		Private Sub LoadResolutionTips()
			Dim webControl As WebBrowser
			Dim resolutionTipsStream As Stream = Nothing

			Try
				webControl = CType(_resolutionActivityView.ContentView, WebBrowser)

				' The choice between two embedded resources depends on whether TaskType contains
				' ba.jb(). String.Contains is an ordinal, case-sensitive match.
				If Me.TaskType.Contains(ba.jb()) = False Then
					resolutionTipsStream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ba.bzc())
				Else
					resolutionTipsStream = Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(ba.bzd())
				End If

				' GetManifestResourceStream returns Nothing when no resource has that name, and
				' then fallback text is shown instead.
				If resolutionTipsStream IsNot Nothing Then
					' Once the stream is given to DocumentStream, the browser reads from it.
					' Clearing the local variable stops Finally from closing the stream while the
					' browser still needs it.
					webControl.DocumentStream = resolutionTipsStream
					resolutionTipsStream = Nothing
					webControl.Refresh()
				Else
					webControl.DocumentText = ba.bze()
				End If
			Catch ex As Exception
				' The displayed error is the exception message between two fixed pieces of text.
				' The same exception is also written to the active error log.
				webControl.DocumentText = ba.bzf() & ex.Message & ba.bzg()
				ErrorLog.ActiveErrorLogWriter.WriteToLog(ba.ªШ(), ba.bzh(), ex)
			Finally
				' The stream is closed and released unless it was handed to the browser.
				If resolutionTipsStream IsNot Nothing Then
					' Reached only when the stream was opened but not handed to the browser, for
					' example when the assignment to DocumentStream throws.
					resolutionTipsStream.Close()
					resolutionTipsStream.Dispose()
					resolutionTipsStream = Nothing
				End If
			End Try
		End Sub
#End Region
#End Region

#End Region

	End Class

End Namespace
