' Supports the migration form's list of items to import: it totals file sizes, binds the import
' tracking table to the grid, reacts to grid clicks and painting, and shows the form's message
' boxes. SumItemSizes refreshes each row through UpdateItemRow, adds up the byte cells into
' remainingSpace and then refreshes the total label. Rows recounted by RowMigrationWorker write
' new sizes back to the grid and record an App2.ItemUpdate in the form's updateMap. ColumnSorter
' keeps its last column and direction in shared fields, so each new sorter built for the same
' column flips the order.
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.TextProcessing

Imports Pelvera.DocKIT.AllList.Updating

Namespace ActivityDialogs
Partial Public Class MigrationForm
    Inherits System.Windows.Forms.Form
    Implements App2.IProcessHost, MappingWizard.ILocalizable

#Region "Functions"

    ''' <summary>
    ''' Gets the size of the folder.
    ''' </summary>
    ''' <param name="FolderPath">The file path.</param>
    ''' <param name="fileSearchOption">The search option.</param>
    Private Function GetSizeText(ByVal FolderPath As String, Optional ByVal fileSearchOption As System.IO.SearchOption = System.IO.SearchOption.AllDirectories) As String
        ' The status is reported before any disk access, so the caller sees progress even when the
        ' path turns out to be missing.
        processStatusUpdater.OnProcessStatusUpdate(strProcessingDocument)

        Dim FileLength As Long = 0

        ' A directory is checked before a file, so a directory's total wins. A path that is
        ' neither returns "0".
        If (Directory.Exists(FolderPath)) Then
            Dim DirectoryInfo As DirectoryInfo = New DirectoryInfo(FolderPath)

            ' Sums every file matched by "*.*" under the chosen search option. The default
            ' AllDirectories includes nested folders.
            Dim FilesInfo As FileInfo() = DirectoryInfo.GetFiles("*.*", fileSearchOption)
            For Each TempFileInfo As FileInfo In FilesInfo
                FileLength += TempFileInfo.Length
            Next
        ElseIf (System.IO.File.Exists(FolderPath)) Then
            FileLength = New FileInfo(FolderPath).Length
        End If

        Return FileLength.ToString()
    End Function

    ''' <summary>
    ''' Sum the filesize.
    ''' </summary>
    Private Sub SumItemSizes()

        Dim RowCountBeforePopulate As Integer = 0
        Dim TotalRowsCount As Integer = 0
        Dim TotalSizeBytes As Long = 0

        Try
            ' The row count is read once and used as the divisor for the progress percentage.
            TotalRowsCount = ItemsToImportGrid.Rows.Count
            For Each objectRow As DataGridViewRow In ItemsToImportGrid.Rows
                Try

                    ' Each row is refreshed before its size is read. A failure here leaves the
                    ' row's current values in place, and the loop still counts it.
                    UpdateItemRow(objectRow, False, False)
                Catch ex As Exception
                    'unknow continue
                End Try

                Try
                    If objectRow.Cells(FileSizeColumns.ItemSizeBytes).Value IsNot Nothing Then

                        ' An empty byte cell is replaced by New0Bytes before parsing. The parsed
                        ' Double is added to the Long total, and a cell that fails to parse skips
                        ' both the total and the progress step for that row.
                        TotalSizeBytes += Double.Parse(IIf(objectRow.Cells(FileSizeColumns.ItemSizeBytes).Value = "", New0Bytes, objectRow.Cells(FileSizeColumns.ItemSizeBytes).Value))
                    End If


                    RowCountBeforePopulate += 1

                    ' Progress is a percentage of the rows counted so far. For example, 3 of 12
                    ' rows gives 3 / 12 * 100 = 25.
                    processStatusUpdater.OnProcessStatusUpdate(strProcessingDocument, RowCountBeforePopulate / TotalRowsCount * 100)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        Finally

            ' This runs even when the loop throws part way, so remainingSpace holds whatever total
            ' was reached and the label is always refreshed.
            remainingSpace = TotalSizeBytes

            UpdateTotalSizeLabel2()
        End Try

    End Sub

    Private Sub OnStartButtonClick(ByVal sender As Object,
                                   ByVal e As EventArgs)

        ' The Start button only launches the ClickForViewCapabilitiesMessage process through the
        ' status updater, with no arguments.
        processStatusUpdater.StartProcess(Me, ClickForViewCapabilitiesMessage, Nothing)
    End Sub

    Private Sub OnItemRowPrePaint(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)
        Dim itemCell = e.Row.Cells(ItemTypeColumn)

        ' Centres content 25 pixels tall in the row. A 45-pixel row gives (45 - 25) / 2 = 10
        ' pixels above and below, and the CType conversion rounds any half pixel.
        Dim VPad = CType(((e.Row.Height - 25) / 2), Int32)

        itemCell.Style.Padding = New Padding(15, VPad, 15, VPad)
    End Sub

    Private Sub OnItemsGridCellClick2(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)

        Try
            ' A click on the row header gives a column index of -1, which throws here and is
            ' written to the log.
            Dim clickedColumn = ItemsToImportGrid.Columns(e.ColumnIndex)
            If (TypeOf clickedColumn Is DataGridViewLinkColumn) Then
                ' Only link columns start the credentials process. It receives the first selected
                ' row and two True flags, and an empty selection throws into the catch below.
                processStatusUpdater.StartProcess(
                    Me,
                    View_Destination_Credentials_Process,
                    New Object() {ItemsToImportGrid.SelectedRows(0), True, True})

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                CriticalLog,
                FailedAddItemsMessageLog,
                ex.Message)
        End Try


    End Sub

