' Turns a saved export activity log into report rows written through a ReportWriter. Both methods
' build a ListExporter with empty connection arguments and use it only for its ListViewDataset and
' LogDatabase. They fill these from two XML files under ActivityLogPath, then walk each row of one
' log table and match related rows in other tables by quoting that row's value into a
' DataTable.Select filter. Each method calls the writer in a fixed order: OnPrepare, then AddRow
' calls, then OnEndPage, and finally OnEnd in a Finally block. ExportListItems lists settings,
' folders and columns for each entry. ExportListItemsWithViews adds site and batch headers, then
' either per-view metadata or column and field tables, depending on ExportOptions.
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Xml
Imports App.Export.Forms

Namespace ActivityReports
    Partial Public Class ActivityLogReport
        Inherits AppEnvironment.ReportBase

#Region "Private"

        ''' <summary>
        ''' Writes one block per log entry: a numbered heading, a settings table whose rows depend
        ''' on a flag column, then any folder and column rows that match the entry. Errors reading
        ''' the files are shown in the report, while later errors are only logged.
        ''' </summary>
        Private Sub ExportListItems(ByVal printer As ReportWriter)
            ' Becomes True only when the list view XML file exists and its ReadXml call returns;
            ' without it the report prints a single message row instead of entries.
            Dim bSuccess As Boolean = False
            Dim sharepointDatabase As ListExport.ListExporter = Nothing

            Try
                printer.OnPrepare()

                Try
                    ' The exporter is not connected to anything here; it only supplies the two
                    ' DataSets that the XML files are read into.
                    sharepointDatabase = New ListExport.ListExporter(String.Empty, String.Empty, String.Empty, Nothing, SPAuthenticationMode.Default, False, False, String.Empty)

                    Dim listviewFilePath As String = ActivityLogPath & ReportStrings.cwh()

                    If IO.File.Exists(listviewFilePath) Then
                        sharepointDatabase.ListViewDataset.ReadXml(listviewFilePath)
                        bSuccess = True
                    End If

                    Dim logFilePath As String = ActivityLogPath & ReportStrings.dab()

                    ' The log file is optional. If it is missing, LogDatabase keeps whatever
                    ' tables it starts with, and the loop below reads from those.
                    If IO.File.Exists(logFilePath) Then
                        sharepointDatabase.LogDatabase.ReadXml(logFilePath)
                    End If

                Catch ex As Exception
                    ' A read failure is both logged and printed as a report row. If the list view
                    ' file was already read, bSuccess stays True and the report continues with
                    ' whatever data loaded.
                    Logging.LogManager.Instance.WriteToLog(ReportStrings.csc(), ReportStrings.dbs(), ex.Message)
                    printer.AddRow(New Object() {ex.Message}, True, False, False, 2, False)
                End Try

                If bSuccess Then

                    Dim listviewInformation As DataTable = sharepointDatabase.ListViewDataset.Tables(ReportStrings.dad())

                    Dim listviewExporting As DataTable = sharepointDatabase.ListViewDataset.Tables(ReportStrings.cwi())

                    Dim listviewExporting_Row As DataRow = Nothing

                    If listviewExporting.Rows.Count = 1 Then
                        listviewExporting_Row = listviewExporting.Rows(0)
                    End If

                    If sharepointDatabase.LogDatabase IsNot Nothing Then

                        Dim index As Integer = 0

                        Dim logInfo As DataTable = sharepointDatabase.LogDatabase.Tables(ReportStrings.dao())

                        Dim lisviewRowCount As Integer = logInfo.Rows.Count
                        Dim rowIncrement As Integer = 1

                        ' rowIncrement numbers the headings from 1 in table order, so the third
                        ' log row is printed with the number 3.
                        For Each drLogInfo As DataRow In logInfo.Rows

                            Dim rowFound As DataRow() = listviewInformation.Select(ReportStrings.das() + Formatting.ValueFormatter.EncloseWithQuotes(drLogInfo(ReportStrings.dat())), ReportStrings.czu())

                            Dim listviewName As String = String.Empty
                            Dim includeviewColumns As Integer = 0

                            ' CInt fails on DBNull or on non-numeric text. Such a failure escapes
                            ' to the outer Catch, which ends the whole report after logging it.
                            includeviewColumns = CInt(drLogInfo(ReportStrings.dbt()))

                            printer.AddRow(New Object() {(rowIncrement & ReportStrings.dbu()) & drLogInfo(ReportStrings.dat()), "", ""}, True, False, False, 2, False)
                            rowIncrement += 1

                            printer.AddRow(New Object() {ReportStrings.dbv(), ReportStrings.dbw(), ReportStrings.cru()}, True, False, False, 2, False)
                            printer.AddRow(New Object() {"", ReportStrings.dbx(), ResolveViewLabel(CBool(drLogInfo(ReportStrings.dby())))}, False, False, False, 2, False)

                            ' Only the value 1 selects the three-row layout; any other number
                            ' gives the two-row layout. Both layouts read the same dcc column,
                            ' each under a different label.
                            If includeviewColumns = 1 Then

                                printer.AddRow(New Object() {"", ReportStrings.dbz(), ResolveViewLabel(CBool(drLogInfo(ReportStrings.dca())))}, False, False, False, 2, False)
                                printer.AddRow(New Object() {"", ReportStrings.dcb(), ResolveViewLabel(CBool(drLogInfo(ReportStrings.dcc())))}, False, False, False, 2, False)
                                printer.AddRow(New Object() {"", ReportStrings.dcd(), ResolveViewLabel(CBool(drLogInfo(ReportStrings.dce())))}, False, False, False, 2, False)

                            Else
                                printer.AddRow(New Object() {"", ReportStrings.dcf(), ResolveViewLabel(CBool(drLogInfo(ReportStrings.dcc())))}, False, False, False, 2, False)
                                printer.AddRow(New Object() {"", ReportStrings.dcg(), ResolveViewLabel(CBool(drLogInfo(ReportStrings.dch())))}, False, False, False, 2, False)

                            End If

                            Dim listviewFoldersTable As DataTable = sharepointDatabase.LogDatabase.Tables(ReportStrings.dci())

                            ' Folder rows are linked to the entry by quoting its dat value into a
                            ' filter built from the dbf prefix.
                            Dim foundListviewFoldersRows As DataRow() = listviewFoldersTable.Select(ReportStrings.dbf() + Formatting.ValueFormatter.EncloseWithQuotes(drLogInfo(ReportStrings.dat())))

                            If foundListviewFoldersRows.Length > 0 Then

                                printer.AddRow(New Object() {ReportStrings.dcj(), ReportStrings.dck()}, True, False, False, 2, False)
                                ' The suffix is attached only to the first folder line. Clearing
                                ' folderPath after that line means the remaining folders print
                                ' their bare value.
                                Dim folderPath As String = ReportStrings.dcl()
                                For Each drListviewFolder As DataRow In foundListviewFoldersRows
                                    printer.AddRow(New Object() {"", drListviewFolder(ReportStrings.dat()) & folderPath}, False, False, False, 2, False)
                                    folderPath = ""
                                Next
                            End If


                            Dim listviewColumnsTable As DataTable = sharepointDatabase.LogDatabase.Tables(ReportStrings.dcm())

                            ' Column rows are matched with the same filter prefix and key as the
                            ' folder rows, but against a different LogDatabase table.
                            Dim foundListviewColumnsRows As DataRow() = listviewColumnsTable.Select(ReportStrings.dbf() + Formatting.ValueFormatter.EncloseWithQuotes(drLogInfo(ReportStrings.dat())))

                            If foundListviewColumnsRows.Length > 0 Then

                                printer.AddRow(New Object() {ReportStrings.dcn(), ReportStrings.dbh()}, True, False, False, 2, False)
                                For Each drListviewColumn As DataRow In foundListviewColumnsRows

                                    printer.AddRow(New Object() {"", drListviewColumn(ReportStrings.dat()) & ReportStrings.dbc() & drListviewColumn(ReportStrings.Ώ()) & ReportStrings.ι()}, False, False, False, 2, False)

                                Next
                            End If

                            ' A blank one-cell row separates each entry's block from the next.
                            printer.AddRow(New Object() {""}, False, False, False, 2, False)

                        Next

                    End If

                Else

                    printer.AddRow(New Object() {ReportStrings.dbr()}, True, False, False, 2, False)

                End If

                printer.OnEndPage()
                ' The status is set to 100 only after every row has been written and the page
                ' ended. No progress is reported while the loop runs.
                processStatusUpdater1.UpdateStatus(printer.ProcessText, 100)

            Catch exp As Exception

                ' Exceptions raised outside the inner read block are logged but never written to
                ' the report. The Finally block still calls OnEnd.
                Logging.LogManager.Instance.WriteToLog(ReportStrings.csc(), ReportStrings.dco(), exp.Message)
            Finally
                sharepointDatabase = Nothing
                printer.OnEnd()
            End Try
        End Sub

        ''' <summary>
        ''' Builds the view-oriented report. It writes a site header when the exporting table holds
        ''' exactly one row, then an optional list title, then one numbered block per log entry that
        ''' has a matching list view row. Progress is reported after each log entry.
        ''' </summary>
        Private Sub ExportListItemsWithViews(ByVal printer As ReportWriter)
            Dim sharepointDatabase As ListExport.ListExporter = Nothing

            Dim bSuccess As Boolean = False

            Try
                printer.OnPrepare()

                Try
                    sharepointDatabase = New ListExport.ListExporter(String.Empty, String.Empty, String.Empty, Nothing, SPAuthenticationMode.Default, False, False, String.Empty)

                    Dim listviewFilePath As String = ActivityLogPath & ReportStrings.cwh()
                    If IO.File.Exists(listviewFilePath) Then
                        sharepointDatabase.ListViewDataset.ReadXml(listviewFilePath)
                        bSuccess = True
                    End If

                    Dim logFilePath As String = ActivityLogPath & ReportStrings.dab()
                    If IO.File.Exists(logFilePath) Then
                        sharepointDatabase.LogDatabase.ReadXml(logFilePath)
                    End If

                Catch ex As Exception
                    Logging.LogManager.Instance.WriteToLog(ReportStrings.csc(), ReportStrings.dac(), ex.Message)
                    printer.AddRow(New Object() {ex.Message}, True, False, False, 2, False)
                End Try

                If bSuccess Then

                    Dim listviewInformation As DataTable = sharepointDatabase.ListViewDataset.Tables(ReportStrings.dad())

                    Dim listviewExporting As DataTable = sharepointDatabase.ListViewDataset.Tables(ReportStrings.cwi())

                    Dim listviewExporting_Row As DataRow = Nothing

                    ' A table with zero rows, or more than one, leaves listviewExporting_Row as
                    ' Nothing and skips the whole header section.
                    If listviewExporting.Rows.Count = 1 Then

                        listviewExporting_Row = listviewExporting.Rows(0)

                        printer.AddRow(New Object() {ReportStrings.dae(), "", ""}, True, False, False, 2, False)

                        printer.AddRow(New Object() {"", ReportStrings.daf(), ReportStrings.dag()}, True, False, False, 2, False)

                        If listviewExporting_Row IsNot Nothing Then

                            ' IIf evaluates both of its arguments, so the DBNull test only decides
                            ' which value CStr receives. A missing URL becomes an empty string.
                            Dim webURL As String = CStr(IIf(listviewExporting_Row(ReportStrings.dah()) Is DBNull.Value, "", listviewExporting_Row(ReportStrings.dah())))

                            Dim siteURL As String = CStr(IIf(listviewExporting_Row(ReportStrings.dai()) Is DBNull.Value, "", listviewExporting_Row(ReportStrings.dai())))

                            printer.AddRow(New Object() {"", ReportStrings.daj(), siteURL}, False, False, False, 2, False)

                            ' And binds tighter than Or, so this reads as cmt, or (Љ with SearchBy
                            ' None). For a cmt task the web URL and batch rows print whatever the
                            ' search option is.
                            If TaskType = ReportStrings.cmt() Or TaskType = ReportStrings.Љ() And ExportOptions.SearchOptions.SearchBy = SearchOptions.SearchOptionsType.None Then

                                printer.AddRow(New Object() {"", ReportStrings.dak(), webURL}, False, False, False, 2, False)

                                printer.AddRow(New Object() {"", ReportStrings.dal(), ExportOptions.BatchOptions.BatchFileName}, False, True, False, 2, False)

                                printer.AddRow(New Object() {""}, False, False, False, 2, False)

                            End If

                        End If

                    End If

                    ' This reads listviewExporting_Row, which is set only when the exporting table
                    ' has exactly one row. Otherwise the list title row is skipped.
                    If TaskType = ReportStrings.Љ() AndAlso listviewExporting_Row IsNot Nothing Then

                        Dim listTitle As String = CStr(IIf(listviewExporting_Row(ReportStrings.dam()) Is DBNull.Value, "", listviewExporting_Row(ReportStrings.dam())))

                        If Not String.IsNullOrEmpty(listTitle) Then
                            printer.AddRow(New Object() {ReportStrings.dan(), listTitle, ""}, False, True, False, 1, False)
                        End If

                    End If

                    ' logInfo is assigned only inside the IsNot Nothing branch and is not read
                    ' outside it.
                    Dim logInfo As DataTable

                    If sharepointDatabase.LogDatabase IsNot Nothing Then
                        logInfo = sharepointDatabase.LogDatabase.Tables(ReportStrings.dao())

                        Dim lisviewRowCount As Integer = 0

                        Dim totalListView As Integer = logInfo.Rows.Count

                        Dim rowIncrement As Integer = 1


                        ' The section heading appears only when at least one log row exists; with
                        ' no log rows the fallback row below is printed without it.
                        If totalListView > 0 Then
                            printer.AddRow(New Object() {ReportStrings.dap(), "", ""}, True, False, False, 2, False)
                        End If

                        ' With no log rows, the display name and GUID come from
                        ' listviewInformation.Rows(1), the second row of that table. If that table
                        ' has fewer rows, the exception goes to the outer Catch.
                        If logInfo.Rows.Count = 0 Then

                            Dim listviewDisplayName As String = CStr(listviewInformation.Rows(1)(ReportStrings.daq()))

                            Dim listviewGUID As String = CStr(listviewInformation.Rows(1)(ReportStrings.Ο()))
                            printer.AddRow(New Object() {(rowIncrement & ReportStrings.dar()), listviewDisplayName, listviewGUID}, True, True, False, 1, False)
                            rowIncrement = rowIncrement + 1

                        Else

                            For Each drLogInfo As DataRow In logInfo.Rows

                                ' Matching list view rows come back sorted by the czu sort
                                ' expression, and that order decides which name is chosen below.
                                Dim rowFound As DataRow() = listviewInformation.Select(ReportStrings.das() + Formatting.ValueFormatter.EncloseWithQuotes(drLogInfo(ReportStrings.dat())), ReportStrings.czu())

                                Dim listviewName As String = String.Empty

                                ' The first row always sets the name. A later row replaces it only
                                ' when its dau value is not 1. The result is the last row with dau
                                ' not equal to 1, or the first row when every dau is 1.
                                For Each aRow As DataRow In rowFound
                                    If listviewName = String.Empty Or aRow(ReportStrings.dau()) <> 1 Then
                                        listviewName = CStr(aRow(ReportStrings.Ο()))
                                    End If
                                Next

                                ' Log entries with no matching list view row print nothing, but
                                ' they still count toward progress below.
                                If rowFound.Length > 0 Then

                                    Dim listviewRow As DataRow = rowFound(0)

                                    printer.AddRow(New Object() {(rowIncrement & ReportStrings.dar()), drLogInfo(ReportStrings.dat()), listviewName}, True, True, False, 1, False)
                                    rowIncrement = rowIncrement + 1

                                    Dim listviewLocation As String = CStr(IIf(drLogInfo(ReportStrings.dav()) Is DBNull.Value, "", drLogInfo(ReportStrings.dav())))

                                    Dim metadataFilePath As String = CStr(IIf(listviewRow(ReportStrings.daw()) Is DBNull.Value, "", listviewRow(ReportStrings.daw())))

                                    ' The ghu cell must hold a List(Of ListViewInformation) or
                                    ' DBNull. Any other object makes DirectCast throw. DBNull is
                                    ' replaced by an empty list, so the view loops below then do
                                    ' nothing.
                                    Dim listviewViews As List(Of ListViewInformation) = DirectCast(IIf(listviewRow(ReportStrings.ghu()) Is DBNull.Value, New List(Of ListViewInformation)(), listviewRow(ReportStrings.ghu())), List(Of ListViewInformation))

                                    Dim metadataPathLength As Integer = metadataFilePath.Length
                                    Dim isLongPath As Boolean = False
                                    ' isLongPath is passed as the last AddRow argument. For the
                                    ' metadata path row in the Else branch it means the list's own
                                    ' path is longer than 247 characters; for example, a
                                    ' 248-character path sets it.
                                    If metadataPathLength > 247 Then
                                        isLongPath = True
                                    End If

                                    ' AndAlso binds tighter than OrElse, so this is (view-only
                                    ' with a view option other than None) or a ViewColumns
                                    ' metadata type. Either case shows per-view data instead of
                                    ' the log column and field tables.
                                    If ExportOptions.ViewOptions.IsViewOnly AndAlso ExportOptions.ViewOptions.ViewOptionType <> ViewOptions.ExportViewOption.None OrElse ExportOptions.Metadata.MetadataType = MetadataOptions.ExportMetadataType.ViewColumns Then

                                        Dim hasViewColumns As Boolean = False
                                        For Each viewInfo As ListViewInformation In listviewViews
                                            ' This stays True once any view has columns, so the
                                            ' column header below is written when any view in the
                                            ' list has columns.
                                            hasViewColumns = hasViewColumns OrElse viewInfo.AvailableColumns.Count > 0
                                            If viewInfo.MetadataPath <> String.Empty Then
                                                ' isLongPath is set again for each view, so only a
                                                ' view path over 247 characters flags its own row.
                                                isLongPath = viewInfo.MetadataPath.Length > 247
                                                printer.AddRow(New Object() {ReportStrings.dax(), viewInfo.MetadataPath}, False, True, False, 1, isLongPath)
                                            End If
                                        Next

                                        ' The column header is written once per list, before the
                                        ' per-view sections, and only when at least one view has
                                        ' columns.
                                        If hasViewColumns Then
                                            printer.AddRow(New Object() {ReportStrings.day(), ReportStrings.daz()}, True, False, False, 2, False)
                                        End If

                                        ' Every view gets a heading row and an empty closing row,
                                        ' even when it has no columns. A view with an empty name
                                        ' is labelled with the dbb text.
                                        For Each viewDetail As ListViewInformation In listviewViews
                                            printer.AddRow(New Object() {ReportStrings.dba() & IIf(viewDetail.ViewName = String.Empty, ReportStrings.dbb(), viewDetail.ViewName)}, True, False, False, 2, False)
                                            For Each viewColumn As MetadataColumn In viewDetail.AvailableColumns
                                                printer.AddRow(New Object() {"", viewColumn.Name & ReportStrings.dbc() & viewColumn.Type & ReportStrings.ι()}, False, False, False, 2, False)
                                            Next
                                            printer.AddRow(New Object() {}, False, False, False, 2, False)
                                        Next

                                    Else

                                        ' An empty metadata path, including one that was DBNull,
                                        ' writes no path row.
                                        If metadataFilePath <> String.Empty Then
                                            printer.AddRow(New Object() {ReportStrings.dbd(), listviewRow(ReportStrings.daw())}, False, True, False, 1, isLongPath)
                                        End If

                                        ' The table read here comes from dbe, while
                                        ' ExportListItems reads its column rows from dcm, so the
                                        ' two reports may list columns from different tables.
                                        Dim listviewColumnsTable As DataTable = sharepointDatabase.LogDatabase.Tables(ReportStrings.dbe())

                                        Dim foundListviewColumnsRows As DataRow() = listviewColumnsTable.Select(ReportStrings.dbf() + Formatting.ValueFormatter.EncloseWithQuotes(drLogInfo(ReportStrings.dat())))

                                        If foundListviewColumnsRows.Length > 0 Then

                                            printer.AddRow(New Object() {ReportStrings.dbg(), ReportStrings.dbh(), ReportStrings.dbi()}, True, False, False, 2, False)
                                            Dim columnOption As Boolean = False
                                            For Each drListviewColumn As DataRow In foundListviewColumnsRows

                                                ' A DBNull option value counts as False and selects
                                                ' the dbc separator. When the value is set,
                                                ' Convert.ToBoolean decides between dbk and dbc.
                                                If Not TypeOf drListviewColumn(ReportStrings.dbj()) Is DBNull Then
                                                    columnOption = Convert.ToBoolean(drListviewColumn(ReportStrings.dbj()))
                                                Else
                                                    columnOption = False
                                                End If

                                                ' CBool on the dbl value has no DBNull guard. A null
                                                ' there throws into the outer Catch and ends the
                                                ' report.
                                                printer.AddRow(New Object() {"", drListviewColumn(ReportStrings.dat()) & IIf(columnOption, ReportStrings.dbk(), ReportStrings.dbc()) & drListviewColumn(ReportStrings.Ώ()) & ReportStrings.ι(), ResolveViewLabel(CBool(drListviewColumn(ReportStrings.dbl())))}, False, False, False, 2, False)

                                            Next
                                        End If

                                        ' This blank row is written even when no column rows
                                        ' matched, so it always separates the column section from
                                        ' the field section.
                                        printer.AddRow(New Object() {""}, False, False, False, 2, False)

                                        Dim listviewFieldsTable As DataTable = sharepointDatabase.LogDatabase.Tables(ReportStrings.dbm())

                                        Dim foundListviewFieldsRows As DataRow() = listviewFieldsTable.Select(ReportStrings.dbf() + Formatting.ValueFormatter.EncloseWithQuotes(drLogInfo(ReportStrings.dat())))

                                        If foundListviewFieldsRows.Length > 0 Then

                                            printer.AddRow(New Object() {ReportStrings.dbn(), ReportStrings.dbo(), ReportStrings.Ο()}, True, False, False, 2, False)
                                            For Each drListviewField As DataRow In foundListviewFieldsRows

                                                printer.AddRow(New Object() {"", drListviewField(ReportStrings.dat()) & ReportStrings.dbp() & drListviewField(ReportStrings.Ώ()) & ReportStrings.ι(), drListviewField(ReportStrings.Ο())}, False, False, False, 2, False)

                                            Next
                                        End If

                                    End If

                                End If

                                lisviewRowCount += 1
                                ' totalListView is above zero on this branch, so the division is
                                ' defined. With 3 entries, progress goes 1/3*100 = 33.3 → 33, then
                                ' 66.7 → 67, then 100.
                                processStatusUpdater1.UpdateStatus(ReportStrings.dbq(), CInt(lisviewRowCount / totalListView * 100))

                            Next

                        End If

                    End If

                Else

                    ' Reached when the list view file was missing or its read failed. The report
                    ' then holds only this message, plus any error row printed before it.
                    printer.AddRow(New Object() {ReportStrings.dbr()}, True, False, False, 2, False)

                End If

                printer.OnEndPage()
                ' Ensures the final status is 100 even when there were no log rows or the loop
                ' ended early.
                processStatusUpdater1.UpdateStatus(ReportStrings.dbq(), 100)
            Catch exp As Exception

                Logging.LogManager.Instance.WriteToLog(ReportStrings.csc(), ReportStrings.dac(), exp.Message)
            Finally
                ' OnEnd runs on every path, including after a logged exception, so the writer is
                ' always closed after a successful OnPrepare.
                sharepointDatabase = Nothing
                printer.OnEnd()
            End Try
        End Sub

#End Region

    End Class

End Namespace
