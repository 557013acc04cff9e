' Lists the items of a reimport, taken from the item table MySub supplies, in a grid and lets the
' user choose which to include; on OK it writes those choices back and prepares the log folder for
' another run. Loading and saving both go through statusUpdater: the Load handler and
' SaveReimportSelection call StartProcess with a process name, and the ProcessStart handler
' dispatches on that name to BindGridItems or UpdateSelections, which reach the grid through
' Invoke. dictChecked keeps each row's value from before the user first changed it, so only rows
' that now differ are sent back. The constructor must run first, because it sets MySub, the
' selection mode, the icon and the base URL that Load extends.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports TaskWizard
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace MappingWizard
Public Class ReimportItemsForm

#Region " Enum "

    ''' <summary>
    ''' Selects the cell template AddColumn builds: a text box, a check box, or an image cell that
    ''' draws Icon values.
    ''' </summary>
    Enum ColumnType
        Normal
        Checked
        Image
    End Enum

#End Region

#Region " Private Veriables "
    ''' <summary>
    ''' Base path from the constructor; the Load handler appends the reimport folder suffix, after
    ''' which it is the prefix of all three reimport file names.
    ''' </summary>
    Private siteUrl As String = String.Empty
    ''' <summary>
    ''' Read from the task settings in the constructor and compared with the error-reimport and
    ''' destination-view modes to choose the visible columns, the UpdateItemSelection overload and
    ''' which activity file is copied.
    ''' </summary>
    Private selectionMode As String = String.Empty
    Private objXmlReaderSettings As XmlReaderSettings
    Private blnHasOnlyUnProcessedStatus As Boolean = False
    Private blnHasOnlyFailedStatus As Boolean = False
    Private wssId As String = String.Empty
    ''' <summary>
    ''' Rendered once in the constructor and handed to every row whose completed and items counts
    ''' are not both the empty-count value.
    ''' </summary>
    Private noDataIcon As Icon = Nothing
    ''' <summary>
    ''' Keyed by a row's index cell value, holding that row's include value as it was before its
    ''' first change; later clicks never overwrite an entry, so UpdateSelections compares the
    ''' current cell against the value from load.
    ''' </summary>
    Private dictChecked As New Dictionary(Of Integer, Boolean)
    ''' <summary>
    ''' Its ProcessStart event runs the named work and its ProcessCancel event sets isCanceled.
    ''' </summary>
    Private WithEvents statusUpdater As New ProcessStatusUpdater(False, ProcessStartThreadUsage.NewThread)
    Private errorCount As Integer
    Private totalItemsCount As Integer
    ''' <summary>
    ''' Reset at each ProcessStart and set by ProcessCancel; BindGridItems checks it after each row
    ''' it adds.
    ''' </summary>
    Private isCanceled As Boolean = False
    ''' <summary>
    ''' Set True when a loaded or inspected row is excluded and False after select-all;
    ''' SelectAll_CheckedChanged reads it to tell a user clearing the box apart from code clearing
    ''' it after one row was unticked.
    ''' </summary>
    Private isAllUnchecked As Object = False

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Binds the ItemsDataGridView after the form has successfully been loaded.
    ''' </summary>
    ''' <param name="sender">Sender object.</param>
    ''' <param name="e">Event arguments.</param>
    Private Sub BindGridDetailImportForm(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' The outer Finally restores the cursor however loading ends, and the inner Catch only
        ' logs, so the form still opens with whatever grid state was reached.
        Try
            Dim tempImagerect As Rectangle
            Try
                ' Same call BindGridItems makes in its Finally to end its own lock, issued here
                ' before the first repaint.
                Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)
                Me.Refresh()
                ' The suffix is added at load rather than in the constructor; each file name below
                ' is the base URL, then the suffix, then the file name.
                siteUrl += ResourceStrings.ReimportFolderSuffix()
                MySub.ReimportItemsFileName = siteUrl + ResourceStrings.ReimportItemsFile()
                MySub.ReimportActivityFileName = siteUrl + ResourceStrings.ReimportActivityFile()
                MySub.ReimportErrorActivityFileName = siteUrl + ResourceStrings.ReimportErrorActivityFile()
                ' Widths for the full view; the header position of SelectAll computed below
                ' depends on these columns.
                ItemsDataGridView.Columns(ResourceStrings.SNoColumn()).Width = 45
                ItemsDataGridView.Columns(ResourceStrings.DoesIncludeColumn()).Width = 40
                ItemsDataGridView.Columns(ResourceStrings.ViewIconColumn()).Width = 70
                ItemsDataGridView.Columns(ResourceStrings.SourceColumn()).Width = 160
                ItemsDataGridView.Columns(ResourceStrings.DoesIncludeColumn()).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ItemsDataGridView.Columns(ResourceStrings.ViewIconColumn()).DefaultCellStyle.NullValue = Nothing
                ItemsDataGridView.Columns(ResourceStrings.ViewIconColumn()).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ItemsDataGridView.Columns(ResourceStrings.TotalColumn()).Width = 70
                ItemsDataGridView.Columns(ResourceStrings.CompletedColumn()).Width = 65
                ItemsDataGridView.Columns(ResourceStrings.ErrorsColumn()).Width = 65
                ItemsDataGridView.Columns(ResourceStrings.UnprocessedColumn()).Width = 65
                ItemsDataGridView.Columns(ResourceStrings.TotalSizeColumn()).Width = 70

                ' Error-reimport and destination-view modes hide the icon, source and count
                ' columns, show the destination, and use Fill so the remaining columns share the
                ' width; the width and alignment lines repeat the values already set above.
                If (selectionMode.Equals(ResourceStrings.ErrorReimportMode()) OrElse selectionMode.Equals(ResourceStrings.DestinationViewMode())) Then
                    ItemsDataGridView.Columns(ResourceStrings.SNoColumn()).Width = 45
                    ItemsDataGridView.Columns(ResourceStrings.DoesIncludeColumn()).Width = 40
                    ItemsDataGridView.Columns(ResourceStrings.ViewIconColumn()).Visible = False
                    ItemsDataGridView.Columns(ResourceStrings.SourceColumn()).Visible = False
                    ItemsDataGridView.Columns(ResourceStrings.DoesIncludeColumn()).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ItemsDataGridView.Columns(ResourceStrings.ViewIconColumn()).DefaultCellStyle.NullValue = Nothing
                    ItemsDataGridView.Columns(ResourceStrings.ViewIconColumn()).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ItemsDataGridView.Columns(ResourceStrings.TotalColumn()).Visible = False
                    ItemsDataGridView.Columns(ResourceStrings.CompletedColumn()).Visible = False
                    ItemsDataGridView.Columns(ResourceStrings.ErrorsColumn()).Visible = False
                    ItemsDataGridView.Columns(ResourceStrings.UnprocessedColumn()).Visible = False
                    ItemsDataGridView.Columns(ResourceStrings.TotalSizeColumn()).Visible = False
                    ItemsDataGridView.Columns(ResourceStrings.DestinationColumn()).Visible = True
                    ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                End If

                ' Row index -1 gives the header cell of the third column; SelectAll goes 5 px
                ' right and 8 px down from its corner and is added as a child of the grid so it
                ' sits inside the header.
                tempImagerect = ItemsDataGridView.GetCellDisplayRectangle(2, -1, False)
                SelectAll.Location = New Point(tempImagerect.Location.X + 5, tempImagerect.Location.Y + 8)
                ItemsDataGridView.Controls.Add(SelectAll)

                ' The process name makes the ProcessStart handler call BindGridItems, which fills
                ' the grid and sets isAllUnchecked.
                statusUpdater.StartProcess(Me, ResourceStrings.BindGridProcess(), Nothing)
                ' Checked only when no excluded row was found; setting it raises
                ' SelectAll_CheckedChanged.
                SelectAll.Checked = Not isAllUnchecked

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormLoadLogSource(), ResourceStrings.FormLoadLogMethod(), ex.Message)
            End Try
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' Reads the item table, rebuilds the grid with one row per data row while reporting progress,
    ''' then disposes the table. A failed read logs, warns the user and returns before the grid is
    ''' cleared.
    ''' </summary>
    Private Sub BindGridItems()
        Dim dtItems As DataTable
        Try
            statusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingItemsStatus())
            ' Marquee style is used while the read runs, because no row count exists yet to report
            ' a percentage against.
            statusUpdater.MarqueeStyle = True
            ' If this read fails, the error is logged, the user is told, and the grid is left
            ' as it is.
            dtItems = MySub.GetReimportItem().GetItemsTable()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.BindGridItemsLogMethod(), ResourceStrings.ReadItemsErrorMessage(), ex.Message)
            MessageBox.Show(ResourceStrings.ReadItemsErrorMessage(), ResourceStrings.ReimportCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        Finally
            statusUpdater.MarqueeStyle = False
        End Try

        Try
            ' The grid's repaint is locked while rows are added; the Finally releases it, so an
            ' exception in the loop does not leave the lock in place.
            Contracts.GridHelper.LockWindowUpdate(ItemsDataGridView.Handle)
            ClearGridRows(ItemsDataGridView)
            ' Cancelling is allowed only from here on; a cancel sets isCanceled, which stops the
            ' loop after the row in progress.
            statusUpdater.CanCancel = True
            ' Counts rows bound so far for the progress value: 3 of 8 rows gives CInt(37.5), which
            ' rounds to even, 38.
            Dim failCount As Integer = 0
            Dim rowCount As Integer
            With dtItems.Rows
                rowCount = .Count
                Dim strStatus As String = String.Empty
                Dim dpr_DesStatus As String = String.Empty
                Dim dtTotal As String = String.Empty
                Dim dt_Failed As String = String.Empty
                Dim dtCompleted As String = String.Empty
                Dim DtUnprocessed As String = String.Empty
                Dim dtTotalSize As String = String.Empty
                Dim tempImagesrc As String = String.Empty
                Dim tmpFailedItems As String = String.Empty
                Dim dt_posistion As String = String.Empty
                Dim found As Boolean = False
                If rowCount > 0 Then
                    For Each dr As DataRow In dtItems.Rows
                        Dim DoesIncludeItem As Boolean = False
                        Try
                            ' A value Convert.ToBoolean cannot handle throws into the per-row
                            ' Catch, which logs it; that row is then neither added nor counted in
                            ' the progress.
                            DoesIncludeItem = Convert.ToBoolean(dr(ResourceStrings.DoesIncludeColumn()))
                            ' The first excluded row marks the selection as not all-included, so
                            ' the Load handler leaves SelectAll cleared.
                            If (Not (DoesIncludeItem) AndAlso Not (isAllUnchecked)) Then
                                isAllUnchecked = True
                            End If
                            ' Values go in grid column order: S.No, index, include, icon, source,
                            ' destination, total, completed, items, position, total size. The icon
                            ' is Nothing when completed and items both equal the empty-count
                            ' value, otherwise noDataIcon, and only icon cells with a value get
                            ' the hand cursor in CellMouseMove.
                            BindGridCommon(ItemsDataGridView, dr(ResourceStrings.SNoColumn()), dr(ResourceStrings.IndexColumn()), dr(ResourceStrings.DoesIncludeColumn()), IIf((String.Equals(dr(ResourceStrings.CompletedColumn()).ToString(), ResourceStrings.EmptyCountValue()) AndAlso String.Equals(dr(ResourceStrings.ItemsDataColumn()).ToString(), ResourceStrings.EmptyCountValue())), Nothing, noDataIcon), dr(ResourceStrings.SourceDataColumn()), dr(ResourceStrings.DestinationDataColumn()), dr(ResourceStrings.TotalColumn()), dr(ResourceStrings.CompletedColumn()), dr(ResourceStrings.ItemsDataColumn()), dr(ResourceStrings.PositionDataColumn()), dr(ResourceStrings.TotalSizeHeader()))
                            ' BindGridCommon swallows its own exceptions, so a row it failed to
                            ' add is still counted here.
                            failCount = failCount + 1
                            statusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingProgressStatus(), CInt((failCount / rowCount) * 100))
                            ' Checked after the row is added, so a cancel keeps every row bound up
                            ' to that point.
                            If (isCanceled) Then Exit For
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.BindGridItemsLogMethod(), ResourceStrings.BindRowErrorMessage(), ex.Message)
                        End Try
                    Next
                Else
                    ' An empty table yields one row carrying only the message, in the first
                    ' column.
                    BindGridCommonNoDate(ItemsDataGridView, ResourceStrings.NoItemsMessage())
                End If
            End With
            ' Reported as 100 even after a cancel or skipped rows, so the progress display
            ' finishes.
            statusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingProgressStatus(), 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.BindGridItemsLogMethod(), ex.Message)
        Finally
            Contracts.GridHelper.LockWindowUpdate(IntPtr.Zero)
            If (Not dtItems Is Nothing) Then
                dtItems.Dispose()
                dtItems = Nothing
            End If
            ' Full-view columns start with no auto-size mode and are switched to Fill only once
            ' the rows are in; the error modes were already set to Fill in Load.
            If (ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None) Then
                ItemsDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sends back each row whose include value differs from the value recorded in dictChecked, then
    ''' accepts the table's changes. A row toggled twice compares equal to its recorded value and is
    ''' not sent; rows never clicked have no entry and are skipped.
    ''' </summary>
    Private Sub UpdateSelections()
        Dim dr As DataGridViewRow
        Try
            statusUpdater.OnProcessStatusUpdate(ResourceStrings.UpdatingSelectionsStatus())
            statusUpdater.MarqueeStyle = True
            For Each dr In ItemsDataGridView.Rows
                If (dictChecked.ContainsKey(dr.Cells(ResourceStrings.IndexColumn()).Value) AndAlso Not (dictChecked(dr.Cells(ResourceStrings.IndexColumn()).Value) = dr.Cells(ResourceStrings.DoesIncludeColumn()).Value)) Then
                    ' Outside error-reimport mode the source cell is passed too; in error-reimport
                    ' mode the source column is hidden and the shorter overload is used.
                    If selectionMode <> ResourceStrings.ErrorReimportMode() Then
                        MySub.GetReimportItem().UpdateItemSelection(Boolean.Parse(dr.Cells(ResourceStrings.DoesIncludeColumn()).Value.ToString()), dr.Cells(ResourceStrings.IndexColumn()).Value.ToString(), dr.Cells(ResourceStrings.DestinationColumn()).Value.ToString(), dr.Cells(ResourceStrings.SourceColumn()).Value.ToString())
                    Else
                        MySub.GetReimportItem().UpdateItemSelection(Boolean.Parse(dr.Cells(ResourceStrings.DoesIncludeColumn()).Value.ToString()), dr.Cells(ResourceStrings.IndexColumn()).Value.ToString(), dr.Cells(ResourceStrings.DestinationColumn()).Value.ToString())
                    End If
                End If
            Next
            ' AcceptChanges makes the updated values the table's unchanged baseline once every
            ' changed row has been sent.
            MySub.GetReimportItem().GetItemsTable().AcceptChanges()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.UpdateSelectionsLogMethod(), ex.Message)
        Finally
            statusUpdater.MarqueeStyle = False
        End Try
    End Sub

    ''' <summary>
    ''' Opens the item details dialog modally with the selection mode, MySub and the given values;
    ''' the call returns only when the dialog closes.
    ''' </summary>
    Private Sub ShowInOpenDialogView(ByVal sourceOrDestinationItemUrl As [String], ByVal lineStatus As String, ByVal destinationURL As String, ByVal layoutLevel As String, ByVal destStatus As String, ByVal itemStatus As String)
        Dim list As New ActivityDialogs.ItemDetailsDialog(selectionMode, MySub, sourceOrDestinationItemUrl, lineStatus, destinationURL, layoutLevel, destStatus, itemStatus)
        list.ShowDialog()
    End Sub

    ''' <summary>
    ''' Stops at the first included row, so the count is never above 1. An empty grid gives False,
    ''' and a cell that Boolean.Parse rejects, or a Nothing value, is logged and also gives False.
    ''' </summary>
    Private Function HasCheckedItems() As Boolean
        Dim HasChecked As Boolean = False
        Dim CountChecks As Integer = 0
        Try
            For Each dr As DataGridViewRow In ItemsDataGridView.Rows
                If (Boolean.Parse(dr.Cells(ResourceStrings.DoesIncludeColumn()).Value.ToString())) Then
                    CountChecks = CountChecks + 1
                    Exit For
                End If
            Next
            HasChecked = CountChecks > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CheckItemsLogMethod(), ex.Message)
        End Try
        Return HasChecked
    End Function

    ''' <summary>
    ''' Mirrors HasCheckedItems for excluded rows, and also sets isAllUnchecked on finding one;
    ''' CellContentClick relies on that flag being set before it clears SelectAll.
    ''' </summary>
    Private Function HasUncheckedItems() As Boolean
        Dim HasUnchecked As Boolean = False
        Dim CountUnChecks As Integer = 0
        Try
            For Each dr As DataGridViewRow In ItemsDataGridView.Rows
                If Not (Boolean.Parse(dr.Cells(ResourceStrings.DoesIncludeColumn()).Value.ToString())) Then
                    CountUnChecks = CountUnChecks + 1
                    isAllUnchecked = True
                    Exit For
                End If
            Next
            HasUnchecked = CountUnChecks > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CheckItemsLogMethod(), ex.Message)
        End Try
        Return HasUnchecked
    End Function

    ''' <summary>
    ''' Generates the status icon shown in the grid.
    ''' </summary>
    ''' <returns>A icon Symbol</returns>
    <DllImport("user32.dll")> _
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Scales the bitmap resource to the system small-icon size with bicubic filtering, turns it
    ''' into an icon handle, and returns a clone of the icon built on that handle so the handle can
    ''' be destroyed before returning.
    ''' </summary>
    Private Function RendernoDataIcon() As Icon
        Dim smallIconSize As Size = SystemInformation.SmallIconSize
        Dim resultIcon As Icon = Nothing
        Using b As New Bitmap(smallIconSize.Width, smallIconSize.Height)
            Using g As Graphics = Graphics.FromImage(b)
                Dim img As Bitmap = My.Resources.ITAGNDA
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(img, New Rectangle(Point.Empty, smallIconSize))
            End Using
            ' GetHicon creates an unmanaged icon handle that nothing frees automatically, hence
            ' the Finally below.
            Dim iconHandle As IntPtr = (b.GetHicon)
            Try
                ' An Icon from FromHandle does not own the handle, so disposing tempIcon leaves it
                ' alive until DestroyIcon runs.
                Using tempIcon As Icon = Icon.FromHandle(iconHandle)
                    resultIcon = CType(tempIcon.Clone(), Icon)
                End Using
            Finally
                Try
                    ' Missing user32 or a missing entry point is caught so the icon is still
                    ' returned.
                    DestroyIcon(iconHandle)
                Catch ex As DllNotFoundException
                    ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
                Catch ex As EntryPointNotFoundException
                End Try
            End Try
        End Using
        Return resultIcon
    End Function

    ''' <summary>
    ''' Binds a single row to given DataGridView inside UI thread.
    ''' </summary>
    ''' <param name="grid">DataGridView control.</param>
    ''' <param name="values">Line values.</param>
    Private Sub BindGridCommon(ByVal grid As DataGridView, ByVal ParamArray values() As Object)
        Try
            Dim row As New DataGridViewRow
            row.CreateCells(grid, values)
            row.Cells(3).Style.NullValue = Nothing
            row.Cells(3).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            grid.Invoke(New AddRowHandler(AddressOf grid.Rows.Add), New Object() {row})
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same as BindGridCommon but with no icon cell styling, for the single message row.
    ''' </summary>
    Private Sub BindGridCommonNoDate(ByVal grid As DataGridView, ByVal ParamArray values() As Object)
        Try
            Dim row As New DataGridViewRow
            row.CreateCells(grid, values)
            grid.Invoke(New AddRowHandler(AddressOf grid.Rows.Add), New Object() {row})
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ClearGridRows(ByVal contentGridView As DataGridView)
        ' Cleared through Invoke so the call works from whichever thread runs the status process.
        contentGridView.Invoke(New ClearRowsAction(AddressOf contentGridView.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Matches DataGridViewRowCollection.Add(DataGridViewRow), which returns the new row's index.
    ''' </summary>
    Private Delegate Function AddRowHandler(ByVal row As DataGridViewRow) As Integer
    ''' <summary>
    ''' Centres the form on the full primary-screen bounds: a 1920 px wide screen and an 800 px form
    ''' give X = 1120 / 2 = 560.
    ''' </summary>
    Private Sub Form_PositionScreen()
        Dim WorkingSpaceWidth, intAvailableHgt, wAvg, hAvg As Integer
        WorkingSpaceWidth = Screen.PrimaryScreen.Bounds.Width
        intAvailableHgt = Screen.PrimaryScreen.Bounds.Height
        wAvg = WorkingSpaceWidth - Me.Width
        hAvg = intAvailableHgt - Me.Height
        ' CType rounds halves to even, so a vertical gap of 479 gives 239.5, and Y becomes 240.
        Me.Location = New Point(CType((wAvg / 2), Integer), CType((hAvg / 2), Integer))
    End Sub

    ''' <summary>
    ''' Adds one column to the given datagridview instance by using the attributes given by 
    ''' the user.
    ''' </summary>
    ''' <param name="columnName">Name of the column.</param>
    ''' <param name="columnHeader">Header for the column.</param>
    ''' <param name="colType">Column type views as header.</param>
    ''' <param name="isVisible">Sets the visibility status of the column.</param>
    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal columnName As String, ByVal columnHeader As String, ByVal colType As ColumnType, Optional ByVal isVisible As Boolean = True)
        ' Check-box columns are fixed at 30 px and not resizable, image columns set ValueIsIcon so
        ' Icon values draw, and text columns take the defaults. Every column has auto-size off,
        ' and it is added through Invoke; the returned index is not used.
        Dim newColumn As New DataGridViewColumn
        If colType = ColumnType.Checked Then
            newColumn.CellTemplate = New DataGridViewCheckBoxCell
            newColumn.DefaultCellStyle.NullValue = Nothing
            newColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            newColumn.Resizable = DataGridViewTriState.False
            newColumn.Width = 30
        ElseIf colType = ColumnType.Image Then
            Dim cell As New DataGridViewImageCell
            cell.ValueIsIcon = True
            newColumn.CellTemplate = cell
            newColumn.DefaultCellStyle.NullValue = Nothing
            newColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            newColumn.Resizable = DataGridViewTriState.False
        Else
            newColumn.CellTemplate = New DataGridViewTextBoxCell
        End If
        newColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        newColumn.Name = columnName
        newColumn.HeaderText = columnHeader
        newColumn.Visible = isVisible
        Dim i As Integer = contentGridView.Invoke(New ColumnAddHandler(AddressOf contentGridView.Columns.Add), New Object() {newColumn})
    End Sub

#End Region

#Region " Public Methods "

#Region " Private delegates "
    Private Delegate Function ColumnAddHandler(ByVal column As DataGridViewColumn) As Integer
    Private Delegate Sub ClearRowsAction()
    Private Delegate Sub GridAction( _
        ByVal contentGridView As DataGridView)
    Private Delegate Sub GridUpdateAction( _
        ByVal contentGridView As DataGridView)
    Private Delegate Sub VoidAction()
    Private Delegate Sub ControlAction( _
          ByVal control As Object)
#End Region

    ''' <summary>
    ''' Imports the items after validation.
    ''' </summary>
    Public Function SaveReimportSelection() As Boolean
        ' Refuses with a message when the table is empty or no row is included. Otherwise it sends
        ' the selections through the status process, then prepares the log folder, flags the
        ' import, resets the report, copies the activity file and saves. Any exception in these
        ' steps shows the failure message and returns False.
        Try
            If (MySub.GetReimportItem().GetItemsTable().Rows.Count = 0) Then
                MessageBox.Show(ResourceStrings.NoItemsToReimportMessage(), ResourceStrings.ReimportCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            Else
                If HasCheckedItems() Then
                    ' The UpdateSelections process name makes the ProcessStart handler send the
                    ' changed rows to the reimport item.
                    statusUpdater.StartProcess(Me, ResourceStrings.UpdateSelectionsProcess(), Nothing)
                Else
                    MessageBox.Show(ResourceStrings.NoItemsSelectedMessage(), ResourceStrings.ReimportCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return False
                End If
            End If
            ' The folder must exist before the activity file is copied into it.
            If Not Directory.Exists(CType(MySub, Contracts.ITaskSettings).GetCurrentLogFolderPath()) Then
                Directory.CreateDirectory(CType(MySub, Contracts.ITaskSettings).GetCurrentLogFolderPath())
            End If
            MySub.SetImportInProgress(True)
            CType(MySub, Contracts.ITaskSettings).ItemReimportInAction(True)
            MySub.GetReimportItem().ResetReport(CType(MySub, Contracts.ITaskSettings).GetCurrentReportFilename())
            ' Error-reimport mode copies the error activity file; the other modes copy the normal
            ' activity file.
            If selectionMode = ResourceStrings.ErrorReimportMode() Then
                Try
                    ' The old copy is deleted first because File.Copy with overwrite False throws
                    ' when the target exists; if the delete fails it is only logged, and the Copy
                    ' that follows then throws into the outer Catch.
                    If IO.File.Exists(CType(MySub, Contracts.ITaskSettings).GetCurrentLogFolderPath() + ResourceStrings.ReimportErrorActivityFile()) Then
                        IO.File.Delete(CType(MySub, Contracts.ITaskSettings).GetCurrentLogFolderPath() + ResourceStrings.ReimportErrorActivityFile())
                    End If
                Catch exErrorCopy As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ReimportFormName(), ResourceStrings.DeleteActivityFileLogMethod(), exErrorCopy.Message)
                End Try
                File.Copy(MySub.ReimportErrorActivityFileName, CType(MySub, Contracts.ITaskSettings).GetCurrentLogFolderPath() + ResourceStrings.ReimportErrorActivityFile(), False)
            Else
                Try
                    If IO.File.Exists(CType(MySub, Contracts.ITaskSettings).GetCurrentLogFolderPath() + ResourceStrings.ReimportActivityFile()) Then
                        IO.File.Delete(CType(MySub, Contracts.ITaskSettings).GetCurrentLogFolderPath() + ResourceStrings.ReimportActivityFile())
                    End If
                Catch exErrorCopy As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ReimportFormName(), ResourceStrings.DeleteActivityFileLogMethod(), exErrorCopy.Message)
                End Try
                File.Copy(MySub.ReimportActivityFileName, CType(MySub, Contracts.ITaskSettings).GetCurrentLogFolderPath() + ResourceStrings.ReimportActivityFile(), False)
            End If
            ' The reimport item's changes are saved before the task settings themselves.
            MySub.GetReimportItem().SaveChanges()
            MySub.Save()
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.ReimportFailedMessage(), ResourceStrings.ReimportFailedCaption())
            Return False
        End Try
        Return True
    End Function

#End Region

#Region " Private Event Methods "

    ''' <summary>
    ''' Shows a hand cursor and a tooltip while the mouse is over a status image.
    ''' </summary>
    ''' <param name="sender">Sender object.</param>
    ''' <param name="e">Event arguments.</param>
    Private Sub BindGridDetailImportForm_CellMouseMove(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles ItemsDataGridView.CellMouseMove
        Try
            ' Row index -1 is the header row, which never gets the hand cursor.
            If e.RowIndex <> -1 Then
                Dim col As DataGridViewColumn = _
                    ItemsDataGridView.Columns(e.ColumnIndex)

                Dim cell As DataGridViewCell = _
                    ItemsDataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)

                ' Only image cells holding an icon get the hand cursor and tooltip; blank icon
                ' cells are treated like any other cell.
                If col.CellType Is GetType(DataGridViewImageCell) AndAlso cell.Value IsNot Nothing Then
                    ' Location is relative to the cell, so it is Empty only exactly at the cell's
                    ' top-left point, which is treated as outside.
                    If Not (e.Location.IsEmpty) Then
                        ItemsDataGridView.Cursor = Cursors.Hand
                        cell.ToolTipText = ResourceStrings.ViewDetailsToolTip()
                    Else
                        ItemsDataGridView.Cursor = Cursors.Default
                        cell.ToolTipText = ""
                    End If
                Else
                    ItemsDataGridView.Cursor = Cursors.Default
                    cell.ToolTipText = ""
                End If
            Else
                ItemsDataGridView.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GridEventsLogSource(), ResourceStrings.CellMouseMoveLogMethod(), ex.Message)
        End Try
    End Sub

    Private Sub BindGridDetailImportForm_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles ItemsDataGridView.CellContentClick
        Try
            Dim col As DataGridViewColumn = _
                ItemsDataGridView.Columns(e.ColumnIndex)

            Dim sDestItemStatus As String
            Dim sDestinationUrl As String
            Dim sItemStatus As String
            Dim sRowIndex As DataGridViewRow = _
                ItemsDataGridView.Rows(e.RowIndex)
            Dim slineid As String
            Dim sItemUrl As String
            Dim sLayoutLevel As String

            ' Check-box clicks record the row's value from before its first change in dictChecked,
            ' then swap the cell between the checked and unchecked text, comparing
            ' case-insensitively.
            If col.CellType Is GetType(DataGridViewCheckBoxCell) Then
                'CHECKBOXCLICKEVENT
                Dim cell As DataGridViewCheckBoxCell = DirectCast(sRowIndex.Cells(ResourceStrings.DoesIncludeColumn()), DataGridViewCheckBoxCell)
                If Not dictChecked.ContainsKey(sRowIndex.Cells(ResourceStrings.IndexColumn()).Value) Then
                    dictChecked.Add(sRowIndex.Cells(ResourceStrings.IndexColumn()).Value, CBool(sRowIndex.Cells(ResourceStrings.DoesIncludeColumn()).Value))
                End If
                If String.Equals(CStr(cell.Value), ResourceStrings.CheckedCellValue(), StringComparison.InvariantCultureIgnoreCase) Then
                    cell.Value = ResourceStrings.UncheckedCellValue()
                Else
                    cell.Value = ResourceStrings.CheckedCellValue()
                End If

                ' HasUncheckedItems sets isAllUnchecked before SelectAll is cleared, so the
                ' CheckedChanged that follows leaves the other rows as they are. If every row is
                ' now included, the box is checked and CheckedChanged finds nothing left to
                ' change.
                SelectAll.Checked = Not HasUncheckedItems()


            ElseIf col.CellType Is GetType(DataGridViewImageCell) Then
                ' Image-cell clicks collect the row's index, source, destination, errors,
                ' completed and position values and pass them to the details dialog.
                slineid = sRowIndex.Cells(ResourceStrings.IndexColumn()).Value.ToString()
                sItemUrl = (sRowIndex.Cells(ResourceStrings.SourceColumn()).Value.ToString())
                sDestinationUrl = (sRowIndex.Cells(ResourceStrings.DestinationColumn()).Value.ToString())
                sItemStatus = (sRowIndex.Cells(ResourceStrings.ErrorsColumn()).Value.ToString())
                sDestItemStatus = (sRowIndex.Cells(ResourceStrings.CompletedColumn()).Value.ToString())
                sLayoutLevel = (sRowIndex.Cells(ResourceStrings.PositionDataColumn()).Value.ToString())
                'DISPLAYSINOPENDIALOG
                ShowInOpenDialogView(slineid, sItemUrl, sDestinationUrl, sDestItemStatus, sItemStatus, sLayoutLevel)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GridEventsLogSource(), ResourceStrings.CellContentClickLogMethod(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checking the box includes every row that is not already checked, recording each one's value
    ''' from before its first change, and clears isAllUnchecked. Clearing the box excludes every row
    ''' only when isAllUnchecked is False, meaning the user cleared it after a select-all; when the
    ''' flag is True the rows stay as they are.
    ''' </summary>
    Private Sub SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAll.CheckedChanged
        Me.Cursor = Cursors.WaitCursor
        Dim dataGridViewRowceola1 As DataGridViewRow
        Dim dataGridViewRowceola2 As DataGridViewRow
        If SelectAll.Checked Then
            For Each dataGridViewRowceola1 In ItemsDataGridView.Rows
                If Not (String.Equals(CStr(dataGridViewRowceola1.Cells(ResourceStrings.DoesIncludeColumn()).Value), ResourceStrings.CheckedCellValue(), StringComparison.InvariantCultureIgnoreCase)) Then
                    If Not dictChecked.ContainsKey(dataGridViewRowceola1.Cells(ResourceStrings.IndexColumn()).Value) Then
                        dictChecked.Add(dataGridViewRowceola1.Cells(ResourceStrings.IndexColumn()).Value, CBool(dataGridViewRowceola1.Cells(ResourceStrings.DoesIncludeColumn()).Value))
                    End If
                    dataGridViewRowceola1.Cells(ResourceStrings.DoesIncludeColumn()).Value = ResourceStrings.CheckedCellValue()
                End If
            Next
            ' Reset so that a later clear made by the user unticks all rows.
            isAllUnchecked = False
        ElseIf Not isAllUnchecked Then
            For Each dataGridViewRowceola2 In ItemsDataGridView.Rows
                If Not String.Equals(CStr(dataGridViewRowceola2.Cells(ResourceStrings.DoesIncludeColumn()).Value), ResourceStrings.UncheckedCellValue(), StringComparison.InvariantCultureIgnoreCase) Then
                    If Not dictChecked.ContainsKey(dataGridViewRowceola2.Cells(ResourceStrings.IndexColumn()).Value) Then
                        dictChecked.Add(dataGridViewRowceola2.Cells(ResourceStrings.IndexColumn()).Value, CBool(dataGridViewRowceola2.Cells(ResourceStrings.DoesIncludeColumn()).Value))
                    End If
                    dataGridViewRowceola2.Cells(ResourceStrings.DoesIncludeColumn()).Value = ResourceStrings.UncheckedCellValue()
                End If
            Next
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' When saving fails the form stays open and focus moves to Cancel; on success,
        ' DialogResult OK closes the form when it is shown modally.
        If Not SaveReimportSelection() Then
            cmdCancel.Focus()
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

#End Region
#Region " Progress Bar "

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles statusUpdater.ProcessStart
        ' Cleared for every process, so a cancel from an earlier run cannot stop a new bind.
        isCanceled = False
        ' Dispatches on the name passed to StartProcess; a name matching no case does nothing.
        Select Case e.ProcessName
            Case ResourceStrings.BindGridProcess()
                BindGridItems()
            Case ResourceStrings.UpdateSelectionsProcess()
                UpdateSelections()
            Case ResourceStrings.ClearGridProcess()
                Try
                    statusUpdater.OnProcessStatusUpdate(ResourceStrings.ClearingGridStatus())
                    ' Marquee style is used because clearing reports no percentage; the Finally
                    ' turns it off even if the clear fails.
                    statusUpdater.MarqueeStyle = True
                    ClearGridRows(ItemsDataGridView)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ProcessStartLogSource(), ResourceStrings.ProcessStartLogMethod(), ResourceStrings.ClearGridProcess(), ex.Message)
                Finally
                    statusUpdater.MarqueeStyle = False
                End Try
        End Select
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles statusUpdater.ProcessCancel
        ' Only BindGridItems reads this flag, after each row it adds.
        isCanceled = True
        e.Cancel = False
    End Sub

#End Region

#Region " Constructors "

    Public Sub New(ByVal srcMySub As App2.TaskSettings2, ByVal _siteUrl As String)
        InitializeComponent()
        ' MySub must be set before the selection mode is read from it and before the Load handler
        ' uses it.
        MySub = srcMySub
        selectionMode = CType(MySub, Contracts.ITaskSettings).GetSelectionMode()
        ' Rendered before the form loads, because BindGridItems passes this icon into the rows.
        noDataIcon = RendernoDataIcon()
        objXmlReaderSettings = New System.Xml.XmlReaderSettings
        objXmlReaderSettings.IgnoreComments = True
        objXmlReaderSettings.IgnoreProcessingInstructions = True
        objXmlReaderSettings.IgnoreWhitespace = True
        siteUrl = _siteUrl
        ' Placed last, so the size set by InitializeComponent is the one used to centre the form.
        Form_PositionScreen()
    End Sub

#End Region

End Class

End Namespace
