' Builds a side-by-side comparison report of each exported library pair from settings saved as XML
' files under ActivityLogPath. The files are loaded into a newly created ActivityLogStore, which
' is used here only for its two data sets. For each export pair whose source and destination both
' exist in the Library table, the method writes a heading row, four setting rows, and then the
' content types and columns of both libraries, paired up by position. The ReportBuilder calls run
' in a fixed order: OnPrepare first, then AddRow for each row, then OnEndPage, and OnEnd in the
' Finally block so that it runs on every path.
#Region "Import Namespace"
Imports System.IO
Imports Pelvera.XPlica.Exporting.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports ExportWizard
Imports Logging
Imports RemotingHelpers
#End Region
Namespace ActivityLogExport
#Region "ActivityLogReport class"
    ''' <summary>
    ''' ActivityLogReport class.
    ''' </summary>
    Partial Public Class ActivityLogReport
        Inherits AppHost.ExportTaskBase

#Region "Private Methods"

        ''' <summary>
        ''' Compares the settings, content types and columns of each exported source and destination library.
        ''' </summary>
        ''' <param name="e">Report builder that receives the comparison rows.</param>
        Private Sub BuildComparisonReport(ByVal e As ReportBuilder)
            ' Declared outside the Try so that the Finally block can clear it even when loading or
            ' building fails.
            Dim logStore As ActivityLogStore = Nothing
            ' Set only after the job settings file has been read without error, so a failed read
            ' means the comparison is not built at all.
            Dim hasJobSettings As Boolean = False
            Try
                Dim librarySettingsPath As String
                Dim jobSettingsPath As String
                Dim contentTypeTable As LibrarySettings.ContentTypeDataTable
                Dim columnTable As LibrarySettings.LibraryColumnDataTable
                Dim libraryNumber As Integer
                Dim pairTable As LibrarySettings.ExportLibraryPairDataTable
                Dim libraryTable As LibrarySettings.LibraryDataTable
                Dim destinationName As String
                Dim destinationLibrary As LibrarySettings.LibraryRow
                Dim exportIndex As Integer
                Dim sourceName As String
                Dim sourceLibrary As LibrarySettings.LibraryRow
                Dim destinationContentTypes As DataRow()
                Dim destinationColumns As DataRow()
                Dim sourceContentTypes As DataRow()
                Dim sourceColumns As DataRow()
                Dim maxContentTypes As Long
                Dim destinationContentTypeName As String
                Dim destinationContentType As LibrarySettings.ContentTypeRow
                Dim destinationContentTypeCount As Long
                Dim sourceContentTypeName As String
                Dim sourceContentType As LibrarySettings.ContentTypeRow
                Dim sourceContentTypeCount As Long
                Dim contentTypeIndex As Integer
                Dim maxColumns As Long
                Dim destinationColumn As LibrarySettings.LibraryColumnRow
                Dim destinationColumnCount As Long
                Dim sourceColumn As LibrarySettings.LibraryColumnRow
                Dim sourceColumnCount As Long
                Dim destinationColumnText As String
                Dim sourceColumnText As String
                Dim columnIndex As Integer

                ' Called before any file is read, so the builder is prepared even when loading
                ' fails and only error rows follow.
                e.OnPrepare()
                Try
                    ' The store is created with empty names, Nothing and default authentication
                    ' modes, because this method only reads into and from its data sets.
                    logStore = New ActivityLogStore("", "", Nothing, Nothing, SPAuthenticationMode.Default, SPAuthenticationMode.Default)
                    ' The path is formed by plain concatenation, so any separator must already be
                    ' part of ActivityLogPath or of the file name.
                    jobSettingsPath = ActivityLogPath & Strings2.JobSettingsFileName()
                    If File.Exists(jobSettingsPath) Then
                        ' The job data set only decides whether the comparison runs; its contents
                        ' are not read anywhere else in this method.
                        logStore.GetJobDataSet().ReadXml(jobSettingsPath)
                        hasJobSettings = True
                    End If
                    librarySettingsPath = ActivityLogPath & Strings2.LibrarySettingsFileName()
                    ' A missing library settings file is not an error: the tables keep whatever
                    ' they hold, which may be no pair rows at all.
                    If File.Exists(librarySettingsPath) Then
                        logStore.GetLibrarySettings().ReadXml(librarySettingsPath)
                    End If
                Catch ex As Exception
                    ' A load failure becomes a single-cell message row and processing goes on, so
                    ' if the job settings were already read, the comparison still runs on whatever
                    ' library settings were loaded.
                    LogManager.GetLogger().WriteToLog(Strings2.LogCategory(), Strings2.LogSource(), ex.Message)
                    e.AddRow(New Object() {ex.Message}, True, False, False, "")
                End Try

                If hasJobSettings Then
                    If logStore.GetLibrarySettings() IsNot Nothing Then
                        pairTable = logStore.GetLibrarySettings().ExportLibraryPair
                        libraryTable = logStore.GetLibrarySettings().Library
                        contentTypeTable = logStore.GetLibrarySettings().ContentType
                        columnTable = logStore.GetLibrarySettings().LibraryColumn
                        ' This starting value is replaced by ExportIndex + 1 for every pair that
                        ' is written, so numbering follows the stored index and not the loop
                        ' position. For example, ExportIndex 0 is labelled "1" followed by the
                        ' pair suffix.
                        libraryNumber = 1
                        For Each pairRow As LibrarySettings.ExportLibraryPairRow In pairTable.Rows
                            exportIndex = pairRow.ExportIndex
                            sourceName = pairRow.SourceName
                            destinationName = pairRow.DestinationName
                            ' Rows.Find looks up by the table's primary key using the library
                            ' name. A pair whose source or destination is not found is skipped
                            ' with no row written.
                            sourceLibrary = CType(libraryTable.Rows.Find(sourceName), LibrarySettings.LibraryRow)
                            destinationLibrary = CType(libraryTable.Rows.Find(destinationName), LibrarySettings.LibraryRow)
                            If sourceLibrary IsNot Nothing AndAlso destinationLibrary IsNot Nothing Then
                                libraryNumber = exportIndex + 1
                                e.AddRow(New Object() {CStr(libraryNumber) & Strings2.LibraryPairSuffix(), sourceName, destinationName}, True, False, False, "")
                                ' Each setting row holds a label, the source value in the second
                                ' cell and the destination value in the third, with each flag
                                ' turned into text by ChooseSummaryTitle.
                                e.AddRow(New Object() {Strings2.ContentApprovalLabel(), ChooseSummaryTitle(sourceLibrary.RequiresContentApproval), ChooseSummaryTitle(destinationLibrary.RequiresContentApproval)}, False, False, False, "")
                                e.AddRow(New Object() {Strings2.CheckOutLabel(), ChooseSummaryTitle(sourceLibrary.RequiresCheckOut), ChooseSummaryTitle(destinationLibrary.RequiresCheckOut)}, False, False, False, "")
                                e.AddRow(New Object() {Strings2.VersioningLabel(), ChooseSummaryTitle(sourceLibrary.EnableVersioning), ChooseSummaryTitle(destinationLibrary.EnableVersioning)}, False, False, False, "")
                                e.AddRow(New Object() {Strings2.MinorVersioningLabel(), ChooseSummaryTitle(sourceLibrary.EnableMinorVersioning), ChooseSummaryTitle(destinationLibrary.EnableMinorVersioning)}, False, False, False, "")

                                ' Content types of both libraries, side by side.
                                sourceContentTypes = contentTypeTable.Select(Strings2.LibraryNameFilter() & CsvFormatter.QuoteFilterValue(sourceLibrary.Name), Strings2.NameColumn())
                                ' Each library's rows are selected with a filter built from the
                                ' name passed through CsvFormatter.QuoteFilterValue, and they are
                                ' ordered by the Strings2.NameColumn field.
                                destinationContentTypes = contentTypeTable.Select(Strings2.LibraryNameFilter() & CsvFormatter.QuoteFilterValue(destinationLibrary.Name), Strings2.NameColumn())
                                ' The section is left out only when both libraries have no content
                                ' types.
                                If sourceContentTypes.Length > 0 Or destinationContentTypes.Length > 0 Then
                                    maxContentTypes = 0
                                    sourceContentTypeCount = sourceContentTypes.Length
                                    destinationContentTypeCount = destinationContentTypes.Length
                                    Try
                                        e.AddRow(New Object() {Strings2.ContentTypesHeading(), Strings2.NameColumn(), Strings2.NameColumn()}, True, False, False, "")
                                        ' The row count is the longer of the two lists, and the
                                        ' shorter side is padded with empty cells. For example, 3
                                        ' source and 5 destination types give 5 rows, and rows 4
                                        ' and 5 have an empty source cell. Entries are paired by
                                        ' sorted position, not by matching names.
                                        maxContentTypes = Math.Max(CLng(sourceContentTypes.Length), CLng(destinationContentTypes.Length))
                                        ' maxContentTypes is at least 1 here, because the
                                        ' enclosing check requires one list to be non-empty.
                                        For contentTypeIndex = 0 To CInt(maxContentTypes - 1)
                                            sourceContentTypeName = String.Empty
                                            sourceContentType = Nothing
                                            destinationContentTypeName = String.Empty
                                            destinationContentType = Nothing
                                            ' These index checks are what produce the empty
                                            ' padding cells for the shorter list.
                                            If contentTypeIndex < sourceContentTypeCount Then
                                                sourceContentType = CType(sourceContentTypes(contentTypeIndex), LibrarySettings.ContentTypeRow)
                                            End If
                                            If contentTypeIndex < destinationContentTypeCount Then
                                                destinationContentType = CType(destinationContentTypes(contentTypeIndex), LibrarySettings.ContentTypeRow)
                                            End If
                                            If sourceContentType IsNot Nothing Then
                                                ' CStr on the name field throws if the value cannot
                                                ' be converted, and the Catch below handles it.
                                                sourceContentTypeName = CStr(sourceContentType(Strings2.NameColumn()))
                                            End If
                                            If destinationContentType IsNot Nothing Then
                                                destinationContentTypeName = CStr(destinationContentType(Strings2.NameColumn()))
                                            End If
                                            e.AddRow(New Object() {"", sourceContentTypeName, destinationContentTypeName}, False, False, False, "")
                                        Next
                                    Catch ex As Exception
                                        ' This error is logged and written into the report, so a
                                        ' content types section that ends early is marked.
                                        LogManager.GetLogger().WriteToLog(Strings2.LogCategory(), Strings2.LogSource(), Strings2.ContentTypesErrorText(), ex.Message)
                                        ' The error row comes after the rows already written, so
                                        ' the section shows where it stopped.
                                        e.AddRow(New Object() {Strings2.ContentTypesErrorText(), ex.Message}, True, False, False, "")
                                    Finally
                                        ' Clears the row references whether or not the loop
                                        ' finished.
                                        sourceContentType = Nothing
                                        destinationContentType = Nothing
                                    End Try
                                End If
                                ' Released before the columns section reuses the same approach for
                                ' the other table.
                                sourceContentTypes = Nothing
                                destinationContentTypes = Nothing

                                ' Columns of both libraries, side by side.
                                sourceColumns = columnTable.Select(Strings2.LibraryNameFilter() & CsvFormatter.QuoteFilterValue(sourceLibrary.Name), Strings2.NameColumn())
                                ' Uses the same filter and name ordering as the content types,
                                ' applied to the column table.
                                destinationColumns = columnTable.Select(Strings2.LibraryNameFilter() & CsvFormatter.QuoteFilterValue(destinationLibrary.Name), Strings2.NameColumn())
                                ' As with content types, the section is written unless both
                                ' libraries have no columns.
                                If sourceColumns.Length > 0 Or destinationColumns.Length > 0 Then
                                    maxColumns = 0
                                    sourceColumnCount = sourceColumns.Length
                                    destinationColumnCount = destinationColumns.Length
                                    Try
                                        e.AddRow(New Object() {Strings2.ColumnsHeading(), Strings2.ColumnsSubHeading(), Strings2.ColumnsSubHeading()}, True, False, False, "")
                                        ' Rows are padded and paired by position in the same way
                                        ' as content types. For example, 2 source and 4
                                        ' destination columns give 4 rows.
                                        maxColumns = Math.Max(CLng(sourceColumns.Length), CLng(destinationColumns.Length))
                                        For columnIndex = 0 To CInt(maxColumns - 1)
                                            sourceColumnText = String.Empty
                                            sourceColumn = Nothing
                                            destinationColumnText = String.Empty
                                            destinationColumn = Nothing
                                            If columnIndex < sourceColumnCount Then
                                                sourceColumn = CType(sourceColumns(columnIndex), LibrarySettings.LibraryColumnRow)
                                            End If
                                            If columnIndex < destinationColumnCount Then
                                                destinationColumn = CType(destinationColumns(columnIndex), LibrarySettings.LibraryColumnRow)
                                            End If
                                            If sourceColumn IsNot Nothing Then
                                                ' The cell text is the column name followed by its
                                                ' type, placed between the open and close bracket
                                                ' strings.
                                                sourceColumnText = CStr(sourceColumn(Strings2.NameColumn()) & Strings2.TypeOpenBracket() & sourceColumn(Strings2.TypeColumn()) & Strings2.TypeCloseBracket())
                                            End If
                                            If destinationColumn IsNot Nothing Then
                                                destinationColumnText = CStr(destinationColumn(Strings2.NameColumn()) & Strings2.TypeOpenBracket() & destinationColumn(Strings2.TypeColumn()) & Strings2.TypeCloseBracket())
                                            End If
                                            ' The first cell is left empty so the column entries
                                            ' line up under the section heading.
                                            e.AddRow(New Object() {"", sourceColumnText, destinationColumnText}, False, False, False, "")
                                        Next
                                    Catch ex As Exception
                                        ' Unlike content types, a failure here is only logged,
                                        ' and the list stops at the failing row.
                                        LogManager.GetLogger().WriteToLog(Strings2.LogCategory(), Strings2.LogSource(), Strings2.ColumnsErrorText(), ex.Message)
                                    Finally
                                        ' Clears the references whether the loop ended normally or
                                        ' was cut short by an error.
                                        sourceColumn = Nothing
                                        destinationColumn = Nothing
                                    End Try
                                End If
                                sourceColumns = Nothing
                                destinationColumns = Nothing
                            End If
                        Next
                    End If
                Else
                    ' Reached when the job settings file is missing or could not be read, and only
                    ' this single message row is written.
                    e.AddRow(New Object() {Strings2.NoSettingsFoundText()}, True, False, False, "")
                End If
                ' Reached only if nothing above threw. On an outer failure, both this call and the
                ' progress update are skipped.
                e.OnEndPage()
                ' Adds 100 to the progress under the builder's ProcessText once the page is
                ' complete.
                ProgressReporter.IncrementProgress(e.ProcessText, 100)
            Catch ex As Exception
                ' An error reaching this point is only logged, and no row tells the reader that
                ' the report is incomplete.
                LogManager.GetLogger().WriteToLog(Strings2.LogCategory(), Strings2.LogSource(), ex.Message)
            Finally
                logStore = Nothing
                ' OnEnd runs on every path, including after an exception, which keeps the
                ' builder's calls paired with the OnPrepare call above.
                e.OnEnd()
            End Try
        End Sub
#End Region

    End Class
#End Region
End Namespace
