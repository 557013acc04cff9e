' Exports the activity log from an OLE DB source at ActivityLogPath into spreadsheet sheets
' through OpenXmlManager.Write, and handles the option and view-selector events that refresh or
' re-arrange the grids. Both export methods first run a count query and then stream rows through
' one open data reader. Rows are gathered into a DataTable in chunks of at most 65535 rows, and
' each chunk becomes its own sheet whose first row repeats the column captions. TaskType, compared
' against AddWorkflowOp and SchemeNameOp, decides which columns are built, filled and shown.
' Progress goes to ProgressNotifier one chunk at a time, and export failures are logged through
' ErrorLog and shown in a message box on ProgressNotifier.UpdaterUI rather than thrown.
Imports System.Text
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Data
Imports TaskWizard


Namespace MappingWizard
Partial Public Class ActivityLogExporter
    Inherits Contracts.ProcessTaskBase

#Region "Private Event"

    ''' <summary>
    ''' Passes the inverse of SummaryCheck and a fixed True to LoadGrid. The checked state of the
    ''' option that raised the event is never read, so this handler and OnSecondOptionChanged reload
    ''' the grid the same way.
    ''' </summary>
    Private Sub OnFirstOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadGrid(Not SummaryCheck.Checked, True)
    End Sub
    Private Sub OnSecondOptionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadGrid(Not SummaryCheck.Checked, True)
    End Sub

    ''' <summary>
    ''' Sends all four include checkbox states to EnableIncludeOptions together, so changing any one
    ''' of them re-applies the whole set.
    ''' </summary>
    Private Sub OnIncludeOptionsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EnableIncludeOptions(IncludeHeadersCheck.Checked, IncludeDatesCheck.Checked, IncludeStatusCheck.Checked, IncludeErrorsCheck.Checked)
    End Sub

    ''' <summary>
    ''' Unlike the first and second option handlers, this reads FirstOptionCheck and
    ''' SecondOptionCheck directly and ignores SummaryCheck.
    ''' </summary>
    Private Sub OnFilterOptionsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LoadGrid(FirstOptionCheck.Checked, SecondOptionCheck.Checked)
    End Sub

#End Region

#Region "Private Method"

    ''' <summary>
    ''' Writes the full activity log, including the Result and ItemId columns, to activityFilePath.
    ''' The scalar count, not the end of the reader, decides how many chunks and sheets are made. It
    ''' has three handler levels. The outer level catches connection and query failures, the middle
    ''' level catches column setup and sheet writes, and a per-chunk level catches row reads. After
    ''' a per-chunk error the next chunk still runs.
    ''' </summary>
    Private Sub ExportActivityLog(ByVal activityFilePath As String)
        Dim oleDBConnection As System.Data.OleDb.OleDbConnection = Nothing
        Dim stringBuilder As System.Text.StringBuilder = Nothing
        Dim oleDBDataReader As System.Data.OleDb.OleDbDataReader = Nothing
        Dim oleDBCommand As System.Data.OleDb.OleDbCommand = Nothing
        Dim oleDBCommandCnt As System.Data.OleDb.OleDbCommand = Nothing
        Dim totlItemsCnt As Int64
        Dim totalItems As Integer
        Dim sheetName As String = Nothing
        Dim dataTable As New DataTable()

        Try
            'Updating Process
            ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.ListItemsRetrieved(), 0)

            ' The connection string is SharedString, then ActivityLogPath joined to the table
            ' name, then DataSource, in that order.
            stringBuilder = New System.Text.StringBuilder(ResourceStrings.SharedString())
            stringBuilder.Append(ActivityLogPath & ResourceStrings.ActivityLogTableName())
            stringBuilder.Append(ResourceStrings.DataSource())

            'ADO
            oleDBConnection = New System.Data.OleDb.OleDbConnection(stringBuilder.ToString())
            ' The connection is opened before any command is built, so a bad path or provider
            ' error lands in the outer catch with the LogGetErrorMsg entry and the GetErrorCaption
            ' box.
            oleDBConnection.Open()


            totlItemsCnt = 0
            oleDBCommandCnt = New System.Data.OleDb.OleDbCommand()
            oleDBCommandCnt.Connection = oleDBConnection
            oleDBCommandCnt.CommandText = ResourceStrings.SelectCountQuery()

            ' Convert.ToInt64 accepts whatever numeric type ExecuteScalar returns. The count
            ' finishes before the reader below opens on the same connection.
            totlItemsCnt = Convert.ToInt64(oleDBCommandCnt.ExecuteScalar())

            ' This single reader stays open across every chunk. Each chunk resumes where the
            ' previous one stopped, so rows are split across sheets in query order without running
            ' the query again.
            oleDBCommand = New System.Data.OleDb.OleDbCommand(ResourceStrings.SelectAllItemLogQuery(), oleDBConnection)
            oleDBDataReader = oleDBCommand.ExecuteReader()


            'Initializing variable values for calculating the percentage
            Dim SheetNo As Integer = 0
            totalItems = CInt(totlItemsCnt)

            Try
                ' Workflow and scheme task types get seven columns with no ListItem column, and
                ' other types get eight with ListItem first. The Columns.Add order is the column
                ' order in the sheet.
                If TaskType = ResourceStrings.AddWorkflowOp() OrElse TaskType = ResourceStrings.SchemeNameOp() Then
                    dataTable.Columns.Add(ResourceStrings.ErrorCodeOp())
                    dataTable.Columns.Add(ResourceStrings.ItemName())
                    dataTable.Columns.Add(ResourceStrings.Result())
                    dataTable.Columns.Add(ResourceStrings.ItemSiteUrl())
                    dataTable.Columns.Add(ResourceStrings.ItemListSiteUrl())
                    dataTable.Columns.Add(ResourceStrings.ItemId())
                    dataTable.Columns.Add(ResourceStrings.ItemListGuid())


                    ' This first row holds captions, not data. It is what the sheet shows as its
                    ' header. Result shows the Message text and ItemId shows ItemIdHeader, so
                    ' those two captions differ from their column names.
                    Dim oRow As DataRow = dataTable.NewRow()
                    oRow.Item(ResourceStrings.ErrorCodeOp()) = ResourceStrings.ErrorCodeOp()
                    oRow.Item(ResourceStrings.ItemName()) = ResourceStrings.ItemName()
                    oRow.Item(ResourceStrings.Result()) = ResourceStrings.Message()
                    oRow.Item(ResourceStrings.ItemSiteUrl()) = ResourceStrings.ItemSiteUrl()
                    oRow.Item(ResourceStrings.ItemListSiteUrl()) = ResourceStrings.ItemListSiteUrl()
                    oRow.Item(ResourceStrings.ItemId()) = ResourceStrings.ItemIdHeader()
                    oRow.Item(ResourceStrings.ItemListGuid()) = ResourceStrings.ItemListGuid()

                    dataTable.Rows.Add(oRow)


                Else
                    dataTable.Columns.Add(ResourceStrings.ListItem())
                    dataTable.Columns.Add(ResourceStrings.ErrorCodeOp())
                    dataTable.Columns.Add(ResourceStrings.ItemName())
                    dataTable.Columns.Add(ResourceStrings.Result())
                    dataTable.Columns.Add(ResourceStrings.ItemSiteUrl())
                    dataTable.Columns.Add(ResourceStrings.ItemListSiteUrl())
                    dataTable.Columns.Add(ResourceStrings.ItemId())
                    dataTable.Columns.Add(ResourceStrings.ItemListGuid())


                    Dim oRow As DataRow = dataTable.NewRow()
                    oRow.Item(ResourceStrings.ListItem()) = ResourceStrings.ListItem()
                    oRow.Item(ResourceStrings.ErrorCodeOp()) = ResourceStrings.ErrorCodeOp()
                    oRow.Item(ResourceStrings.ItemName()) = ResourceStrings.ItemName()
                    oRow.Item(ResourceStrings.Result()) = ResourceStrings.Message()
                    oRow.Item(ResourceStrings.ItemSiteUrl()) = ResourceStrings.ItemSiteUrl()
                    oRow.Item(ResourceStrings.ItemListSiteUrl()) = ResourceStrings.ItemListSiteUrl()
                    oRow.Item(ResourceStrings.ItemId()) = ResourceStrings.ItemIdHeader()
                    oRow.Item(ResourceStrings.ItemListGuid()) = ResourceStrings.ItemListGuid()
                    dataTable.Rows.Add(oRow)
                End If

                ' The loop runs on the remaining counted total, not on reader.Read. With a count
                ' of 0 it never runs, sheetName stays Nothing, and only the caption row reaches
                ' the final write. With exactly 65535 rows, the full branch runs once: SheetNo
                ' becomes 1, nothing is written inside the loop, and the final write uses the base
                ' text followed by "1".
                Do While totlItemsCnt > 0
                    Dim noOfRecords As Integer
                    ' Each chunk reads at most 65535 rows. For example, 150,000 counted rows are
                    ' read as 65,535 + 65,535 + 18,930. From the second chunk on, the chunk read by
                    ' the previous pass is first written under its sheetName, and the table is
                    ' cleared back to the caption row.
                    If totlItemsCnt >= 65535 Then
                        noOfRecords = 65535
                        totlItemsCnt = totlItemsCnt - 65535
                        SheetNo = SheetNo + 1
                    Else
                        noOfRecords = Convert.ToInt32(totlItemsCnt)
                        totlItemsCnt = 0
                        If SheetNo > 0 Then SheetNo = SheetNo + 1
                    End If
                    If SheetNo > 1 Then
                        ' ItemArray is copied before Clear because Clear also removes the caption
                        ' row. Rows.Add(Object()) then rebuilds a fresh caption row from the
                        ' copied values.
                        Dim captions As Object() = dataTable.Rows(0).ItemArray
                        Pelvera.Windows.Application.Data.OpenXmlManager.Write(activityFilePath, sheetName, dataTable)
                        dataTable.Rows.Clear()
                        dataTable.Rows.Add(captions)
                    End If

                    ' SheetNo is raised before this name is built, so any chunk that takes the
                    ' full branch, and a short chunk after it, gets a numeric suffix. If SheetNo
                    ' is 2, the name is the base text followed by "2". A count below 65535 keeps
                    ' the base text with no suffix.
                    sheetName = ResourceStrings.ListItemRetrieved() & IIf(SheetNo = 0, "", SheetNo)

                    ' itemcount and totalRecords belong to one chunk, so the reported percentage
                    ' starts again from 0 for every sheet.
                    Dim itemcount As Int64 = 0
                    Dim totalRecords As Int64 = noOfRecords
                    Dim percentage As Integer
                    Try
                        ' Cancellation is enabled again at the start of each chunk.
                        ProgressNotifier.CanCancel = True
                        If totalRecords > 0 And Not oleDBDataReader Is Nothing Then
                            If TaskType = ResourceStrings.AddWorkflowOp() OrElse TaskType = ResourceStrings.SchemeNameOp() Then
                                ' The itemcount test comes first, and AndAlso short-circuits, so
                                ' once a chunk is full Read is not called and the first row of the
                                ' next chunk is not consumed. CancelRequested ends only this row
                                ' loop. The chunk loop is driven by the remaining count.
                                While (itemcount < totalRecords) AndAlso oleDBDataReader.Read() AndAlso Not CancelRequested
                                    Dim oRow As DataRow = dataTable.NewRow()
                                    ' A DBNull item name is replaced by DefaultString. Every other
                                    ' field is copied as it is, DBNull included.
                                    Dim itemNameValue As String = ResourceStrings.DefaultString()
                                    If oleDBDataReader.Item(ResourceStrings.ItemName()) IsNot DBNull.Value Then
                                        itemNameValue = CStr(oleDBDataReader.Item(ResourceStrings.ItemName()))
                                    End If
                                    ' Cells are assigned by column name, so the order of these
                                    ' assignments does not need to match the Columns.Add order.
                                    oRow.Item(ResourceStrings.ErrorCodeOp()) = oleDBDataReader.Item(ResourceStrings.ErrorCodeOp())
                                    oRow.Item(ResourceStrings.ItemName()) = itemNameValue
                                    oRow.Item(ResourceStrings.Result()) = oleDBDataReader.Item(ResourceStrings.Result())
                                    oRow.Item(ResourceStrings.ItemListSiteUrl()) = oleDBDataReader.Item(ResourceStrings.ItemListSiteUrl())
                                    oRow.Item(ResourceStrings.ItemSiteUrl()) = oleDBDataReader.Item(ResourceStrings.ItemSiteUrl())
                                    oRow.Item(ResourceStrings.ItemListGuid()) = oleDBDataReader.Item(ResourceStrings.ItemListGuid())
                                    oRow.Item(ResourceStrings.ItemId()) = oleDBDataReader.Item(ResourceStrings.ItemId())

                                    dataTable.Rows.Add(oRow)
                                    itemcount += 1

                                    ' The / operator gives a Double, and CInt rounds halves to
                                    ' even. With 200 rows, row 1 gives 0.5, which rounds to 0 and
                                    ' is reported, row 10 gives 5 and is reported, and row 11
                                    ' gives 5.5, which rounds to 6 and is not. Every row whose
                                    ' rounded value is a multiple of 5 reports. In a 65535-row
                                    ' chunk, rows 1 to 327 all round to 0, so each of them reports
                                    ' 0.
                                    percentage = CInt(itemcount / totalRecords * 100)
                                    If percentage Mod 5 = 0 Then
                                        ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.ListItemsRetrieved(), percentage)
                                    End If
                                End While
                            Else
                                While (itemcount < totalRecords) AndAlso oleDBDataReader.Read() AndAlso Not CancelRequested
                                    Dim oRow As DataRow = dataTable.NewRow()
                                    Dim itemNameValue As String = ResourceStrings.DefaultString()
                                    If oleDBDataReader.Item(ResourceStrings.ItemName()) IsNot DBNull.Value Then
                                        itemNameValue = CStr(oleDBDataReader.Item(ResourceStrings.ItemName()))
                                    End If
                                    oRow.Item(ResourceStrings.ListItem()) = oleDBDataReader.Item(ResourceStrings.ListItem())
                                    oRow.Item(ResourceStrings.ErrorCodeOp()) = oleDBDataReader.Item(ResourceStrings.ErrorCodeOp())
                                    oRow.Item(ResourceStrings.ItemName()) = itemNameValue
                                    oRow.Item(ResourceStrings.Result()) = oleDBDataReader.Item(ResourceStrings.Result())
                                    oRow.Item(ResourceStrings.ItemListSiteUrl()) = oleDBDataReader.Item(ResourceStrings.ItemListSiteUrl())
                                    oRow.Item(ResourceStrings.ItemSiteUrl()) = oleDBDataReader.Item(ResourceStrings.ItemSiteUrl())
                                    oRow.Item(ResourceStrings.ItemListGuid()) = oleDBDataReader.Item(ResourceStrings.ItemListGuid())
                                    oRow.Item(ResourceStrings.ItemId()) = oleDBDataReader.Item(ResourceStrings.ItemId())

                                    dataTable.Rows.Add(oRow)
                                    itemcount += 1

                                    percentage = CInt(itemcount / totalRecords * 100)
                                    If percentage Mod 5 = 0 Then
                                        ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.ListItemsRetrieved(), CInt(itemcount / totalRecords * 100))
                                    End If
                                End While
                            End If
                            ' After the rows, ProcessCompleted is reported at 100. MarqueeStyle is
                            ' then set True and set back to False right after the If, so each
                            ' chunk ends with a plain bar showing DetailLogGrid at 100.
                            ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.ProcessCompleted(), 100)

                            ProgressNotifier.MarqueeStyle = True
                        End If
                        ProgressNotifier.MarqueeStyle = False
                        ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.DetailLogGrid(), 100)
                    Catch ex As Exception

                        ' This catch covers one chunk only. It logs with LogError, shows the box,
                        ' and the Do loop then moves on to the next chunk with the same reader.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FileItemLogMethod(), New Object() {ResourceStrings.LogError(), ex.Message})
                        MessageBox.Show(ProgressNotifier.UpdaterUI, ex.Message, ResourceStrings.ErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Loop
                ' Writes the last chunk, or the only one, after the loop. There is no row-count
                ' check here, unlike ExportActivityRows, so a table holding only the caption row
                ' is also written.
                OpenXmlManager.Write(activityFilePath, sheetName, dataTable)
            Catch ex As Exception

                ' This catch covers column setup, the writes inside the loop and this final write.
                ' It reports with LogWriteError and WriteErrorCaption.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FileItemLogMethod(), New Object() {ResourceStrings.LogWriteError(), ex.Message})
                MessageBox.Show(ProgressNotifier.UpdaterUI, ex.Message, ResourceStrings.WriteErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The table is disposed whether or not the writes succeeded.
                If Not (dataTable Is Nothing) Then
                    dataTable.Dispose()
                    dataTable = Nothing
                End If
            End Try
        Catch ex As System.Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FileItemLogMethod(), New Object() {ResourceStrings.LogGetErrorMsg(), ex.Message})
            MessageBox.Show(ProgressNotifier.UpdaterUI, ex.Message, ResourceStrings.GetErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Each resource is null-checked because an exception can occur before any of them is
            ' created. The commands are disposed and the reader closed before the connection is
            ' closed and disposed last.
            If Not (stringBuilder Is Nothing) Then
                stringBuilder = Nothing
            End If

            If Not oleDBCommandCnt Is Nothing Then
                oleDBCommandCnt.Dispose()
                oleDBCommandCnt = Nothing
            End If

            If Not oleDBCommand Is Nothing Then
                oleDBCommand.Dispose()
                oleDBCommand = Nothing
            End If

            If Not oleDBDataReader Is Nothing Then
                If Not oleDBDataReader.IsClosed Then
                    oleDBDataReader.Close()
                End If
                oleDBDataReader = Nothing
            End If

            If Not oleDBConnection Is Nothing Then
                If oleDBConnection.State <> ConnectionState.Closed Then
                    oleDBConnection.Close()
                End If
                oleDBConnection.Dispose()
                oleDBConnection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same count-then-chunk export as ExportActivityLog, but with SelectAllItemCountQuery
    ''' and SelectAllItemQuery. It has no Result or ItemId column, takes sheet names from
    ''' ActivityFile, and reports progress as DetailLogGrid or DetailLogProgress. Errors are logged
    ''' under DisplayLogMethod. The column setup runs before the middle Try, so a failure there is
    ''' reported by the outer catch with ReadErrorCaption.
    ''' </summary>
    Private Sub ExportActivityRows(ByVal activityFilePath As String)
        Dim dataTable As New DataTable()
        Dim oleDBConnection As System.Data.OleDb.OleDbConnection = Nothing
        Dim stringBuilder As System.Text.StringBuilder = Nothing
        Dim oleDBDataReader As System.Data.OleDb.OleDbDataReader = Nothing
        Dim oleDBCommand As System.Data.OleDb.OleDbCommand = Nothing
        Dim oleDBCommandCnt As System.Data.OleDb.OleDbCommand = Nothing
        Dim totlItemsCnt As Int64
        Dim totalItems As Integer
        Dim sheetName As String = Nothing

        Try
            'Updating Process
            ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.DetailLogGrid(), 0)

            stringBuilder = New System.Text.StringBuilder(ResourceStrings.SharedString())
            stringBuilder.Append(ActivityLogPath & ResourceStrings.ActivityLogTableName())
            stringBuilder.Append(ResourceStrings.DataSource())

            'ADO
            oleDBConnection = New System.Data.OleDb.OleDbConnection(stringBuilder.ToString())
            oleDBConnection.Open()

            totlItemsCnt = 0
            oleDBCommandCnt = New System.Data.OleDb.OleDbCommand()
            oleDBCommandCnt.Connection = oleDBConnection

            ' The chunk count comes from this count and not from the reader. Both queries need to
            ' cover the same rows for each sheet to be filled to its counted size.
            oleDBCommandCnt.CommandText = ResourceStrings.SelectAllItemCountQuery()

            totlItemsCnt = Convert.ToInt64(oleDBCommandCnt.ExecuteScalar())

            oleDBCommand = New System.Data.OleDb.OleDbCommand(ResourceStrings.SelectAllItemQuery(), oleDBConnection)
            oleDBDataReader = oleDBCommand.ExecuteReader()


            'Initializing variable values for calculating the percentage
            Dim SheetNo As Integer = 0
            totalItems = CInt(totlItemsCnt)

            ' Workflow and scheme types get five columns, and other types get six with ListItem
            ' first. Here every caption equals its column name.
            If TaskType = ResourceStrings.AddWorkflowOp() OrElse TaskType = ResourceStrings.SchemeNameOp() Then
                dataTable.Columns.Add(ResourceStrings.ErrorCodeOp())
                dataTable.Columns.Add(ResourceStrings.ItemName())
                dataTable.Columns.Add(ResourceStrings.ItemListSiteUrl())
                dataTable.Columns.Add(ResourceStrings.ItemSiteUrl())
                dataTable.Columns.Add(ResourceStrings.ItemListGuid())
                Dim oRow As DataRow = dataTable.NewRow()
                oRow.Item(ResourceStrings.ErrorCodeOp()) = ResourceStrings.ErrorCodeOp()
                oRow.Item(ResourceStrings.ItemName()) = ResourceStrings.ItemName()
                oRow.Item(ResourceStrings.ItemListSiteUrl()) = ResourceStrings.ItemListSiteUrl()
                oRow.Item(ResourceStrings.ItemSiteUrl()) = ResourceStrings.ItemSiteUrl()
                oRow.Item(ResourceStrings.ItemListGuid()) = ResourceStrings.ItemListGuid()
                dataTable.Rows.Add(oRow)
            Else
                dataTable.Columns.Add(ResourceStrings.ListItem())
                dataTable.Columns.Add(ResourceStrings.ErrorCodeOp())
                dataTable.Columns.Add(ResourceStrings.ItemName())
                dataTable.Columns.Add(ResourceStrings.ItemListSiteUrl())
                dataTable.Columns.Add(ResourceStrings.ItemSiteUrl())
                dataTable.Columns.Add(ResourceStrings.ItemListGuid())
                Dim oRow As DataRow = dataTable.NewRow()
                oRow.Item(ResourceStrings.ListItem()) = ResourceStrings.ListItem()
                oRow.Item(ResourceStrings.ErrorCodeOp()) = ResourceStrings.ErrorCodeOp()
                oRow.Item(ResourceStrings.ItemName()) = ResourceStrings.ItemName()
                oRow.Item(ResourceStrings.ItemListSiteUrl()) = ResourceStrings.ItemListSiteUrl()
                oRow.Item(ResourceStrings.ItemSiteUrl()) = ResourceStrings.ItemSiteUrl()
                oRow.Item(ResourceStrings.ItemListGuid()) = ResourceStrings.ItemListGuid()
                dataTable.Rows.Add(oRow)
            End If

            Try
                ' This loop does the same chunk arithmetic, SheetNo numbering and per-chunk reader
                ' resumption as the Do While loop in ExportActivityLog.
                While totlItemsCnt > 0
                    Dim noOfRecords As Integer
                    ' Same chunking as the full log export: from the second chunk on, the previous
                    ' chunk is written first and the table is cleared back to the caption row.
                    If totlItemsCnt >= 65535 Then
                        noOfRecords = 65535
                        totlItemsCnt = totlItemsCnt - 65535
                        SheetNo = SheetNo + 1
                    Else
                        noOfRecords = Convert.ToInt32(totlItemsCnt)
                        totlItemsCnt = 0
                        If SheetNo > 0 Then SheetNo = SheetNo + 1
                    End If
                    If SheetNo > 1 Then
                        Dim captions As Object() = dataTable.Rows(0).ItemArray
                        Pelvera.Windows.Application.Data.OpenXmlManager.Write(activityFilePath, sheetName, dataTable)
                        dataTable.Rows.Clear()
                        dataTable.Rows.Add(captions)
                    End If

                    ' The name is built with the same ActivityFile base and suffix rule as in
                    ' BuildLogFileName, so equal numbers give equal strings. SheetNo 0 gives the
                    ' bare base, and SheetNo 2 gives the base followed by "2".
                    sheetName = ResourceStrings.ActivityFile() & IIf(SheetNo = 0, "", SheetNo)

                    Dim itemcount As Int64 = 0
                    Dim totalRecords As Int64 = noOfRecords
                    Dim percentage As Integer

                    Try
                        ProgressNotifier.CanCancel = True
                        If totalRecords > 0 And Not oleDBDataReader Is Nothing Then
                            If TaskType = ResourceStrings.AddWorkflowOp() OrElse TaskType = ResourceStrings.SchemeNameOp() Then
                                ' itemNameValue is declared outside the loop but reset on every
                                ' row, so a DBNull name never keeps the previous row's name.
                                Dim itemNameValue As String = ResourceStrings.DefaultString()
                                While (itemcount < totalRecords) AndAlso oleDBDataReader.Read() AndAlso Not CancelRequested
                                    Dim oRow As DataRow = dataTable.NewRow()
                                    itemNameValue = ResourceStrings.DefaultString()
                                    If oleDBDataReader.Item(ResourceStrings.ItemName()) IsNot DBNull.Value Then
                                        itemNameValue = CStr(oleDBDataReader.Item(ResourceStrings.ItemName()))
                                    End If
                                    oRow.Item(ResourceStrings.ErrorCodeOp()) = oleDBDataReader.Item(ResourceStrings.ErrorCodeOp())
                                    oRow.Item(ResourceStrings.ItemName()) = itemNameValue
                                    oRow.Item(ResourceStrings.ItemListSiteUrl()) = oleDBDataReader.Item(ResourceStrings.ItemListSiteUrl())
                                    oRow.Item(ResourceStrings.ItemSiteUrl()) = oleDBDataReader.Item(ResourceStrings.ItemSiteUrl())
                                    oRow.Item(ResourceStrings.ItemListGuid()) = oleDBDataReader.Item(ResourceStrings.ItemListGuid())
                                    dataTable.Rows.Add(oRow)
                                    itemcount += 1

                                    percentage = CInt(itemcount / totalRecords * 100)
                                    If percentage Mod 5 = 0 Then
                                        ' This branch reports as DetailLogGrid, while the other
                                        ' branch below reports as DetailLogProgress.
                                        ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.DetailLogGrid(), percentage)
                                    End If
                                End While
                            Else
                                Dim itemNameValue As String = ResourceStrings.DefaultString()
                                While (itemcount < totalRecords) AndAlso oleDBDataReader.Read() AndAlso Not CancelRequested
                                    Dim oRow As DataRow = dataTable.NewRow()
                                    itemNameValue = ResourceStrings.DefaultString()
                                    If oleDBDataReader.Item(ResourceStrings.ItemName()) IsNot DBNull.Value Then
                                        itemNameValue = CStr(oleDBDataReader.Item(ResourceStrings.ItemName()))
                                    End If
                                    oRow.Item(ResourceStrings.ListItem()) = oleDBDataReader.Item(ResourceStrings.ListItem())
                                    oRow.Item(ResourceStrings.ErrorCodeOp()) = oleDBDataReader.Item(ResourceStrings.ErrorCodeOp())
                                    oRow.Item(ResourceStrings.ItemName()) = itemNameValue
                                    oRow.Item(ResourceStrings.ItemListSiteUrl()) = oleDBDataReader.Item(ResourceStrings.ItemListSiteUrl())
                                    oRow.Item(ResourceStrings.ItemSiteUrl()) = oleDBDataReader.Item(ResourceStrings.ItemSiteUrl())
                                    oRow.Item(ResourceStrings.ItemListGuid()) = oleDBDataReader.Item(ResourceStrings.ItemListGuid())
                                    dataTable.Rows.Add(oRow)
                                    itemcount += 1
                                    percentage = CInt(itemcount / totalRecords * 100)
                                    If percentage Mod 5 = 0 Then
                                        ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.DetailLogProgress(), CInt(itemcount / totalRecords * 100))
                                    End If
                                End While
                            End If
                            ' As in ExportActivityLog, the marquee is switched on and then
                            ' immediately off, so the bar ends each chunk at 100 with
                            ' DetailLogProgress.
                            ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.ProcessCompleted(), 100)
                            ProgressNotifier.MarqueeStyle = True
                        End If

                        ProgressNotifier.MarqueeStyle = False
                        ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.DetailLogProgress(), 100)
                    Catch ex As Exception
                        ' This is a per-chunk catch. After GridErrorCaption is shown, the While
                        ' loop continues with the next chunk.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.DisplayLogMethod(), New Object() {ResourceStrings.LogError(), ex.Message})
                        MessageBox.Show(ProgressNotifier.UpdaterUI, ex.Message, ResourceStrings.GridErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End While
                ' A count of 1 is only the caption row, so an empty log, or a last chunk that read
                ' no rows, writes no sheet.
                If dataTable.Rows.Count > 1 Then
                    OpenXmlManager.Write(activityFilePath, sheetName, dataTable)
                End If
            Catch ex As Exception
                ' This catch covers the chunk loop and the sheet writes. Because the Finally below
                ' disposes the table, a later handler cannot reuse it.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.DisplayLogMethod(), New Object() {ResourceStrings.LogWriteError(), ex.Message})
                MessageBox.Show(ProgressNotifier.UpdaterUI, ex.Message, ResourceStrings.WriteErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If Not (dataTable Is Nothing) Then
                    dataTable.Dispose()
                    dataTable = Nothing
                End If
            End Try
        Catch ex As System.Exception

            ' This catch covers the connection, the queries and the column setup, all of which run
            ' before the inner Try.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.DisplayLogMethod(), New Object() {ResourceStrings.LogGetErrorMsg(), ex.Message})
            MessageBox.Show(ProgressNotifier.UpdaterUI, ex.Message, ResourceStrings.ReadErrorCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not (stringBuilder Is Nothing) Then
                stringBuilder = Nothing
            End If

            ' The cleanup order is the same as in ExportActivityLog: the commands, then the
            ' reader, then the connection last.
            If Not (oleDBCommandCnt Is Nothing) Then
                oleDBCommandCnt.Dispose()
                oleDBCommandCnt = Nothing
            End If
            If Not (oleDBCommand Is Nothing) Then
                oleDBCommand.Dispose()
                oleDBCommand = Nothing
            End If

            If Not (oleDBDataReader Is Nothing) Then
                If Not oleDBDataReader.IsClosed Then
                    oleDBDataReader.Close()
                End If
                oleDBDataReader = Nothing
            End If

            If Not oleDBConnection Is Nothing Then
                If oleDBConnection.State <> ConnectionState.Closed Then
                    oleDBConnection.Close()
                End If
                oleDBConnection.Dispose()
                oleDBConnection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' For task types other than workflow and scheme, selector index 1 hides the ListItemName
    ''' column, shows the site URL and sorts by ListItem. Any other index shows the name, hides the
    ''' site URL and sorts by name, ascending in both cases. A grid with no columns yet is left
    ''' untouched. Any exception, such as a failed cast or a missing column, is only logged, with no
    ''' message box.
    ''' </summary>
    Private Sub ApplyColumnVisibilityFromViewSelector(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim listItemGrid As DataGridView = CType(CType(PrimaryGridHost, GridContainer).ContentView, DataGridView)
            ' Both comparisons are evaluated because And does not short-circuit. The test passes
            ' only when TaskType is neither operation.
            If Not TaskType = ResourceStrings.AddWorkflowOp() And Not TaskType = ResourceStrings.SchemeNameOp() Then
                If ViewSelector.SelectedIndex = 1 Then
                    If listItemGrid.Columns.Count > 0 Then
                        listItemGrid.Columns(ResourceStrings.ListItemName()).Visible = (False)
                        listItemGrid.Columns(ResourceStrings.ListItemSiteUrl()).Visible = (True)
                        listItemGrid.Sort(listItemGrid.Columns(ResourceStrings.ListItem()), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                Else
                    If listItemGrid.Columns.Count > 0 Then
                        listItemGrid.Columns(ResourceStrings.ListItemName()).Visible = (True)
                        listItemGrid.Columns(ResourceStrings.ListItemSiteUrl()).Visible = (False)
                        listItemGrid.Sort(listItemGrid.Columns(ResourceStrings.ListItemName()), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GridModuleName(), ResourceStrings.ExceptionSortGrid(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This mirrors ApplyColumnVisibilityFromViewSelector for SecondaryGridHost and
    ''' SecondaryViewSelector, and logs under ExceptionSortGridDetails instead.
    ''' </summary>
    Private Sub ApplyColumnVisibilityFromSecondSelector(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim listItemGrid As DataGridView = CType(CType(SecondaryGridHost, GridContainer).ContentView, DataGridView)
            If Not TaskType = ResourceStrings.AddWorkflowOp() And Not TaskType = ResourceStrings.SchemeNameOp() Then

                ' Index 1 selects the site-URL view, and every other index, including -1 when
                ' nothing is selected, selects the name view.
                Dim intIndex1 As Boolean = (SecondaryViewSelector.SelectedIndex = 1)

                If intIndex1 Then
                    If listItemGrid.Columns.Count > 0 Then
                        listItemGrid.Columns(ResourceStrings.ListItemName()).Visible = False
                        listItemGrid.Columns(ResourceStrings.ListItemSiteUrl()).Visible = True
                        listItemGrid.Sort(listItemGrid.Columns(ResourceStrings.ListItem()), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                Else

                    If listItemGrid.Columns.Count > 0 Then
                        listItemGrid.Columns(ResourceStrings.ListItemName()).Visible = True
                        listItemGrid.Columns(ResourceStrings.ListItemSiteUrl()).Visible = False
                        listItemGrid.Sort(listItemGrid.Columns(ResourceStrings.ListItemName()), System.ComponentModel.ListSortDirection.Ascending)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.GridModuleName(), ResourceStrings.ExceptionSortGridDetails(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a numbered activity file name and passes a text made of ListItemAlias, that name and
    ''' a task-specific column list to UpdateActivityLogFile. It returns an empty string if
    ''' UpdateActivityLogFile returns False or if any exception occurs, so callers can only detect
    ''' failure by checking for an empty result.
    ''' </summary>
    Private Function BuildLogFileName(ByVal activityFilePath As String, ByVal strItem As Integer) As String
        Dim strActivityFileName As String = Nothing
        Dim strLogText As String

        Try
            ' strItem 0 gives the bare ActivityFile text, and strItem 3 gives that text followed
            ' by "3". IIf returns an Object, which & turns into a string.
            strActivityFileName = ResourceStrings.ActivityFile() & IIf(strItem = 0, "", strItem)
            ' Workflow and scheme types use WorkflowLogColumns, and all others use ItemLogColumns,
            ' matching the different column sets built by the export methods.
            If TaskType = ResourceStrings.AddWorkflowOp() OrElse TaskType = ResourceStrings.SchemeNameOp() Then
                strLogText = ResourceStrings.ListItemAlias() & strActivityFileName & ResourceStrings.WorkflowLogColumns()
            Else
                strLogText = ResourceStrings.ListItemAlias() & strActivityFileName & ResourceStrings.ItemLogColumns()
            End If
            ' A False result from UpdateActivityLogFile throws away the name that was built, and
            ' the method returns the empty string.
            If Not UpdateActivityLogFile(activityFilePath, strLogText) Then
                strActivityFileName = ""
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.MetaGetFilePath(), ex.Message)
            strActivityFileName = ""
        End Try
        Return strActivityFileName
    End Function

#End Region

End Class
End Namespace
