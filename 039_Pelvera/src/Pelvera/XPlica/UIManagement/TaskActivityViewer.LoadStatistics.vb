' Loads the activity logs for one task-activity view and turns them into rows for an
' IActivityHandler, with an extra grid helper. LoadTaskStatistics reads the task statistics XML,
' adds one row per task, then adds a totals row. LoadMigrationSettings fills two datasets on a
' TaskRunnerCore from the process log and the migration settings file, then compares each exported
' source and destination library side by side. Both loaders call OnPrepare, add rows, call
' OnEndPage, report 100 to processStatusUpdater, and always call OnEnd in Finally. Both read from
' ActivityLogPath.
Imports System.Data.SqlClient
Imports Pelvera.XPlica.Exporting.ConversionHelper
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.XPlica.Exporting.Schema
Imports System.IO
Imports Pelvera.CommandCenter.Scheduler.Common.DatabaseService
Imports Pelvera.CommandCenter.Scheduler.Common
Imports Pelvera.XPlica.TaskScheduler
Imports Pelvera.XPlica.Exporting.SystemManagement
Imports Pelvera.XPlica.UIManagement.XPlicaTaskSchedulerClient
Imports Pelvera.XPlica.Exporting
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.RotatingFileLogger
Imports System.DirectoryServices
Imports Pelvera.Windows.Application
Imports Pelvera.Dockit.UIManagement
Imports System.Web.Services
Imports Pelvera.SharePoint.Remoting.OperationManagement
Imports Pelvera.XPlica.Exporting.Common
Imports Pelvera.XPlica.Imports.ConversionHelper
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.XPlica.UIManagement
    Partial Public Class TaskActivityViewer
        Inherits TaskActivityViewerBase

        ''' <summary>
        ''' Each outcome ends the page with at least one row: the task rows plus a totals row, a
        ''' single ptfenaa() row when there is nothing to show, or the exception message when
        ''' reading fails.
        ''' </summary>
        Private Sub LoadTaskStatistics(ByVal loader As IActivityHandler)
            Try
                loader.OnPrepare()
                Try
                    ' The folder and file name are joined by plain concatenation with no separator
                    ' added, so any separator must come from one of the two parts.
                    Dim statisticsLogFolder As String = ActivityLogPath
                    Dim filePath As String = statisticsLogFolder + Constants.taskstatisticLogFileName
                    If File.Exists(filePath) = True Then
                        ' The whole file is parsed at once. Malformed XML throws here and is
                        ' handled by the catch below, which shows the exception message as a row.
                        Dim loggedInfo As XElement = XElement.Load(filePath)
                        ' Each direct child element of the root is one task's record. Its counts
                        ' are held in attributes.
                        Dim statistics As IEnumerable(Of XElement) = loggedInfo.Elements()
                        ' The running totals are Doubles because each count is parsed with
                        ' Double.Parse and then added straight in.
                        Dim totalFoldersAdded, totalFoldersUpdated, totalFoldersFailed, _
                            totalFilesAdded, totalFilesUpdated, totalFilesFailed, _
                            totalItemsAdded, totalItemsUpdated, totalItemsFailed, _
                            totalPermissionsAdded, totalPermissionsUpdated, totalPermissionsFailed As Double

                        totalFoldersAdded = 0
                        totalFoldersUpdated = 0
                        totalFoldersFailed = 0

                        totalFilesAdded = 0
                        totalFilesUpdated = 0
                        totalFilesFailed = 0

                        totalItemsAdded = 0
                        totalItemsUpdated = 0
                        totalItemsFailed = 0

                        totalPermissionsAdded = 0
                        totalPermissionsUpdated = 0
                        totalPermissionsFailed = 0

                        If Not statistics Is Nothing Then
                            If statistics.Count > 0 Then
                                ' Entries are handled one at a time in their own Try, so one bad
                                ' entry does not stop the rest.
                                For Each log As XElement In statistics.ToList
                                    Dim FoldersAdded, FoldersUpdated, FoldersFailed, _
                                    FilesAdded, FilesUpdated, FilesFailed, _
                                    ItemsAdded, ItemsUpdated, ItemsFailed, _
                                    PermissionsAdded, PermissionsUpdated, PermissionsFailed As Double

                                    Dim taskName As String = String.Empty
                                    Dim taskStatus As String = String.Empty

                                    Try
                                        ' If either attribute is missing, Attribute returns
                                        ' Nothing and reading Value throws. The entry is then
                                        ' logged and skipped.
                                        taskName = log.Attribute(xpschAttrribute_name).Value
                                        taskStatus = log.Attribute(xpschAttrribute_executionStatus).Value

                                        ' Each count follows the same rule. An empty attribute
                                        ' counts as 0, and any other value is parsed with the
                                        ' current culture. For example, foldersAdded="" gives 0
                                        ' and foldersAdded="12" gives 12. A missing attribute or
                                        ' text that is not a number throws, so the entry gets no
                                        ' row.
                                        FoldersAdded = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_foldersAdded).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_foldersAdded).Value))
                                        FoldersUpdated = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_foldersUpdated).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_foldersUpdated).Value))
                                        FoldersFailed = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_foldersFailed).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_foldersFailed).Value))

                                        FilesAdded = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_filesAdded).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_filesAdded).Value))
                                        FilesUpdated = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_filesUpdated).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_filesUpdated).Value))
                                        FilesFailed = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_filesFailed).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_filesFailed).Value))

                                        ItemsAdded = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_itemsAdded).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_itemsAdded).Value))
                                        ItemsUpdated = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_itemsUpdated).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_itemsUpdated).Value))
                                        ItemsFailed = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_itemsFailed).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_itemsFailed).Value))

                                        PermissionsAdded = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_permissionsAdded).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_permissionsAdded).Value))
                                        PermissionsUpdated = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_permissionsUpdated).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_permissionsUpdated).Value))
                                        PermissionsFailed = If(String.IsNullOrEmpty(log.Attribute(xpschAttrribute_permissionsFailed).Value), 0, Double.Parse(log.Attribute(xpschAttrribute_permissionsFailed).Value))

                                        ' Each row has six cells: name, status, and one draw_
                                        ' string per category holding its added, updated and
                                        ' failed counts. All three use the same ToString(me_)
                                        ' formatting.
                                        loader.AddRow(New Object() {taskName, _
                                                                    taskStatus, _
                                                                    String.Format(draw_, FoldersAdded.ToString(me_), FoldersUpdated.ToString(me_), FoldersFailed.ToString(me_)), _
                                                                    String.Format(draw_, FilesAdded.ToString(me_), FilesUpdated.ToString(me_), FilesFailed.ToString(me_)), _
                                                                    String.Format(draw_, ItemsAdded.ToString(me_), ItemsUpdated.ToString(me_), ItemsFailed.ToString(me_)), _
                                                                     String.Format(draw_, PermissionsAdded.ToString(me_), PermissionsUpdated.ToString(me_), PermissionsFailed.ToString(me_))}, False, False, False, String.Empty)

                                        ' Totals are added only after the row was added. An entry
                                        ' that failed to parse therefore adds to neither the grid
                                        ' nor the totals. For example, foldersAdded values of 3
                                        ' and 5 on two valid entries give a total of 8.
                                        totalFoldersAdded += FoldersAdded
                                        totalFoldersUpdated += FoldersUpdated
                                        totalFoldersFailed += FoldersFailed

                                        totalFilesAdded += FilesAdded
                                        totalFilesUpdated += FilesUpdated
                                        totalFilesFailed += FilesFailed

                                        totalItemsAdded += ItemsAdded
                                        totalItemsUpdated += ItemsUpdated
                                        totalItemsFailed += ItemsFailed

                                        totalPermissionsAdded += PermissionsAdded
                                        totalPermissionsUpdated += PermissionsUpdated
                                        totalPermissionsFailed += PermissionsFailed

                                    Catch ex As Exception
                                        ' Only the message is logged. The loop moves on to the
                                        ' next entry.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(objConversion, errorMessage, ex.Message)
                                    End Try
                                Next

                                ' The totals row is added after every entry has been tried, even
                                ' if all of them failed, in which case it shows zeros. Its first
                                ' cell is empty and its second is sfis().
                                loader.AddRow(New Object() {String.Empty, _
                                                            sfis(), _
                                                            String.Format(draw_, totalFoldersAdded.ToString(me_), totalFoldersUpdated.ToString(me_), totalFoldersFailed.ToString(me_)), _
                                                            String.Format(draw_, totalFilesAdded.ToString(me_), totalFilesUpdated.ToString(me_), totalFilesFailed.ToString(me_)), _
                                                            String.Format(draw_, totalItemsAdded.ToString(me_), totalItemsUpdated.ToString(me_), totalItemsFailed.ToString(me_)), _
                                                            String.Format(draw_, totalPermissionsAdded.ToString(me_), totalPermissionsUpdated.ToString(me_), totalPermissionsFailed.ToString(me_))}, False, False, False, String.Empty)

                            Else
                                ' The first Boolean is True here, as it is for the other message
                                ' and heading rows in this file, while data rows pass False.
                                loader.AddRow(New Object() {ptfenaa()}, True, False, False, String.Empty)
                            End If
                        Else
                            loader.AddRow(New Object() {ptfenaa()}, True, False, False, String.Empty)
                        End If

                    Else
                        ' A missing statistics file produces the same single-cell row as an empty
                        ' one.
                        loader.AddRow(New Object() {ptfenaa()}, True, False, False, String.Empty)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(objConversion, errorMessage, ex.Message)
                    ' After a read failure the user sees the exception message in the grid.
                    ' Execution then still reaches OnEndPage and the status update below.
                    loader.AddRow(New Object() {ex.Message}, True, False, False, String.Empty)
                End Try
                loader.OnEndPage()
                ' The status is set to 100 only when the inner steps did not escape. A failure in
                ' OnPrepare goes to the outer catch and skips both this and OnEndPage.
                processStatusUpdater.OnProcessStatusUpdate(psefta(), 100)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(objConversion, errorMessage, ex.Message)
                Exit Sub
            Finally
                ' OnEnd runs on every path, including the outer catch's Exit Sub.
                loader.OnEnd()
            End Try
        End Sub

        ''' <summary>
        ''' Adds one row styled apart from the others: bold in the grid's default font with a light
        ''' gray background. The selection colours match the normal colours, so selecting the row
        ''' does not change how it looks.
        ''' </summary>
        Private Sub AddFirstRow(ByVal contentGridView As DataGridView, ByVal values() As Object)
            Dim gridViewHeader As New DataGridViewRow()
            ' CreateCells builds the cells from the grid's columns and fills them with values in
            ' order. The array should therefore line up with the grid's column order.
            gridViewHeader.CreateCells(contentGridView, values)
            gridViewHeader.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
            gridViewHeader.DefaultCellStyle.BackColor = Color.LightGray
            gridViewHeader.DefaultCellStyle.SelectionBackColor = Color.LightGray
            gridViewHeader.DefaultCellStyle.SelectionForeColor = Color.Black
            ' Control.Invoke runs Rows.Add on the thread that owns the grid, so this can be called
            ' from a background thread.
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {gridViewHeader})
        End Sub

        ''' <summary>
        ''' Shows, for each exported library pair, the source and destination side by side. The
        ''' comparison covers four library settings, the content types and the columns. The
        ''' comparison appears only when the process log file was read.
        ''' </summary>
        Private Sub LoadMigrationSettings(ByVal loader As IActivityHandler)
            ' msset is used only as a holder for its two datasets. It is cleared in Finally.
            Dim msset As TaskRunnerCore = Nothing
            ' The flag is set only after the process log file was read without error. It alone
            ' decides between the library comparison and the dnigho() row.
            Dim errorsAndWarnings As Boolean = False

            Try
                loader.OnPrepare()
                Try
                    ' All constructor arguments are empty, False, Nothing or default modes. Only
                    ' ListItemProcessCountSet and LibrarySettingsSet are used below.
                    msset = New TaskRunnerCore(String.Empty, String.Empty, False, False, False, Nothing, Nothing, False, SPAuthenticationMode.Default, SPAuthenticationMode.Default, Nothing, Nothing)

                    'load the migration settings state info
                    Dim ListItemProcessCountSetPath As String = ActivityLogPath + Constants.processLogFileName
                    If File.Exists(ListItemProcessCountSetPath) = True Then
                        ' If ReadXml throws, the flag stays False. The catch below shows the
                        ' message and the dnigho() row follows.
                        msset.ListItemProcessCountSet.ReadXml(ListItemProcessCountSetPath)
                        errorsAndWarnings = True
                    End If

                    'load library related state info
                    Dim LibrarySettingsSetPath As String = ActivityLogPath + Constants.migrationSettingsFileName
                    If File.Exists(LibrarySettingsSetPath) = True Then
                        ' A missing settings file leaves LibrarySettingsSet unread, so the pair
                        ' loop below finds no rows to show.
                        msset.LibrarySettingsSet.ReadXml(LibrarySettingsSetPath)
                    End If
                Catch ex As Exception
                    ' Errors from either file, or from the constructor, are logged and shown as a
                    ' row. Execution then continues to the flag check.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(objConversion, errorMessage, ex.Message)
                    loader.AddRow(New Object() {ex.Message}, True, False, False, String.Empty)
                End Try

                If errorsAndWarnings Then
                    ' This guard also covers the case where msset holds a TaskRunnerCore whose
                    ' dataset was never created.
                    If Not msset.LibrarySettingsSet Is Nothing Then
                        Dim ExportLibraryPairTable As LibrarySettings.ExportLibraryPairDataTable = msset.LibrarySettingsSet.ExportLibraryPair
                        Dim totalCount As Integer = ExportLibraryPairTable.Rows.Count
                        Dim LibraryTable As LibrarySettings.LibraryDataTable = msset.LibrarySettingsSet.Library
                        Dim ContentTypeTable As LibrarySettings.ContentTypeDataTable = msset.LibrarySettingsSet.ContentType
                        Dim LibraryColumnTable As LibrarySettings.LibraryColumnDataTable = msset.LibrarySettingsSet.LibraryColumn
                        Dim i As Integer = 1

                        For Each exportLibraryPair As LibrarySettings.ExportLibraryPairRow In ExportLibraryPairTable.Rows
                            Dim exportIndex As Integer = exportLibraryPair.ExportIndex
                            Dim sourceName As String = exportLibraryPair.SourceName
                            Dim destinationName As String = exportLibraryPair.DestinationName
                            ' Rows.Find looks up by primary key, so the Library table must be
                            ' keyed by the library name. Without a primary key Find throws, which
                            ' escapes to the outer catch.
                            Dim sourceLibraryRow As LibrarySettings.LibraryRow = DirectCast(LibraryTable.Rows.Find(sourceName), LibrarySettings.LibraryRow)
                            Dim destinationLibraryRow As LibrarySettings.LibraryRow = DirectCast(LibraryTable.Rows.Find(destinationName), LibrarySettings.LibraryRow)

                            ' A pair is skipped completely, with no heading, when either library
                            ' has no Library row.
                            If Not sourceLibraryRow Is Nothing AndAlso Not destinationLibraryRow Is Nothing Then
                                ' The heading number comes from the pair's ExportIndex, not from
                                ' the loop count. For example, ExportIndex 0 is shown as 1, so the
                                ' starting value of i is always overwritten.
                                i = exportIndex + 1
                                loader.AddRow(New Object() {CStr(i) + oiifit(), sourceName, destinationName}, True, False, False, String.Empty)
                                ' These four rows compare one library setting each. The source
                                ' value goes in the second cell and the destination value in the
                                ' third, both through SayYesOrNo.
                                loader.AddRow(New Object() {eranoaw(), SayYesOrNo(sourceLibraryRow.RequiresContentApproval), SayYesOrNo(destinationLibraryRow.RequiresContentApproval)}, False, False, False, String.Empty)
                                loader.AddRow(New Object() {lhwobrnts(), SayYesOrNo(sourceLibraryRow.RequiresCheckOut), SayYesOrNo(destinationLibraryRow.RequiresCheckOut)}, False, False, False, String.Empty)
                                loader.AddRow(New Object() {oartfs(), SayYesOrNo(sourceLibraryRow.EnableVersioning), SayYesOrNo(destinationLibraryRow.EnableVersioning)}, False, False, False, String.Empty)
                                loader.AddRow(New Object() {sarcbesnnad(), SayYesOrNo(sourceLibraryRow.EnableMinorVersioning), SayYesOrNo(destinationLibraryRow.EnableMinorVersioning)}, False, False, False, String.Empty)

                                'Content type
                                Dim sourceContentTypeRows As DataRow() = ContentTypeTable.Select(LibrarySettings.ContentType.COLUMN_LIBRARYNAME + StringFormat.Quotes(sourceLibraryRow.Name), LibrarySettings.ContentType.COLUMN_NAME)
                                ' The filter is built by appending the quoted library name to
                                ' COLUMN_LIBRARYNAME. Both sides are sorted by COLUMN_NAME so that
                                ' matching rows line up by position.
                                Dim destinationContentTypeRows As DataRow() = ContentTypeTable.Select(LibrarySettings.ContentType.COLUMN_LIBRARYNAME + StringFormat.Quotes(destinationLibraryRow.Name), LibrarySettings.ContentType.COLUMN_NAME)
                                ' The content type section, including its heading, appears only if
                                ' at least one side has content types.
                                If sourceContentTypeRows.Length > 0 Or destinationContentTypeRows.Length > 0 Then
                                    Dim sourceContentTypeRowCount As Long = sourceContentTypeRows.Length
                                    Dim destinationContentTypeRowCount As Long = destinationContentTypeRows.Length

                                    Dim sourceContentTypeRow As LibrarySettings.ContentTypeRow
                                    Dim destouteContentTypeRow As LibrarySettings.ContentTypeRow

                                    Try
                                        ' The heading uses the COLUMN_NAME constant itself as the
                                        ' label for both sides.
                                        loader.AddRow(New Object() {nnuocyt(), LibrarySettings.ContentType.COLUMN_NAME, LibrarySettings.ContentType.COLUMN_NAME}, True, False, False, String.Empty)
                                        ' Rows are paired by sorted position up to the longer
                                        ' list. For example, 3 source and 1 destination content
                                        ' types give 3 rows, and rows 2 and 3 have an empty
                                        ' destination cell.
                                        For J As Integer = 0 To Math.Max(sourceContentTypeRows.Length, destinationContentTypeRows.Length) - 1
                                            Dim sourceContentTypeName As String = String.Empty
                                            sourceContentTypeRow = Nothing
                                            Dim destinationContentTypeName As String = String.Empty
                                            destouteContentTypeRow = Nothing

                                            ' The bounds checks leave a side's cell empty once its
                                            ' list runs out.
                                            If J < sourceContentTypeRowCount Then
                                                sourceContentTypeRow = CType(sourceContentTypeRows(J), LibrarySettings.ContentTypeRow)
                                            End If
                                            If J < destinationContentTypeRowCount Then
                                                destouteContentTypeRow = CType(destinationContentTypeRows(J), LibrarySettings.ContentTypeRow)
                                            End If

                                            If Not sourceContentTypeRow Is Nothing Then
                                                sourceContentTypeName = sourceContentTypeRow(LibrarySettings.ContentType.COLUMN_NAME)
                                            End If

                                            If Not destouteContentTypeRow Is Nothing Then
                                                destinationContentTypeName = destouteContentTypeRow(LibrarySettings.ContentType.COLUMN_NAME)
                                            End If

                                            loader.AddRow(New Object() {String.Empty, sourceContentTypeName, destinationContentTypeName}, False, False, False, String.Empty)

                                        Next
                                    Catch ex As Exception
                                        ' A failure here stops only the content type list. The
                                        ' error is logged and shown, and the column section for
                                        ' the same pair still runs.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(objConversion, errorMessage, eiitsot(), ex.Message)
                                        loader.AddRow(New Object() {eiitsot(), ex.Message}, True, False, False, String.Empty)
                                    Finally
                                        sourceContentTypeRow = Nothing
                                        destouteContentTypeRow = Nothing
                                    End Try
                                End If

                                sourceContentTypeRows = Nothing
                                destinationContentTypeRows = Nothing

                                ' The same side-by-side pairing is used for columns, sorted by
                                ' COLUMN_COLUMNNAME on each side.
                                Dim sourceLibraryColumns As DataRow() = LibraryColumnTable.Select(LibrarySettings.LibraryColumn.COLUMN_LIBRARYNAME + StringFormat.Quotes(sourceLibraryRow.Name), LibrarySettings.LibraryColumn.COLUMN_COLUMNNAME)
                                Dim destinationLibraryColumns As DataRow() = LibraryColumnTable.Select(LibrarySettings.LibraryColumn.COLUMN_LIBRARYNAME + StringFormat.Quotes(destinationLibraryRow.Name), LibrarySettings.LibraryColumn.COLUMN_COLUMNNAME)
                                ' As with content types, the section appears only if either
                                ' library has column rows.
                                If sourceLibraryColumns.Length > 0 Or destinationLibraryColumns.Length > 0 Then
                                    Dim sourceLibraryColumnRowCount As Long = sourceLibraryColumns.Length
                                    Dim destinationLibraryColumnRowCount As Long = destinationLibraryColumns.Length

                                    Dim sourceLibraryColumnRow As LibrarySettings.LibraryColumnRow
                                    Dim destinationLibraryColumnRow As LibrarySettings.LibraryColumnRow

                                    Try
                                        ' The two value cells of this heading both use enilect().
                                        loader.AddRow(New Object() {eoutdotuea(), enilect(), enilect()}, True, False, False, String.Empty)
                                        For J As Integer = 0 To Math.Max(sourceLibraryColumns.Length, destinationLibraryColumns.Length) - 1
                                            Dim sourceLibraryColumnName As String = String.Empty
                                            sourceLibraryColumnRow = Nothing
                                            Dim destinationLibraryColumnName As String = String.Empty
                                            destinationLibraryColumnRow = Nothing

                                            If J < sourceLibraryColumnRowCount Then
                                                sourceLibraryColumnRow = CType(sourceLibraryColumns(J), LibrarySettings.LibraryColumnRow)
                                            End If
                                            If J < destinationLibraryColumnRowCount Then
                                                destinationLibraryColumnRow = CType(destinationLibraryColumns(J), LibrarySettings.LibraryColumnRow)
                                            End If

                                            If Not sourceLibraryColumnRow Is Nothing Then
                                                ' Each cell is the display column name followed by
                                                ' taslyotng(), then the internal column name, then
                                                ' EndStar.
                                                sourceLibraryColumnName = sourceLibraryColumnRow(LibrarySettings.LibraryColumn.COLUMN_COLUMNNAME) & taslyotng() & sourceLibraryColumnRow(LibrarySettings.LibraryColumn.COLUMN_INTERNALCOLUMNNAME) & EndStar
                                            End If

                                            If Not destinationLibraryColumnRow Is Nothing Then
                                                destinationLibraryColumnName = destinationLibraryColumnRow(LibrarySettings.LibraryColumn.COLUMN_COLUMNNAME) & taslyotng() & destinationLibraryColumnRow(LibrarySettings.LibraryColumn.COLUMN_INTERNALCOLUMNNAME) & EndStar
                                            End If

                                            loader.AddRow(New Object() {String.Empty, sourceLibraryColumnName, destinationLibraryColumnName}, False, False, False, String.Empty)

                                        Next
                                    Catch ex As Exception
                                        ' Unlike the content type section, a failure here is only
                                        ' logged, with no error row. The grid just stops listing
                                        ' this pair's columns.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(objConversion, errorMessage, tinoaooluh(), ex.Message)
                                    Finally
                                        sourceLibraryColumnRow = Nothing
                                        destinationLibraryColumnRow = Nothing
                                    End Try
                                End If

                                sourceLibraryColumns = Nothing
                                destinationLibraryColumns = Nothing
                            End If
                        Next

                    End If

                Else
                    ' This row is shown whenever the process log file was missing or could not be
                    ' read, even if the migration settings file exists.
                    loader.AddRow(New Object() {dnigho()}, True, False, False, String.Empty)
                End If

                loader.OnEndPage()
                ' The status text here comes from loader.ProcessText, while LoadTaskStatistics
                ' uses psefta().
                processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(objConversion, errorMessage, ex.Message)
                Exit Sub
            Finally
                msset = Nothing
                ' OnEnd runs on every path, as in LoadTaskStatistics. It runs after msset is
                ' released.
                loader.OnEnd()
            End Try

        End Sub

    End Class

End Namespace