#End Region

#Region "Sub"

    Private Sub ReloadItemsView()
        RefreshDestinationTree()
    End Sub

    Private Sub BindItemsGrid()
        ' Clearing the source first makes the grid rebind even when GetImportTracking returns the
        ' same table object.
        ItemsToImportGrid.DataSource = Nothing
        ItemsToImportGrid.DataSource = ImportData.GetInstance().GetImportTracking()
        ' Scrolls so the last row is visible, which keeps newly added items in view.
        ItemsToImportGrid.FirstDisplayedScrollingRowIndex = ItemsToImportGrid.RowCount - 1
    End Sub

    ''' <summary>
    ''' Updates the total size.
    ''' </summary>
    Private Sub UpdateTotalSizeLabel()
        ' A zero total shows the ZeroBytes text instead of passing 0 to FormatSize. Either way the
        ' item count comes from the grid's RowCount.
        If (Not remainingSpace.Equals(0L)) Then
            TotalSizeToMigrateLabel.Text = String.Format(TotalNumberAndSizeOfSourceItemsLabelText,
                                                         ItemsToImportGrid.RowCount.ToString(numberformat),
                                                         FileSystemUtilities.FileUtilities.FormatSize(remainingSpace))
        Else
            TotalSizeToMigrateLabel.Text = String.Format(TotalNumberAndSizeOfSourceItemsLabelText,
                                                         ItemsToImportGrid.RowCount.ToString(numberformat),
                                                         ZeroBytes)
        End If
        ' Update repaints the label at once instead of waiting for the next paint message, so the
        ' new total shows during long work.
        TotalSizeToMigrateLabel.Update()
    End Sub

    ''' <summary>
    ''' Each of these three predicates is true only for entries whose Boolean value is True.
    ''' </summary>
    Private Shared Function IsFlaggedEntry(ByVal entry As KeyValuePair(Of String, Boolean)) As Boolean
        Return entry.Value.Equals(True)
    End Function

    Private Shared Function IsMarkedEntry(ByVal entry As KeyValuePair(Of String, Boolean)) As Boolean
        Return entry.Value.Equals(True)
    End Function

    Private Shared Function IsEnabledEntry(ByVal entry As KeyValuePair(Of String, Boolean)) As Boolean
        Return entry.Value.Equals(True)
    End Function

    Private Function ShowUpdaterWarning() As DialogResult
        ' Passing the updater's UI as owner keeps the warning in front of the progress window.
        Return MessageBox.Show(processStatusUpdater.UpdaterUI, MigrationWarningMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Function

    Private Function ShowInfoMessage() As DialogResult
        Return MessageBox.Show(MigrationInfoMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Function

    Private Function ShowCompletionMessage() As DialogResult
        Return MessageBox.Show(MigrationCompletedMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Function

    Private Sub ClearItemsGrid()
        ItemsToImportGrid.DataSource = Nothing
    End Sub

#End Region

    Private Sub LoadItemIcons()
        Dim dataRow As DataRow
        ' Writes an icon bitmap into each tracking row, chosen from the row's item type text. A
        ' failing row is logged and the loop moves on to the next row.
        For Each dataRow In ImportData.GetInstance().GetImportTracking().Rows
            Try
                dataRow(IconColumnName) = GetFileIcon(CType(dataRow(ItemTypeColumnName), String)).ToBitmap()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PopulateTableData, PopulateTableDataIconError, ex.Message)
            End Try
        Next
    End Sub

#Region "Class"

    ''' <summary>
    '''   <para>Provides methods and properties used to compare two objects.</para>
    ''' </summary>
    Friend Class ColumnSorter : Implements IComparer

        ''' <summary>
        ''' These fields are Shared, so every sorter instance reads and changes the same column and
        ''' direction.
        ''' </summary>
        Private Shared lastSortColumn As Integer = (-1)
        Private Shared lastAscending As Boolean = True

        Private columnIndex As Integer

        Private sortType As String


        ''' <summary>
        '''   <para>Creates a new instance of <see cref="T:ActivityDialogs.MigrationForm.ColumnSorter" />.</para>
        ''' </summary>
        Public Sub New()
            columnIndex = 0
            ' The parameterless constructor compares column 0 as strings and leaves the shared
            ' direction unchanged.
            sortType = strDataTypeString
        End Sub

        ''' <summary>
        '''   <para>Create a new instance of <see cref="T:ActivityDialogs.MigrationForm.ColumnSorter" /> to specific column, specified data type.</para>
        ''' </summary>
        ''' <param name="column">Index of listview column</param>
        ''' <param name="dataType">Type of data compare</param>
        Public Sub New(ByVal column As Integer,
                       ByVal dataType As String)
            columnIndex = column
            sortType = dataType

            ' Building a sorter for the column sorted last time reverses the direction, and any
            ' other column restarts ascending. For example, two clicks on column 2 sort ascending
            ' and then descending.
            If lastSortColumn = columnIndex Then
                lastAscending = Not lastAscending
            Else
                lastAscending = True
            End If

            lastSortColumn = columnIndex
        End Sub

        ''' <summary>
        '''   <para>Compares two objects and returns a value indicating whether one is less than, equal to, or greater than the other.</para>
        ''' </summary>
        ''' <param name="x">The first object to compare. </param>
        ''' <param name="y">The second object to compare. </param>
        ''' <returns>A signed integer that indicates the relative values of x and y, as shown in the following table.Less than zero x is less than y.Zero x equals y.Greater than zero x is greater than y. </returns>
        Public Function Compare(ByVal x As Object,
                                ByVal y As Object) As Integer Implements IComparer.Compare

            Dim return_value As Integer = 0

            ' Get the items.
            Dim item_x As ListViewItem = DirectCast(x, ListViewItem)
            Dim item_y As ListViewItem = DirectCast(y, ListViewItem)

            ' Get the sub-item values.
            Dim subitem_x As ListViewItem.ListViewSubItem = Nothing
            ' A missing sub-item leaves the value as Nothing instead of throwing, so short rows
            ' can still be compared.
            If (columnIndex < item_x.SubItems.Count) Then
                subitem_x = item_x.SubItems(columnIndex)
            End If
            Dim subitem_y As ListViewItem.ListViewSubItem = Nothing
            If (columnIndex < item_y.SubItems.Count) Then
                subitem_y = item_y.SubItems(columnIndex)
            End If

            ' Get the values.
            Dim x_val As String = Nothing
            If (subitem_x IsNot Nothing) Then
                x_val = subitem_x.Text
            End If
            Dim y_val As String = Nothing
            If (subitem_y IsNot Nothing) Then
                y_val = subitem_y.Text
            End If


            Select Case sortType
                Case strDataTypeDate
                    Try
                        ' A Nothing value throws ArgumentNullException and unparsable text throws
                        ' FormatException. Both make the pair compare as equal.
                        Dim date1 As Date = Date.Parse(x_val)
                        Dim date2 As Date = Date.Parse(y_val)

                        return_value = Date.Compare(date1, date2)
                    Catch ex As ArgumentNullException
                        return_value = 0
                    Catch ex As FormatException
                        return_value = 0
                    End Try
                Case strDataTypeSize
                    ' The size unit texts are removed first so that only the number is parsed. A
                    ' missing value becomes "" and then fails to parse.
                    x_val = If(x_val, "").Replace(FileSizeOfItems, "").Replace(FileSizeOfSubItems, "")
                    y_val = If(y_val, "").Replace(FileSizeOfItems, "").Replace(FileSizeOfSubItems, "")

                    Dim intX As Double
                    Dim intY As Double

                    ' And, not AndAlso, so both parses run. If either one fails, the pair is
                    ' treated as equal.
                    If (Double.TryParse(x_val, NumberStyles.Any, CultureInfo.CurrentCulture, intX) And
                        Double.TryParse(y_val, NumberStyles.Any, CultureInfo.CurrentCulture, intY)) Then

                        ' CompareTo orders the sizes exactly, however close they are.
                        return_value = intX.CompareTo(intY)
                    Else

                        return_value = 0

                    End If

                Case Else

                    Dim numberX As Double
                    Dim numberY As Double

                    If (Double.TryParse(x_val, NumberStyles.Any, CultureInfo.CurrentCulture, numberX) And
                        Double.TryParse(y_val, NumberStyles.Any, CultureInfo.CurrentCulture, numberY)) Then

                        ' The difference is rounded before taking its sign, so values less than
                        ' half apart compare as equal. For example, 3.2 against 3.0 gives a
                        ' difference of 0.2, which rounds to 0.
                        return_value = Math.Sign(Math.Round(numberX - numberY))
                    Else

                        ' Text that is not numeric falls back to a culture-aware string
                        ' comparison, in which Nothing sorts before any text.
                        return_value = String.Compare(x_val, y_val)
                    End If

            End Select

            ' The direction is applied last, so every case of the Select is flipped the same way
            ' when descending.
            If (lastAscending) Then
                Return return_value
            Else
                Return -return_value
            End If
        End Function

    End Class

    ''' <summary>
    ''' Holds a tree node and its form so that the message can be shown later. Both fields must be
    ''' set before either method is called.
    ''' </summary>
    Friend Class NodeContext

        Public Node As TreeNode

        Public OwnerForm As MigrationForm

        Public Function ShowTagWarning() As DialogResult
            ' The node's Tag is inserted into the format text. Both methods show the same warning
            ' text and icon.
            Return MessageBox.Show(String.Format(NodeTagWarningMessage, Node.Tag), OwnerForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Function

        Public Function ShowTagNotice() As DialogResult
            Return MessageBox.Show(String.Format(NodeTagWarningMessage, Node.Tag), OwnerForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Function

    End Class

    Friend Class ConcatMessageDialog

        Public Detail As Object

        Public OwnerForm As MigrationForm

        Public Function ShowConcatDialog() As DialogResult
            ' Detail is appended to ProcessFailedMessage through ToString, so it must not be
            ' Nothing. The box is owned by the updater's UI.
            Return MessageBox.Show(OwnerForm.processStatusUpdater.UpdaterUI, ProcessFailedMessage & Detail.ToString(), OwnerForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Function

    End Class

    Friend Class ErrorReporter

        Public ReportedException As Exception

        Public OwnerForm As MigrationForm

        Public Function ShowExceptionMessage() As DialogResult
            ' Only the exception's Message is shown, after ProcessErrorMessage, with an
            ' information icon.
            Return MessageBox.Show(OwnerForm.processStatusUpdater.UpdaterUI, ProcessErrorMessage & ReportedException.Message, OwnerForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Function

    End Class

    Friend Class RowMigrationWorker

        Public Row As DataGridViewRow

        Public OwnerForm As MigrationForm

        ''' <summary>
        ''' Recounts one grid row and writes the counts, size and summary back to it, then records
        ''' the same figures in the owner's updateMap. Row and OwnerForm must be set first.
        ''' </summary>
        Public Sub ProcessRow()
            Dim totalSize As Long
            Dim fileCount As Integer = 0
            Dim folderCount As Integer = 0
            totalSize = 0
            Dim itemKey As App2.ItemKey
            Dim newSize As String
            ' The previous byte text is saved before it is overwritten, so UpdateRemainingSpace
            ' can be given both the old and the new value.
            Dim oldSize As String = CStr(Row.Cells(FileSizeColumns.ItemSizeBytes).Value)
            newSize = New0Bytes
            ' Cell 2 holds the source path and the destination column holds the target. The counts
            ' and total come back through the ByRef variables set to zero above.
            OwnerForm.CountImportItems(Row.Cells(2).Value.ToString(), CStr(Row.Cells(DestinationColumn).Value), fileCount, folderCount, totalSize)
            Row.Cells(FileSizeColumns.ItemSizeBytes).Value = totalSize.ToString()
            Row.Cells(FileCountColumn).Value = fileCount.ToString(numberformat)
            Row.Cells(FolderCountColumn).Value = folderCount.ToString(numberformat)
            ' The new size is read back from the cell so that it is the same text that was just
            ' stored.
            newSize = CStr(Row.Cells(FileSizeColumns.ItemSizeBytes).Value)
            OwnerForm.UpdateRemainingSpace(oldSize, newSize)
            Row.Cells(ItemSummaryColumn).Value = String.Format(ItemSummaryFormat, Row.Cells(FileCountColumn).Value, Row.Cells(FolderCountColumn).Value, OwnerForm.FormatFileSize(CStr(Row.Cells(FileSizeColumns.ItemSizeBytes).Value)))
            itemKey = New App2.ItemKey()
            ' The key is built from cells 2 and 3, so it matches the paths used for the count
            ' above.
            itemKey.SetSource(Row.Cells(2).Value.ToString())
            itemKey.SetDestination(Row.Cells(3).Value.ToString())
            Dim itemUpdate As App2.ItemUpdate = New App2.ItemUpdate()
            itemUpdate.SetFileCount(fileCount)
            itemUpdate.SetFolderCount(folderCount)
            itemUpdate.SetTotalSize(totalSize)
            itemUpdate.SetSummary(CStr(Row.Cells(ItemSummaryColumn).Value))
            ' Any earlier entry for the key is removed and replaced, so processing the same row
            ' again keeps only the latest figures. Whether a new key matches an existing one
            ' depends on ItemKey's equality.
            If Not OwnerForm.updateMap.ContainsKey(itemKey) Then
                OwnerForm.updateMap.Add(itemKey, itemUpdate)
            Else
                OwnerForm.updateMap.Remove(itemKey)
                OwnerForm.updateMap.Add(itemKey, itemUpdate)
            End If
        End Sub

    End Class

#End Region
End Class


End Namespace
