' Builds an export task's activity log report by reading up to three XML files from
' ActivityLogPath into the datasets held by an ActivityLogStore, then writing their contents as
' rows through a ReportWriter. The writer is driven in a fixed order: OnPrepare, then AddRow calls
' for the task summary, each library pair and the project settings, then OnEndPage, and OnEnd from
' the Finally block. All report sections depend on the export process file having been read;
' without it a single message row is written instead. Errors are logged through the LogManager and
' skip either one row, the project settings section, or everything after the step that failed.
Imports ExportWizard
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.XPlica.Exporting.Schema
Imports Pelvera.XPlica.Exporting.Schema.LibrarySettings

Namespace ActivityLogExport
    Partial Public Class ActivityLogReport2
        Inherits AppHost.ExportTaskBase


        ''' <summary>
        ''' Calls OnPrepare on the writer at the start and OnEnd in Finally, so OnEnd runs even when
        ''' OnPrepare or any later step throws.
        ''' </summary>
        Private Sub ExportActivityLog(ByVal activityLogWriter As ReportWriter)

            ' Declared outside the inner Try so the report body and the Finally block can still
            ' see it. It stays Nothing if the constructor throws.
            Dim spContext As ActivityLogStore = Nothing
            ' Set only after the export process XML has been read. It is the single switch between
            ' the full report and the fallback row written in the Else branch.
            Dim exportProcessFileLoaded As Boolean = False
            Try

                activityLogWriter.OnPrepare()

                Try
                    ' The store is used here only as a holder for the three datasets filled from
                    ' files. It gets empty connection values and default authentication modes.
                    spContext = New ActivityLogStore("", "", Nothing, Nothing, SPAuthenticationMode.Default, SPAuthenticationMode.Default)
                    ' Each path is a plain string concatenation, so any directory separator must
                    ' come from ActivityLogPath or from the suffix.
                    Dim exportProcessDocumentFilePath As String = ActivityLogPath & Strings2.hht()
                    Dim librarySettingsDocumentFilePath As String = ActivityLogPath & Strings2.hhu()
                    Dim projectSettingsFilePath As String = ActivityLogPath & Strings2.hhv()

                    ' A missing export process file is not an error. The flag stays False and the
                    ' report falls through to the Else branch.
                    If System.IO.File.Exists(exportProcessDocumentFilePath) Then
                        spContext.GetExportProcessResult().ReadXml(exportProcessDocumentFilePath)
                        exportProcessFileLoaded = True
                    End If

                    'Reads the XML data to the Library Settings Dataset Instance
                    If System.IO.File.Exists(librarySettingsDocumentFilePath) = True Then
                        ' A missing settings file is skipped silently. Its dataset is then used
                        ' with whatever it already holds, which the count checks below allow for.
                        spContext.GetTaskLibrarySettings().ReadXml(librarySettingsDocumentFilePath)
                    End If
                    If System.IO.File.Exists(projectSettingsFilePath) Then
                        spContext.ProjectSettingsData().ReadXml(projectSettingsFilePath)
                    End If

                Catch ex As System.Exception
                    ' The message is both logged and written as a report row. If the export
                    ' process file was read before a later read failed, the flag is already True
                    ' and the report body still runs.
                    Call Logging.LogManager.GetLogger().WriteToLog(Strings2.hfp(), Strings2.hhw(), ex.Message)
                    activityLogWriter.AddRow(New Object() {ex.Message}, True, False, False)
                End Try
                ' When the constructor failed, spContext is Nothing but this flag is False, so the
                ' body that dereferences spContext is never reached.
                If exportProcessFileLoaded Then
                    ''Get The DataTables(Export Process Result and Library Settings) 
                    Dim listProcessStatisticsDt As ExportProcessResult.ListProcessStatisticsDataTable = spContext.GetExportProcessResult().ListProcessStatistics
                    Dim taskProcessDetailsDt As ExportProcessResult.TaskProcessDetailsDataTable = spContext.GetExportProcessResult().TaskProcessDetails
                    Dim taskProcessDetailsDr As ExportProcessResult.TaskProcessDetailsRow = Nothing
                    ' Assigning Nothing to value types gives 0 and False.
                    Dim totalTaskErrorCount As Integer = Nothing
                    Dim transferErr As Boolean = Nothing
                    Dim taskCompleteReport As Boolean = Nothing
                    Dim sourceDomainUser As String = Nothing
                    Dim destinationDomainUser As String = Nothing
                    ' The task summary is written only when the table has exactly one row. Zero
                    ' rows or several rows skip the whole summary without any message.
                    If taskProcessDetailsDt.Rows.Count = 1 Then

                        taskProcessDetailsDr = CType(taskProcessDetailsDt.Rows(0), ExportProcessResult.TaskProcessDetailsRow)

                        If taskProcessDetailsDr IsNot Nothing Then
                            transferErr = taskProcessDetailsDr.DoesContainExtractionError
                            totalTaskErrorCount = taskProcessDetailsDr.TotalTaskErrorCount
                            Dim isMetadataFProcessSuccessful As String = String.Empty
                            ' A null metadata flag leaves isMetadataFProcessSuccessful as the
                            ' empty string. That string is both printed below and tested in the
                            ' next step.
                            If taskProcessDetailsDr.IsDoesMetadataFileExistNull() = False Then
                                isMetadataFProcessSuccessful = taskProcessDetailsDr.DoesMetadataFileExist
                            End If
                            ' The transfer status rows further down appear only when the metadata
                            ' flag equals Strings2.dts(). This is the same value the content type
                            ' column uses for a match.
                            taskCompleteReport = CBool(IIf((isMetadataFProcessSuccessful = Strings2.dts()), True, False))
                            activityLogWriter.AddRow(New Object() {Strings2.hhx()}, True, False, False)
                            activityLogWriter.AddRow(New Object() {"", Strings2.hhy(), Strings2.hee()}, True, False, False)
                            ' Both users default to the Strings2.hhz() placeholder and are
                            ' replaced only by non-null row values.
                            sourceDomainUser = Strings2.hhz()
                            destinationDomainUser = Strings2.hhz()
                            If taskProcessDetailsDr.IsSourceDomainUserNameNull() = False Then
                                sourceDomainUser = taskProcessDetailsDr.SourceDomainUserName
                            End If
                            If taskProcessDetailsDr.IsDestinationDomainUserNameNull() = False Then
                                destinationDomainUser = taskProcessDetailsDr.DestinationDomainUserName
                            End If
                            activityLogWriter.AddRow(New Object() {"", Strings2.fpv(), sourceDomainUser}, False, False, False)
                            activityLogWriter.AddRow(New Object() {"", Strings2.fps(), destinationDomainUser}, False, False, False)

                            ' The batch file row applies only to the task type that matches
                            ' Strings2.ªΕ(). Other task types never show it.
                            If TaskType = Strings2.ªΕ() Then
                                Dim isBatchFProcessSuccessful As String = String.Empty
                                If taskProcessDetailsDr.IsDoesBatchFileExistNull() = False Then
                                    isBatchFProcessSuccessful = taskProcessDetailsDr.DoesBatchFileExist
                                End If
                                activityLogWriter.AddRow(New Object() {"", Strings2.hia(), isBatchFProcessSuccessful}, False, False, False)
                            End If
                            activityLogWriter.AddRow(New Object() {"", Strings2.hib(), isMetadataFProcessSuccessful}, False, False, False)


                            If taskCompleteReport = True Then
                                ' IIf evaluates both Strings2 calls and then picks one by
                                ' transferErr.
                                activityLogWriter.AddRow(New Object() {"", Strings2.hic(), IIf(transferErr, Strings2.hid(), Strings2.hie())}, False, False, False)
                                If transferErr Then
                                    ' On an extraction error, the row shows the path
                                    ' ActivityLogPath & Strings2.hig() instead of Strings2.hih(),
                                    ' and it also sets the second AddRow flag.
                                    activityLogWriter.AddRow(New Object() {"", Strings2.hif(), ActivityLogPath & Strings2.hig()}, True, True, False)
                                Else
                                    activityLogWriter.AddRow(New Object() {"", Strings2.hif(), Strings2.hih()}, False, False, False)
                                End If
                            End If
                            ' A blank row closes the task summary block before the library
                            ' sections.
                            activityLogWriter.AddRow(New Object() {""}, False, False, False)
                        End If

                    End If


                    ' This block runs even if the library settings file was absent. In that case
                    ' the pair table is likely empty, so no heading is written and the loop does
                    ' nothing.
                    If spContext.GetTaskLibrarySettings() IsNot Nothing Then
                        Dim exportLibraryPairDt As ExportLibraryPairDataTable = spContext.GetTaskLibrarySettings().ExportLibraryPair
                        Dim libPairsCount As Integer = 0
                        Dim noOfLibPairs As Integer = exportLibraryPairDt.Rows.Count
                        Dim libraryDt As LibrarySettings.LibraryDataTable = spContext.GetTaskLibrarySettings().Library
                        Dim listConTypeDt As ContentTypeDataTable = spContext.GetTaskLibrarySettings().ContentType
                        Dim libColumnDt As LibraryColumnDataTable = spContext.GetTaskLibrarySettings().LibraryColumn
                        Dim fieldDataTable As AssociatedFieldDataTable = spContext.GetTaskLibrarySettings().AssociatedField
                        Dim libournalDt As ExternalContentTypeDataTable = spContext.GetTaskLibrarySettings().ExternalContentType
                        Dim recordExportid As Integer
                        Dim dstnlibrary As String
                        Dim srclibraryrow As LibraryRow
                        Dim dstnlibraryrow As LibraryRow
                        ' The starting value is overwritten for every matched pair. The number
                        ' shown is always the pair's ExportIndex plus one: for example,
                        ' ExportIndex 0 prints as "1" followed by Strings2.hij().
                        recordExportid = 1
                        If noOfLibPairs > 0 Then
                            activityLogWriter.AddRow(New Object() {Strings2.hii(), "", "", ""}, True, False, False)
                        End If
                        For Each exportLibraryPairDr As ExportLibraryPairRow In exportLibraryPairDt.Rows
                            Dim id As Integer = exportLibraryPairDr.ExportIndex
                            Dim exportSourceName As String = exportLibraryPairDr.SourceName
                            dstnlibrary = exportLibraryPairDr.DestinationName
                            ' Rows.Find looks up by the Library table's primary key. It throws if
                            ' the table has none, and that exception escapes to the outer Catch
                            ' and ends the report body.
                            srclibraryrow = CType(libraryDt.Rows.Find(exportSourceName), LibraryRow)
                            dstnlibraryrow = CType(libraryDt.Rows.Find(dstnlibrary), LibraryRow)
                            ' A pair is skipped entirely, with no row or message, unless both its
                            ' source and destination libraries are present in the Library table.
                            If srclibraryrow IsNot Nothing AndAlso dstnlibraryrow IsNot Nothing Then
                                recordExportid = id + 1
                                activityLogWriter.AddRow(New Object() {CStr(recordExportid) & Strings2.hij(), exportSourceName, dstnlibrary, exportLibraryPairDr.Remarks}, True, False, False)


                                ' External content types are filtered by the pair's export index,
                                ' while content types on the next line are filtered by destination
                                ' library name. Both are sorted by Strings2.eev().
                                Dim selectedJournalAssoc As DataRow() = libournalDt.[Select](Strings2.hik() & RemotingHelpers.CsvFormatter.Quotes(id), Strings2.eev())

                                Dim selectedContpeAssoc As DataRow() = listConTypeDt.[Select](Strings2.hil() & RemotingHelpers.CsvFormatter.Quotes(dstnlibraryrow.Name), Strings2.eev())

                                ' The content type section, including its headings, appears only
                                ' for pairs that have external content type rows.
                                If selectedJournalAssoc.Length > 0 Then
                                    Dim conContTypeName As String = Strings2.ess()
                                    Dim newContTypeList As New List(Of String)()
                                    activityLogWriter.AddRow(New Object() {Strings2.him(), Strings2.hin()}, True, False, False)
                                    activityLogWriter.AddRow(New Object() {"", Strings2.eev(), Strings2.hio(), Strings2.hip()}, True, False, False)
                                    For Each contentTypeDr As ContentTypeRow In selectedContpeAssoc
                                        ' Names are lowered with ToLowerInvariant on both sides,
                                        ' so the match below ignores case and does not depend on
                                        ' the current culture.
                                        newContTypeList.Add(contentTypeDr.Name.ToLowerInvariant())
                                    Next
                                    For Each ExtenrnalContentTypeRow As ExternalContentTypeRow In selectedJournalAssoc

                                        ' A failure on one external content type row is logged and
                                        ' drops only that row. The loop goes on with the next row.
                                        Try
                                            Dim isConConType As String = CStr(IIf((newContTypeList.Contains(ExtenrnalContentTypeRow.Name.ToLowerInvariant())), Strings2.dts(), Strings2.dtu()))

                                            Dim contentTypeScope As String = ""

                                            ' Type values 0, 1 and 2 map to three scope labels.
                                            ' Any other value leaves the scope column empty.
                                            Select Case ExtenrnalContentTypeRow.Type

                                                Case 0
                                                    contentTypeScope = Strings2.hiq()
                                                Case 1
                                                    contentTypeScope = Strings2.fho()

                                                Case 2
                                                    contentTypeScope = Strings2.fmz()

                                            End Select
                                            activityLogWriter.AddRow(New Object() {"", ExtenrnalContentTypeRow.Name, isConConType, contentTypeScope}, False, False, False)


                                        Catch ex As System.Exception
                                            Call Logging.LogManager.GetLogger().WriteToLog(Strings2.hfp(), Strings2.hhw(), ex.Message)
                                        End Try

                                    Next
                                End If

                                ' Associated fields use the same Strings2.hik() filter prefix and
                                ' the same export index as the external content types, but they
                                ' are sorted by Strings2.hir().
                                Dim selectedColumn As DataRow() = fieldDataTable.[Select](Strings2.hik() & RemotingHelpers.CsvFormatter.Quotes(id), Strings2.hir())

                                Dim isReqHeaderWritten As Boolean = False

                                If selectedColumn.Length > 0 Then
                                    activityLogWriter.AddRow(New Object() {Strings2.his(), Strings2.hit()}, True, False, False)
                                    activityLogWriter.AddRow(New Object() {"", Strings2.hiu(), Strings2.hit(), Strings2.hip()}, True, False, False)

                                    isReqHeaderWritten = True
                                    ' These variables are declared once outside the loop and
                                    ' reassigned for every row, so a value can never carry over
                                    ' into the next row.
                                    Dim isFReqd As Boolean = False
                                    Dim isAutoPop As Boolean = False
                                    Dim srcType As SourceType = Nothing
                                    For Each libraryColumnDr As AssociatedFieldRow In selectedColumn
                                        Try
                                            isFReqd = libraryColumnDr.Required
                                            ' SourceType is stored as a number and cast to the
                                            ' enum, so the Property test below compares enum
                                            ' values.
                                            srcType = CType(libraryColumnDr.SourceType, SourceType)
                                            Dim libColumnName As String = libraryColumnDr.Name
                                            ' The type suffix is added only for a non-empty Type.
                                            ' For example, name "Title" with type "Text" becomes
                                            ' "Title" & Strings2.hiv() & "Text" & Strings2.esp().
                                            If Not libraryColumnDr.Type = String.Empty Then
                                                libColumnName = libColumnName & Strings2.hiv() & libraryColumnDr.Type & Strings2.esp()
                                            End If

                                            ' Required fields get the Strings2.ess() marker. The
                                            ' last column uses the same two labels as external
                                            ' content type scopes 1 and 2: Property gets fho and
                                            ' every other source type gets fmz.
                                            activityLogWriter.AddRow(New Object() {"", libraryColumnDr.SourceColumnName & Strings2.hiv() & libraryColumnDr.SourceColumnType & Strings2.esp(), libColumnName & IIf(isFReqd, Strings2.ess(), ""), IIf((srcType = SourceType.[Property]), Strings2.fho(), Strings2.fmz())}, False, False, False)
                                        Catch ex As System.Exception
                                            Call Logging.LogManager.GetLogger().WriteToLog(Strings2.hfp(), Strings2.hhw(), ex.Message)

                                        End Try
                                    Next

                                End If
                            End If
                        Next
                    End If

                    If spContext.ProjectSettingsData() IsNot Nothing Then
                        Try
                            Dim resultsTable As DataTable = spContext.ProjectSettingsData().Tables(Strings2.hiw())
                            activityLogWriter.AddRow(New Object() {Strings2.hix(), "", "", ""}, True, False, False)

                            If resultsTable.Rows.Count > 0 Then
                                activityLogWriter.AddRow(New Object() {"", Strings2.hiy(), Strings2.hiz(), ""}, True, False, False)

                                For Each row As DataRow In resultsTable.Rows

                                    ' Values are read by column name from each row and passed to
                                    ' the writer without conversion.
                                    activityLogWriter.AddRow(New Object() {"", row(Strings2.hja()), row(Strings2.hjb()), ""}, False, False, False)
                                Next
                            Else
                                ' An empty settings table still produces one row under the
                                ' heading, so the section is never left blank.
                                activityLogWriter.AddRow(New Object() {"", Strings2.hjc(), "", ""}, False, False, False)
                            End If
                        Catch ex As System.Exception
                            ' This handler logs under Strings2.hjd() rather than Strings2.hhw(),
                            ' which sets project settings failures apart from the other failures
                            ' in the log.
                            Call Logging.LogManager.GetLogger().WriteToLog(Strings2.hfp(), Strings2.hjd(), ex.Message)

                        End Try

                    End If
                Else
                    ' This is the only content written when the export process file was not
                    ' loaded, apart from an error row that the load Catch may already have added.
                    activityLogWriter.AddRow(New Object() {Strings2.hje()}, True, False, False)
                End If
                ' This step and the progress update are skipped when anything after the inner Try
                ' throws, because control jumps straight to the outer Catch.
                activityLogWriter.OnEndPage()
                ' The value 100 reports completion regardless of how many sections were actually
                ' written.
                ProgressReporter.ShowStatusText(activityLogWriter.ProcessText, 100)

            Catch ex As System.Exception
                Call Logging.LogManager.GetLogger().WriteToLog(Strings2.hfp(), Strings2.hhw(), ex.Message)
            Finally
                ' This only drops the local reference; nothing is disposed or closed on the store
                ' here.
                spContext = Nothing
                ' Placed in Finally so the writer is finished exactly once, whether the report
                ' completed, failed partway, or never got past OnPrepare.
                activityLogWriter.OnEnd()
            End Try

        End Sub
    End Class
End Namespace
