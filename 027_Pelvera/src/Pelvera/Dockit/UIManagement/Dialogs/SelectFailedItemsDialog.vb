' Lists the error items recorded for one source index in ContentGridView, and can write edited
' grid values back into the task settings' error table. The constructor only stores its arguments.
' When the form is shown, it fills the path boxes and asks processStatusUpdater to start the
' process named "LoadSelectedErrorItemsToFixOnReimportTable", and the ProcessStart handler
' dispatches that name to the loader. The loader filters the error table by source index, fills
' the grid through Invoke-based helpers and reports progress. It stops early once the
' ProcessCancel handler sets _cancelLoad. PopulateErrorItemsToFixOnReimport and
' HasAnyOneActivityChecked read the grid after it has been filled.
Imports System
Imports Pelvera.Dockit.Importing
Imports Pelvera.DMS
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports System.Data

Namespace Pelvera.Dockit.UIManagement.Dialogs
    Friend Class SelectFailedItemsDialog
        ''' <summary>
        ''' Set by the ProcessCancel handler and checked by the load loop after each added row;
        ''' ProcessStart resets it so an earlier cancel does not cut short a new load.
        ''' </summary>
        Private _cancelLoad As Boolean = False
        ''' <summary>
        ''' Compared with "ReimportLibrariesAndFolders" to choose Source column visibility and which
        ''' key PopulateErrorItemsToFixOnReimport uses to find table rows.
        ''' </summary>
        Private _taskType As String = ""
        Private _activityErrorsPath As String = ""
        Private _includeAllErrorActivity As Boolean = False
        Private _taskSettings As TaskSettings = Nothing
        Private _sourceIndexToView As String = String.Empty
        Private _sourcePath As String = String.Empty
        Private _destinationPath As String = String.Empty
        ''' <summary>
        ''' The three count strings are only joined into the summary label text, so they are shown
        ''' exactly as passed.
        ''' </summary>
        Private _completed As String = String.Empty
        Private _errors As String = String.Empty
        Private _unCompleted As String = String.Empty

        Public Sub New(ByVal taskType As String, ByVal settings As TaskSettings, ByVal sourceIndexToView As String, ByVal sourcePath As String, ByVal destinationPath As String, ByVal completed As String, ByVal errors As String, ByVal uncompleted As String)

            InitializeComponent()
            _taskType = taskType
            _taskSettings = settings
            ' Reads from settings at once, so a Nothing settings argument throws
            ' NullReferenceException here, during construction.
            _activityErrorsPath = _taskSettings.ReimportActivityFileName
            Me._sourceIndexToView = sourceIndexToView
            Me._sourcePath = sourcePath
            Me._destinationPath = destinationPath
            Me._completed = completed
            Me._errors = errors
            Me._unCompleted = uncompleted

        End Sub

        Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()

        End Sub

        Private Sub SelectFailedItemsDialog_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

            txtSource.Text = _sourcePath
            txtDestination.Text = _destinationPath
            ' The process name must match the Case in processStatusUpdater_ProcessStart, or
            ' nothing is loaded.
            processStatusUpdater.StartProcess(Me, "LoadSelectedErrorItemsToFixOnReimportTable", Nothing)

        End Sub

        Private Sub LoadSelectedErrorItemsToFixOnReimportTable()

            Dim dtErrorList As System.Data.DataTable
            Try
                dtErrorList = _taskSettings.ErrorReimportItems.ErrorItemsToFixOnReimportTable
                ' Single quotes are doubled so the value stays one literal in the Select
                ' expression: index a'b becomes SourceIndex ='a''b'.
                Dim datarowSelectd As DataRow() = dtErrorList.[Select]("SourceIndex ='" & Replace(_sourceIndexToView, "'", "''") & "'")
                If datarowSelectd IsNot Nothing Then
                    If datarowSelectd.Length > 0 Then
                        ' With 3 matching rows and counts "10", "3", "2", this reads "3 items out
                        ' of 10 completed & 3 errors  &  2 uncompleted."
                        ErrorItemsCountLabel.Text = datarowSelectd.Length & " items out of " & _completed & " completed" & " & " & _errors & " errors" + "  &  " & _unCompleted + " uncompleted."
                    Else
                        ErrorItemsCountLabel.Text = "There is no Error object."
                    End If
                End If

                ' Window redraw stays locked while the grid is cleared and refilled, and the
                ' Finally block unlocks it with IntPtr.Zero even when an exception is thrown.
                GridView.LockWindowUpdate(ContentGridView.Handle)
                ClearRows(ContentGridView)
                ' Clearing, resizing and each row addition go through Control.Invoke so they run
                ' on the thread that owns the grid.
                ContentGridView.Invoke(New GridViewMethodCallBack(AddressOf ResizeGridView), ContentGridView)
                ' Cancel is enabled only after the grid is prepared; ProcessStart turned it off.
                processStatusUpdater.CanCancel = True
                Dim itemCounter As Integer = 0
                Dim totalItemCount As Integer = datarowSelectd.Length
                Dim SharePointDistinationList As String = String.Empty
                Dim sharePointItemType As String = String.Empty
                Dim sharePointItemID As String = String.Empty
                Dim sharePointVersionID As String = String.Empty
                Dim reason As String = String.Empty
                Dim statusValue As String = String.Empty


                If totalItemCount > 0 Then
                    For Each dRow As DataRow In datarowSelectd
                        sharePointItemType = IIf(dRow("SharePointItemType") Is System.DBNull.Value, "", dRow("SharePointItemType"))
                        sharePointItemID = IIf(dRow("Destination") Is System.DBNull.Value, "", dRow("Destination"))
                        SharePointDistinationList = IIf(dRow("SharePointDistinationList") Is System.DBNull.Value, "", dRow("SharePointDistinationList"))

                        ' A missing Version defaults to "0.1", while every other missing field
                        ' becomes an empty string.
                        sharePointVersionID = IIf(dRow("Version") Is System.DBNull.Value, "0.1", dRow("Version"))
                        reason = IIf(dRow("Remarks") Is System.DBNull.Value, "", dRow("Remarks"))
                        statusValue = IIf(dRow("Status") Is System.DBNull.Value, "", dRow("Status"))

                        ' This depends only on _taskType, so the same visibility is set again for
                        ' every row.
                        If _taskType = "ReimportLibrariesAndFolders" Then
                            ContentGridView.Columns("Source").Visible = False
                        Else
                            ContentGridView.Columns("Source").Visible = True
                        End If

                        ' Values fill the grid's columns in order, so this order must match the
                        ' column layout.
                        AddRow(ContentGridView, New Object() {SharePointDistinationList, sharePointItemType, sharePointItemID, sharePointVersionID, reason, statusValue})
                        itemCounter += 1
                        ' Percent is the rows added so far over the total. For 3 rows, 1/3 gives
                        ' 33.33 and CInt gives 33, and 2/3 gives 66.67 and CInt gives 67.
                        processStatusUpdater.OnProcessStatusUpdate("Populating selected error items", CInt(((itemCounter / CDbl(totalItemCount)) * 100)))
                        If _cancelLoad Then
                            Exit For
                        End If
                    Next
                Else
                    ' With no matching rows, a single placeholder row of three values is added
                    ' instead.
                    AddRow(ContentGridView, New Object() {False, "There is no any one error object to fix", "N/A"}, False)
                End If
                ' Reports 100 after a full load, an early cancel or an empty result.
                processStatusUpdater.OnProcessStatusUpdate("Populating selected error items", 100)
            Catch ex As Exception
                ' Only the message is logged; the grid keeps whatever rows were added before the
                ' failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectFailedItemsDialog", "LoadSelectedErrorItemsToFixOnReimportTable", ex.Message)
            Finally
                GridView.LockWindowUpdate(IntPtr.Zero)
                If dtErrorList IsNot Nothing Then
                    dtErrorList.Dispose()
                    dtErrorList = Nothing
                End If
            End Try
        End Sub

        Private Sub PopulateErrorItemsToFixOnReimport()
            Dim fixerrorType As String = String.Empty
            Dim sourceIndex As String = String.Empty
            Dim sharePointDestList As String = String.Empty

            Try
                ' Sorts by the first column, descending, before walking the rows.
                ContentGridView.Sort(ContentGridView.Columns(0), System.ComponentModel.ListSortDirection.Descending)
                If _taskType = "ReimportLibrariesAndFolders" Then
                    For Each row As DataGridViewRow In ContentGridView.Rows
                        sharePointDestList = row.Cells("Destination").Value.ToString()
                        ' For library and folder tasks, the table row is found by the destination
                        ' value alone. Rows.Find needs the table's primary key to match the number
                        ' and order of the values given.
                        Dim dr As DataRow = _taskSettings.ErrorReimportItems.ErrorItemsToFixOnReimportTable.Rows.Find(New Object() {sharePointDestList})

                        If dr IsNot Nothing Then
                            ' Boolean.Parse throws unless the cell text is True or False
                            ' (case-insensitive). The Catch then logs it, and any later rows are
                            ' not written back.
                            dr("FixErrorItem") = Boolean.Parse(row.Cells("FixErrorItem").Value.ToString())
                            dr("SourceIndex") = row.Cells("SourceIndex").Value.ToString()
                            dr("Destination") = row.Cells("Destination").Value.ToString()
                            dr("Version") = row.Cells("Version").Value.ToString()
                            dr("SharePointItemID") = row.Cells("SharePointItemID").Value.ToString()
                            ' AcceptChanges commits these edits, so the row is left Unchanged
                            ' rather than Modified.
                            dr.AcceptChanges()
                        End If
                    Next
                    Exit Sub
                End If
                For Each row As DataGridViewRow In ContentGridView.Rows
                    sourceIndex = row.Cells("SourceIndex").Value.ToString()
                    fixerrorType = row.Cells("Source").Value.ToString()
                    sharePointDestList = row.Cells("Destination").Value.ToString()
                    ' For other task types, the lookup key is the pair of the SourceIndex cell and
                    ' the Source cell, in that order.
                    Dim dr As DataRow = _taskSettings.ErrorReimportItems.ErrorItemsToFixOnReimportTable.Rows.Find(New Object() {sourceIndex, fixerrorType})


                    If dr IsNot Nothing Then
                        dr("FixErrorItem") = Boolean.Parse(row.Cells("FixErrorItem").Value.ToString())
                        dr("SourceIndex") = row.Cells("SourceIndex").Value.ToString()
                        dr("SharePointItemType") = row.Cells("Source").Value.ToString()
                        dr("Destination") = row.Cells("Destination").Value.ToString()
                        dr("Version") = row.Cells("Version").Value.ToString()
                        dr("SharePointItemID") = row.Cells("SharePointItemID").Value.ToString()
                        dr.AcceptChanges()
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectFailedItemsDialog", "PopulateErrorItemsToFixOnReimport", ex.Message)
            End Try
        End Sub

        Private Function HasAnyOneActivityChecked() As Boolean
            Dim hasChecked As Boolean = False
            Dim countValue As Integer = 0
            Try
                ' The descending sort puts rows with a larger first-column value first before the
                ' single row below is read.
                ContentGridView.Sort(ContentGridView.Columns(0), System.ComponentModel.ListSortDirection.Descending)
                For Each dataRow As DataGridViewRow In ContentGridView.Rows
                    Dim fixFlag As Boolean = Boolean.Parse(dataRow.Cells("FixErrorItem").Value.ToString())
                    If fixFlag Then
                        countValue += 1
                    Else
                        Exit For
                    End If
                    ' Both branches leave the loop after the first row. The result is True only
                    ' when the first row after sorting has FixErrorItem parsing as True, and an
                    ' empty grid gives False.
                    Exit For
                Next
                hasChecked = countValue > 0
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectFailedItemsDialog", "HasAnyOneActivityChecked", ex.Message)
            End Try
            Return hasChecked
        End Function

        ''' <summary>
        ''' WithEvents lets the Handles clauses below receive its ProcessStart and ProcessCancel
        ''' events.
        ''' </summary>
        Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.FilteringOfImportTasks)
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, _
                                                      ByVal e As Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

            _cancelLoad = False
            processStatusUpdater.CanCancel = False

            Select Case (e.ProcessName)
                Case "LoadSelectedErrorItemsToFixOnReimportTable"
                    LoadSelectedErrorItemsToFixOnReimportTable()
            End Select
        End Sub

        Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
            _cancelLoad = True
            ' Sets only the flag. The load loop sees it after its next added row and stops there.
            e.Cancel = False
        End Sub

        Private processCount, processIndex As Integer

        Private Sub AddRow(ByVal targetGridView As DataGridView, ByVal values() As Object, Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
            Dim row As New DataGridViewRow()
            ' CreateCells builds cells for the grid's current columns and fills them from values
            ' in order.
            row.CreateCells(targetGridView, values)
            If boldFont Then
                row.DefaultCellStyle.Font = New Font(targetGridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            row.DefaultCellStyle.Alignment = alignment
            ' Rows.Add is called on the grid's owning thread; the returned row index is not used.
            targetGridView.Invoke(New AddGridViewRowCallBack(AddressOf targetGridView.Rows.Add), row)
        End Sub

        Private Sub ClearRows(ByVal targetGridView As DataGridView)
            targetGridView.Invoke(New ClearGridCallBack(AddressOf targetGridView.Rows.Clear))
        End Sub

        Private Sub ResizeGridView(ByVal targetGridView As DataGridView)
            ' Switching to Fill and then back to None leaves the columns at the filled widths but
            ' no longer auto-sized.
            targetGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            targetGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            ' Column 0 is 101 wide while the shared resize runs and is then set to 20, so it
            ' always ends at 20.
            targetGridView.Columns(0).Width = 101
            Pelvera.DMS.GridView.ResizeGridView(targetGridView)
            targetGridView.Columns(0).Width = 20
        End Sub

        ''' <summary>
        ''' Each delegate matches the signature of the grid member it wraps:
        ''' Rows.Add(DataGridViewRow), Columns.Add(name, caption) and Rows.Clear.
        ''' </summary>
        Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
        Private Delegate Function AddGridViewColumnCallBack(ByVal name As String, ByVal caption As String) As Integer
        Private Delegate Sub ClearGridCallBack()
        Private Delegate Sub GeneralMethodCallBack()
        Private Delegate Sub GridViewMethodCallBack(ByVal targetGridView As DataGridView)

        Private Sub AddColumn(ByVal targetGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As Type)
            ' The column is added on the grid's thread, and the index it returns is used to set
            ' the column's ValueType.
            Dim index As Integer = CInt(targetGridView.Invoke(New AddGridViewColumnCallBack(AddressOf targetGridView.Columns.Add), name, caption))
            targetGridView.Columns(index).ValueType = type
        End Sub

        Private Sub PopulateItems(Optional ByVal include As Boolean = True)
            For Each row As DataGridViewRow In ContentGridView.Rows
                ' SetValues with one value sets only the row's first cell, to include.
                row.SetValues(include)
            Next
        End Sub
    End Class
End Namespace
