' Builds a side-by-side report that compares the settings of each source and destination library
' in an export. It reads the history and library-settings XML files from the activity log folder
' into a new ActivityLogStore. The report writer is prepared first and then receives header and
' detail rows through AddRow. Its OnEnd call sits in the outer Finally, so it runs whether the
' method completes or fails. Content types and columns are paired by sorted position, and the
' shorter side is padded with blank cells.
Imports Logging
Imports ExportWizard
Imports Pelvera.XPlica.Exporting.Schema.LibrarySettings
Imports System.IO

Namespace ActivityLogExport
    Partial Public Class ActivityLogReport2
        Inherits AppHost.ExportTaskBase

#Region "Library Settings"

        ''' <summary>
        ''' The file paths are formed by plain string concatenation, so any directory separator must
        ''' come from ActivityLogPath or from the file name. The presence of the history file alone
        ''' decides whether any comparison is written.
        ''' </summary>
        Private Sub ExportLibraryComparison(ByVal spReportInstance As ActivityLogReport2.ReportWriter)
            Dim objCrawl As ActivityLogStore = Nothing
            ' This flag is set only after the history XML has loaded without error. It is the
            ' single gate between the comparison rows and the single "no history" row.
            Dim isHistoryTableExists As Boolean = False
            Try
                ' OnPrepare comes before every AddRow call, including the error row written when
                ' loading fails.
                spReportInstance.OnPrepare()
                Try
                    ' Only the HistoryData and LibrarySettings datasets of this store are used in
                    ' this method.
                    objCrawl = New ActivityLogStore("", "", Nothing, Nothing, Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Default, Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Default)
                    Dim path As String
                    path = ActivityLogPath & Strings2.HistoryFileName()
                    If File.Exists(path) Then
                        ' The history contents are not read anywhere below. A successful load only
                        ' sets the flag that allows the comparison to run.
                        objCrawl.HistoryData().ReadXml(path)
                        isHistoryTableExists = True
                    End If
                    path = ActivityLogPath & Strings2.LibrarySettingsFileName()
                    If File.Exists(path) Then
                        ' If this file is missing, the LibrarySettings tables stay empty. The pair
                        ' loop then writes nothing, but the page is still ended normally.
                        objCrawl.LibrarySettings().ReadXml(path)
                    End If
                Catch ex As Exception
                    ' A load failure is logged and also shown as a report row. Execution continues
                    ' with whatever data loaded before the exception, so a valid history file
                    ' combined with a corrupt settings file still reaches the comparison.
                    LogManager.GetLogger().WriteToLog(Strings2.LogModuleName(), Strings2.LibraryComparisonLogName(), ex.Message)
                    spReportInstance.AddRow(New Object() {ex.Message}, True, False, False)
                End Try
                ' Without history, the report holds only the NoHistoryText row, followed by the
                ' normal page end and progress update.
                If isHistoryTableExists Then
                    If objCrawl.LibrarySettings() IsNot Nothing Then
                        Dim objTablExportLibrarypair As Pelvera.XPlica.Exporting.Schema.LibrarySettings.ExportLibraryPairDataTable
                        Dim rowCount As Integer
                        Dim current As Integer = 0
                        objTablExportLibrarypair = objCrawl.LibrarySettings().ExportLibraryPair
                        rowCount = objTablExportLibrarypair.Rows.Count
                        Dim objTableLibrary As Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryDataTable
                        objTableLibrary = objCrawl.LibrarySettings().Library
                        Dim objTableContentType As Pelvera.XPlica.Exporting.Schema.LibrarySettings.ContentTypeDataTable
                        objTableContentType = objCrawl.LibrarySettings().ContentType
                        Dim objTableColumn As Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryColumnDataTable
                        objTableColumn = objCrawl.LibrarySettings().LibraryColumn
                        ' The index is recalculated from each pair before use, so its starting
                        ' value is never shown in the report.
                        Dim sourcetableIndex As Integer = 1
                        For Each pair As Pelvera.XPlica.Exporting.Schema.LibrarySettings.ExportLibraryPairRow In objTablExportLibrarypair.Rows
                            Dim exportIndex As Integer = pair.ExportIndex
                            Dim sourceName As String = pair.SourceName
                            Dim destinationName As String = pair.DestinationName
                            ' Rows.Find looks the library up by its primary key, which here is the
                            ' library name. Find returns Nothing when there is no match, and any
                            ' pair missing either library is skipped without a report row.
                            Dim sourceLibrary As Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryRow = objTableLibrary.Rows.Find(sourceName)
                            Dim destinationLibrary As Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryRow = objTableLibrary.Rows.Find(destinationName)
                            If sourceLibrary IsNot Nothing AndAlso destinationLibrary IsNot Nothing Then
                                ' The shown index is one-based. For example, ExportIndex 0 appears
                                ' as "1" followed by the separator text.
                                sourcetableIndex = exportIndex + 1
                                spReportInstance.AddRow(New Object() {sourcetableIndex & Strings2.ExportIndexSeparator(), sourceName, destinationName}, True, False, False)
                                ' Each flag row shows a label and then the GetResultText output
                                ' for the source value and for the destination value.
                                spReportInstance.AddRow(New Object() {Strings2.RequiresContentApprovalLabel(), GetResultText(sourceLibrary.RequiresContentApproval), GetResultText(destinationLibrary.RequiresContentApproval)}, False, False, False)
                                spReportInstance.AddRow(New Object() {Strings2.RequiresCheckOutLabel(), GetResultText(sourceLibrary.RequiresCheckOut), GetResultText(destinationLibrary.RequiresCheckOut)}, False, False, False)
                                spReportInstance.AddRow(New Object() {Strings2.EnableVersioningLabel(), GetResultText(sourceLibrary.EnableVersioning), GetResultText(destinationLibrary.EnableVersioning)}, False, False, False)
                                spReportInstance.AddRow(New Object() {Strings2.EnableMinorVersioningLabel(), GetResultText(sourceLibrary.EnableMinorVersioning), GetResultText(destinationLibrary.EnableMinorVersioning)}, False, False, False)
                                ' The rows are filtered by library name, with the name passed
                                ' through QuoteFilterValue, and sorted by the name column. Rows
                                ' are later paired by position in this sorted order, not by
                                ' matching names. For example, source [A, B, C] and destination
                                ' [B] produce the rows (A, B), (B, blank) and (C, blank).
                                Dim sourceLibraryContentType() As DataRow = objTableContentType.Select(Strings2.LibraryNameFilter() & RemotingHelpers.CsvFormatter.QuoteFilterValue(sourceLibrary.Name), Strings2.NameColumn())
                                Dim destinationLibraryContentType() As DataRow = objTableContentType.Select(Strings2.LibraryNameFilter() & RemotingHelpers.CsvFormatter.QuoteFilterValue(destinationLibrary.Name), Strings2.NameColumn())
                                ' The section header and its rows are written only when at least
                                ' one side has content types. Using Or rather than OrElse makes no
                                ' difference here, because both operands are simple comparisons.
                                If sourceLibraryContentType.Length > 0 Or destinationLibraryContentType.Length > 0 Then
                                    Dim loopContentType As Long = 0
                                    Dim sourceRowCount As Int64
                                    Dim destinationRowCount As Int64
                                    Dim sourceContentType As Pelvera.XPlica.Exporting.Schema.LibrarySettings.ContentTypeRow = Nothing
                                    Dim destinationContentType As Pelvera.XPlica.Exporting.Schema.LibrarySettings.ContentTypeRow = Nothing
                                    sourceRowCount = sourceLibraryContentType.Length
                                    destinationRowCount = destinationLibraryContentType.Length
                                    Try
                                        spReportInstance.AddRow(New Object() {Strings2.ContentTypesHeader(), Strings2.NameColumn(), Strings2.NameColumn()}, True, False, False)
                                        ' The loop runs for as many rows as the longer list has.
                                        ' For example, lengths 3 and 1 give indices 0 to 2, and
                                        ' the destination is blank for indices 1 and 2.
                                        loopContentType = Math.Max(CLng(sourceLibraryContentType.Length), CLng(destinationLibraryContentType.Length))
                                        For ctrowindex As Integer = 0 To CInt(loopContentType - 1)
                                            Dim sourceContentTypeName As String = String.Empty
                                            sourceContentType = Nothing
                                            Dim destinationContentTypeName As String = String.Empty
                                            destinationContentType = Nothing
                                            ' Each bounds check leaves the row as Nothing once its
                                            ' side runs out, which produces an empty cell instead
                                            ' of an index error.
                                            If ctrowindex < sourceRowCount Then
                                                sourceContentType = DirectCast(sourceLibraryContentType(ctrowindex), Pelvera.XPlica.Exporting.Schema.LibrarySettings.ContentTypeRow)
                                            End If
                                            If ctrowindex < destinationRowCount Then
                                                destinationContentType = DirectCast(destinationLibraryContentType(ctrowindex), Pelvera.XPlica.Exporting.Schema.LibrarySettings.ContentTypeRow)
                                            End If
                                            If sourceContentType IsNot Nothing Then
                                                ' CStr on a DBNull name throws. The Catch below then
                                                ' ends the content-type listing for this pair, but
                                                ' the column section still runs.
                                                sourceContentTypeName = CStr(sourceContentType(Strings2.NameColumn()))
                                            End If
                                            If destinationContentType IsNot Nothing Then
                                                destinationContentTypeName = CStr(destinationContentType(Strings2.NameColumn()))
                                            End If
                                            spReportInstance.AddRow(New Object() {"", sourceContentTypeName, destinationContentTypeName}, False, False, False)
                                        Next
                                    Catch ex As Exception
                                        ' The error row is added to the report as well as to the
                                        ' log. Column errors further down are only logged.
                                        LogManager.GetLogger().WriteToLog(Strings2.LogModuleName(), Strings2.LibraryComparisonLogName(), Strings2.ContentTypeErrorText(), ex.Message)
                                        spReportInstance.AddRow(New Object() {Strings2.ContentTypeErrorText(), ex.Message}, True, False, False)
                                    Finally
                                        sourceContentType = Nothing
                                        destinationContentType = Nothing
                                    End Try
                                End If

                                ' The arrays are released before the column section reuses the
                                ' same filter pattern on the column table.
                                sourceLibraryContentType = Nothing
                                destinationLibraryContentType = Nothing
                                Dim sourceLibraryColumnRows() As DataRow = objTableColumn.Select(Strings2.LibraryNameFilter() & RemotingHelpers.CsvFormatter.QuoteFilterValue(sourceLibrary.Name), Strings2.NameColumn())
                                Dim destinationLibraryColumnRows() As DataRow = objTableColumn.Select(Strings2.LibraryNameFilter() & RemotingHelpers.CsvFormatter.QuoteFilterValue(destinationLibrary.Name), Strings2.NameColumn())
                                ' The same positional pairing is applied to columns. Each filled
                                ' cell shows the column name followed by its type between the
                                ' separators.
                                If sourceLibraryColumnRows.Length > 0 Or destinationLibraryColumnRows.Length > 0 Then
                                    Dim loopColumn As Long = 0
                                    Dim sourceColumnRowCount As Int64
                                    Dim destinationColumnRowCount As Int64
                                    Dim sourcecolumnrow As Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryColumnRow = Nothing
                                    Dim destinationColumnrow As Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryColumnRow = Nothing
                                    sourceColumnRowCount = sourceLibraryColumnRows.Length
                                    destinationColumnRowCount = destinationLibraryColumnRows.Length
                                    Try
                                        spReportInstance.AddRow(New Object() {Strings2.ColumnsHeader(), Strings2.ColumnNameTypeHeader(), Strings2.ColumnNameTypeHeader()}, True, False, False)
                                        ' The padding rule is the same as for content types: the
                                        ' longer list sets the row count, and the missing side is
                                        ' left blank.
                                        loopColumn = Math.Max(CLng(sourceLibraryColumnRows.Length), CLng(destinationLibraryColumnRows.Length))
                                        For clrowindex As Integer = 0 To CInt(loopColumn - 1)
                                            Dim sourceColumnName As String = String.Empty
                                            sourcecolumnrow = Nothing
                                            Dim destinationColumnName As String = String.Empty
                                            destinationColumnrow = Nothing
                                            If clrowindex < sourceColumnRowCount Then
                                                sourcecolumnrow = DirectCast(sourceLibraryColumnRows(clrowindex), Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryColumnRow)
                                            End If
                                            If clrowindex < destinationColumnRowCount Then
                                                destinationColumnrow = DirectCast(destinationLibraryColumnRows(clrowindex), Pelvera.XPlica.Exporting.Schema.LibrarySettings.LibraryColumnRow)
                                            End If
                                            If sourcecolumnrow IsNot Nothing Then
                                                ' Name and type are concatenated before CStr is
                                                ' applied, so each cell reads as name, open
                                                ' separator, type, close separator.
                                                sourceColumnName = CStr(sourcecolumnrow(Strings2.NameColumn()) & Strings2.TypeOpenSeparator() & sourcecolumnrow(Strings2.TypeColumn()) & Strings2.TypeCloseSeparator())
                                            End If
                                            If destinationColumnrow IsNot Nothing Then
                                                destinationColumnName = CStr(destinationColumnrow(Strings2.NameColumn()) & Strings2.TypeOpenSeparator() & destinationColumnrow(Strings2.TypeColumn()) & Strings2.TypeCloseSeparator())
                                            End If
                                            spReportInstance.AddRow(New Object() {"", sourceColumnName, destinationColumnName}, False, False, False)
                                        Next
                                    Catch ex As Exception
                                        ' A column failure leaves the rows already written in
                                        ' place and adds nothing to the report. The failure
                                        ' appears only in the log.
                                        LogManager.GetLogger().WriteToLog(Strings2.LogModuleName(), Strings2.LibraryComparisonLogName(), Strings2.ColumnErrorText(), ex.Message)
                                    Finally
                                        sourcecolumnrow = Nothing
                                        destinationColumnrow = Nothing
                                    End Try
                                End If
                                sourceLibraryColumnRows = Nothing
                                destinationLibraryColumnRows = Nothing
                            End If
                        Next
                    End If
                Else
                    spReportInstance.AddRow(New Object() {Strings2.NoHistoryText()}, True, False, False)
                End If
                ' The page is ended once, after all pairs are done, and then progress is reported
                ' as complete.
                spReportInstance.OnEndPage()
                ProgressReporter.UpdateProgress(spReportInstance.ProcessText, 100)
            Catch ex As Exception
                ' An unexpected error is only logged. OnEndPage and the progress update are
                ' skipped in that case, but the Finally still closes the writer.
                LogManager.GetLogger().WriteToLog(Strings2.LogModuleName(), Strings2.LibraryComparisonLogName(), ex.Message)
            Finally
                objCrawl = Nothing
                ' OnEnd finishes the writer on both the normal path and the error path.
                spReportInstance.OnEnd()
            End Try
        End Sub
#End Region
    End Class
End Namespace
