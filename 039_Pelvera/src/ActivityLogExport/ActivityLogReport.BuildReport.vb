' Writes a report of a finished export activity into a ReportBuilder, using up to three XML files
' found under ActivityLogPath. The files are loaded into the DataSets of a new ActivityLogStore.
' If the process summary file exists and loads, the method writes a status block, then each
' source/destination library pair with its external content types and associated fields, then the
' destination sites. If it does not, the method writes a single "no activity" row. The builder is
' driven in order: OnPrepare, then AddRow calls, then OnEndPage, then OnEnd in the Finally block.
Imports Pelvera.XPlica.Exporting.Schema
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ActivityLogExport
Partial Public Class ActivityLogReport
    Inherits AppHost.ExportTaskBase

    ''' <summary>
    ''' Each AddRow call passes an array of cells. A leading "" cell places the values in the column
    ''' under the preceding title row.
    ''' </summary>
    Private Sub BuildReport(ByVal e As ReportBuilder)

        ' Declared outside the Try blocks so that the Finally block can drop the reference
        ' whatever happens.
        Dim o As ActivityLogStore = Nothing
        ' This flag gates almost the whole report. It becomes True only after the summary XML has
        ' been read without an exception.
        Dim hasImportLogFile As Boolean = False

        Try
            ' Called before any row is added, so the builder is ready before the first AddRow.
            e.OnPrepare()

            Try

                ' The store is built with empty names and default authentication. Here it serves
                ' only as the owner of the three DataSets that are filled below.
                o = New ActivityLogStore("", "", Nothing, Nothing, SPAuthenticationMode.Default, SPAuthenticationMode.Default)
                ' The path is built by plain concatenation, so ActivityLogPath needs its trailing
                ' separator for the file to be found.
                Dim location As String = ActivityLogPath & GlobalConfig.ExportProcessSummaryFileName
                If IO.File.Exists(location) Then
                    ' If this ReadXml throws, the catch below is reached, hasImportLogFile stays
                    ' False, and the source and destination files are not read.
                    o.ImportProcessResultDataSet.ReadXml(location)
                    hasImportLogFile = True
                End If

                ' A missing source or destination file is not an error; the matching DataSet is
                ' left as it is.
                location = ActivityLogPath & GlobalConfig.SourceConfiguraionFileName
                If IO.File.Exists(location) Then
                    o.SourceConfigurationDataSet.ReadXml(location)
                End If

                location = ActivityLogPath & GlobalConfig.DestinationConfiguraionFileName
                If IO.File.Exists(location) Then
                    o.DestinationConfigurationDataSet.ReadXml(location)
                End If
            Catch ex As Exception
                ' A load failure is both logged and shown as a one-cell row, so the report states
                ' why its content is missing.
                Logging.LogManager.GetLogger().WriteToLog(My.Resources.LogSource, My.Resources.LogScannerActivity, ex.Message)
                e.AddRow(New Object() {ex.Message}, True, False, False, "")
            End Try

            If hasImportLogFile Then

                Dim label As ExportProcessResult.ListProcessStatisticsDataTable = o.ImportProcessResultDataSet.ListProcessStatistics
                Dim processStatus As ExportProcessResult.TaskProcessDetailsDataTable = o.ImportProcessResultDataSet.TaskProcessDetails

                Dim processStausData As ExportProcessResult.TaskProcessDetailsRow = Nothing

                ' The status block is written only when there is exactly one TaskProcessDetails
                ' row. With zero rows or several rows it is skipped, but the library and site
                ' sections are still written.
                If processStatus.Rows.Count = 1 Then
                    processStausData = processStatus.Rows(0)

                    If Object.ReferenceEquals(processStausData, Nothing) = False Then

                        ' These two columns are read directly. The nullable string columns below
                        ' are each guarded by their Is...Null check first.
                        Dim containExtractionError As Boolean = processStausData.DoesContainExtractionError
                        Dim TotalTaskErrorCount As Int32 = processStausData.TotalTaskErrorCount
                        Dim doesMetadataFileExist As String = String.Empty
                        If processStausData.IsDoesMetadataFileExistNull = False Then
                            doesMetadataFileExist = processStausData.DoesMetadataFileExist
                        End If

                        ' This is True only when the stored text equals the My.Resources.True
                        ' string under VB's = comparison. For example, a null column leaves
                        ' doesMetadataFileExist empty, so includeMetadata is False.
                        Dim includeMetadata As Boolean = CType(CType(IIf(doesMetadataFileExist = My.Resources.True, True, False), System.Object), System.Boolean)

                        e.AddRow(New Object() {My.Resources.scanner_activity_instructions}, True, False, False, "")
                        e.AddRow(New Object() {"", My.Resources.scanner_activity, My.Resources.BackupRestoreText}, True, False, False, "")

                        ' These default to the resource's "empty" text when the user-name columns
                        ' are null.
                        Dim Sourcedomain As String = My.Resources.empty
                        Dim Destinationdomain As String = My.Resources.empty
                        If processStausData.IsSourceDomainUserNameNull = False Then
                            Sourcedomain = processStausData.SourceDomainUserName
                        End If
                        If processStausData.IsDestinationDomainUserNameNull = False Then
                            Destinationdomain = processStausData.DestinationDomainUserName
                        End If
                        e.AddRow(New Object() {"", My.Resources.SourceDomainUser, Sourcedomain}, False, False, False, "")
                        e.AddRow(New Object() {"", My.Resources.DestinationDomainUser, Destinationdomain}, False, False, False, "")

                        ' The batch-file row appears only when TaskType is exactly the literal
                        ' "Migration".
                        If TaskType = "Migration" Then
                            Dim doesBatchFileExist As String = String.Empty
                            If processStausData.IsDoesBatchFileExistNull = False Then
                                doesBatchFileExist = processStausData.DoesBatchFileExist
                            End If
                            e.AddRow(New Object() {"", My.Resources.does_batch_file_exists_title, doesBatchFileExist}, False, False, False, "")
                        End If

                        e.AddRow(New Object() {"", My.Resources.does_metadata_file_exists_title, doesMetadataFileExist}, False, False, False, "")

                        ' The extraction-error rows depend on the metadata file being reported
                        ' present. If it contains errors, the row shows the full metadata file
                        ' path and sets the two extra flags to True. Otherwise it shows the
                        ' File_not_exist text.
                        If includeMetadata Then
                            e.AddRow(New Object() {"", My.Resources.does_metadata_file_contains_extraction_error_title, IIf(containExtractionError, My.Resources.ExtractionErrorsAvailable, My.Resources.ExtractionErrorsNotAvailable)}, False, False, False, "")
                            If containExtractionError Then
                                e.AddRow(New Object() {"", My.Resources.ExtractionError_title, ActivityLogPath & GlobalConfig.MetadataFileName}, True, True, False, "")
                            Else
                                e.AddRow(New Object() {"", My.Resources.ExtractionError_title, My.Resources.File_not_exist}, False, False, False, "")
                            End If
                        End If

                        ' Blank spacer row between the status block and the library section.
                        e.AddRow(New Object() {""}, False, False, False, "")
                    End If
                End If

                If Not o.SourceConfigurationDataSet Is Nothing Then
                    Dim sourceConfigurationDataTable As LibrarySettings.ExportLibraryPairDataTable = o.SourceConfigurationDataSet.ExportLibraryPair
                    Dim row As LibrarySettings.ExportLibraryPairRow
                    Dim i As Integer = 0, exportIndex As Integer
                    Dim sourceName As String, destinationName As String
                    Dim sourceNode As LibrarySettings.LibraryRow, destinationNode As LibrarySettings.LibraryRow
                    Dim Count As Integer = sourceConfigurationDataTable.Rows.Count
                    Dim libraryDataTable As LibrarySettings.LibraryDataTable = o.SourceConfigurationDataSet.Library
                    Dim ContentTypeDataTable As LibrarySettings.ContentTypeDataTable = o.SourceConfigurationDataSet.ContentType
                    Dim ColumnDataTable As LibrarySettings.LibraryColumnDataTable = o.SourceConfigurationDataSet.LibraryColumn
                    Dim AssociatedFieldDataTable As LibrarySettings.AssociatedFieldDataTable = o.SourceConfigurationDataSet.AssociatedField
                    Dim ExternalContentTypeDataTable As LibrarySettings.ExternalContentTypeDataTable = o.SourceConfigurationDataSet.ExternalContentType
                    Dim libRowCount As Integer = 1
                    ' The libraries title row is written only when at least one export pair
                    ' exists.
                    If Count > 0 Then
                        e.AddRow(New String() {My.Resources.scanner_libs, "", "", ""}, True, False, False, "")
                    End If
                    For Each row In sourceConfigurationDataTable.Rows
                        exportIndex = row.ExportIndex

                        sourceName = row.SourceName
                        destinationName = row.DestinationName
                        ' Rows.Find looks up the Library table by its primary key, so that table
                        ' needs a key on the library name. A pair is skipped without any message
                        ' if either its source or its destination library is not found.
                        sourceNode = libraryDataTable.Rows.Find(sourceName)
                        destinationNode = libraryDataTable.Rows.Find(destinationName)
                        If Not sourceNode Is Nothing AndAlso Not destinationNode Is Nothing Then
                            ' Numbering comes from the stored ExportIndex, not from the loop
                            ' position. ExportIndex 0 prints "1. ", and skipped pairs leave gaps
                            ' in the numbers.
                            libRowCount = exportIndex + 1
                            e.AddRow(New String() {CType(libRowCount, String) & ". ", sourceName, destinationName, row.Remarks}, True, False, False, "")
                            ' The filter is the resource prefix plus the escaped export index. The
                            ' second argument of DataTable.Select is the sort order.
                            Dim extenralcontentType() As DataRow = ExternalContentTypeDataTable.Select(My.Resources.Exportspositives & RemotingHelpers.CsvFormatter.EscapeFilterValue(exportIndex), My.Resources.SelectExpression)
                            ' Content types are selected by the destination library's name. They
                            ' are used only to test whether each external content type exists
                            ' there.
                            Dim ContentTypes() As DataRow = ContentTypeDataTable.Select(My.Resources.ContentTypeSelectExpression & RemotingHelpers.CsvFormatter.EscapeFilterValue(destinationNode.Name), My.Resources.SelectExpression)
                            If extenralcontentType.Length > 0 Then
                                Dim externaltypenames As String = CType(My.Resources.whiteSpace, String)

                                Dim ContentTypeNames As List(Of String) = New List(Of String)

                                e.AddRow(New String() {My.Resources.ExternalContentType_list_title, My.Resources.Column_Mapping}, True, False, False, "")
                                e.AddRow(New String() {"", My.Resources.SelectExpression, My.Resources.SourcecontentType_aftermapping, My.Resources.SourceSelectcontentTypeDataType}, True, False, False, "")
                                For Each ContentType As LibrarySettings.ContentTypeRow In ContentTypes
                                    ContentTypeNames.Add(ContentType.Name.ToLowerInvariant)
                                Next
                                For Each data As LibrarySettings.ExternalContentTypeRow In extenralcontentType

                                    Try
                                        Dim Existencelabel As String
                                        Dim datatypelabel As String

                                        Existencelabel = IIf(ContentTypeNames.Contains(data.Name.ToLowerInvariant), My.Resources.True, My.Resources.False)

                                        datatypelabel = ""
                                        ' Type codes 0, 1 and 2 map to the BDC, SFDB and CSV
                                        ' labels. Any other code leaves the type cell blank.
                                        Select Case data.Type
                                            Case 0
                                                datatypelabel = My.Resources.ExternalContentTypeBDC
                                            Case 1
                                                datatypelabel = My.Resources.ExternalContentTypeSFDB
                                            Case 2
                                                datatypelabel = My.Resources.ExternalContentTypeCSV
                                        End Select
                                        e.AddRow(New String() {"", data.Name, Existencelabel, datatypelabel}, False, False, False, "")

                                    Catch ex As Exception
                                        ' A failing row is logged and left out of the report, and
                                        ' the loop continues with the next external content type.
                                        Logging.LogManager.GetLogger().WriteToLog(My.Resources.LogSource, My.Resources.LogScannerActivity, ex.Message)
                                    End Try
                                Next
                            End If
                            ' Associated fields are selected with the same export-index filter and
                            ' sorted by AssociatedFieldSelectExpression.
                            Dim associatedFields() As DataRow = AssociatedFieldDataTable.Select(My.Resources.Exportspositives & RemotingHelpers.CsvFormatter.EscapeFilterValue(exportIndex), My.Resources.AssociatedFieldSelectExpression)
                            Dim isAssociatedFieldAdded As Boolean = False
                            If associatedFields.Length > 0 Then
                                Dim isRequired As Boolean = False
                                Dim isReadOnly As Boolean = False
                                Dim sourceFieldType As SourceType = SourceType.Database
                                Dim columnName As String
                                Dim columnsrcType As String
                                Dim associatedFieldName As String
                                e.AddRow(New String() {My.Resources.AssociatedField_list_title, My.Resources.AssociatedField_Column_Mapping}, True, False, False, "")
                                e.AddRow(New String() {"", My.Resources.SourceFieldcolumn_berforemapping, My.Resources.SourceFieldcolumn_berforemapping, My.Resources.SourceSelectcontentTypeDataType}, True, False, False, "")
                                isAssociatedFieldAdded = True
                                For Each data As LibrarySettings.AssociatedFieldRow In associatedFields
                                    Try
                                        isRequired = data.Required
                                        ' sourceFieldType, isRequired and associatedFieldName are
                                        ' reassigned for every row, so no value carries over from
                                        ' the previous field.
                                        sourceFieldType = data.SourceType
                                        associatedFieldName = data.Name
                                        Dim types As String = data.Type
                                        If types <> String.Empty Then
                                            ' When a type is present it is appended in the form
                                            ' name, separator, type, StringForType2. For example,
                                            ' "Title" with type "Text" becomes "Title" & separator
                                            ' & "Text" & StringForType2.
                                            associatedFieldName = associatedFieldName & My.Resources.StringForTypeSeparator & types & My.Resources.StringForType2
                                        End If
                                        columnName = data.SourceColumnName
                                        columnsrcType = data.SourceColumnType
                                        ' A required field gets the whiteSpace resource appended
                                        ' to its name. The last cell shows SFDB for a Database
                                        ' source and CSV for any other source type.
                                        e.AddRow(New String() {"", (columnName & My.Resources.StringForTypeSeparator & columnsrcType & My.Resources.StringForType1), associatedFieldName & IIf(isRequired, My.Resources.whiteSpace, ""), IIf(sourceFieldType = SourceType.Database, My.Resources.ExternalContentTypeSFDB, My.Resources.ExternalContentTypeCSV)}, False, False, False, "")
                                    Catch ex As Exception
                                        ' As with external content types, a bad associated-field
                                        ' row is logged and skipped.
                                        Logging.LogManager.GetLogger().WriteToLog(My.Resources.LogSource, My.Resources.LogScannerActivity, ex.Message)
                                    End Try
                                Next
                            End If
                        End If
                    Next
                End If
                If Not o.DestinationConfigurationDataSet Is Nothing Then
                    Try
                        ' Tables(name) returns Nothing when the table is absent. The failure then
                        ' occurs at .Rows after the sites title row has been written, and it is
                        ' logged under LogDestinationSites.
                        Dim destinationConfigurationDataTable As DataTable = o.DestinationConfigurationDataSet.Tables(My.Resources.DestinationConfiguration)
                        e.AddRow(New String() {My.Resources.scanner_sites, "", "", ""}, True, False, False, "")
                        If destinationConfigurationDataTable.Rows.Count > 0 Then
                            e.AddRow(New String() {"", My.Resources.SelectColSource, My.Resources.selectcoldestination, ""}, True, False, False, "")
                            For Each row As DataRow In destinationConfigurationDataTable.Rows
                                ' Path and ObjectURI are passed as raw column values, which is why
                                ' this row uses an Object array.
                                e.AddRow(New Object() {"", row(My.Resources.PathProperty), row(My.Resources.ObjectURIProperty), ""}, False, False, False, "")
                            Next
                        Else
                            ' An empty destination table still produces a placeholder row under
                            ' the sites title.
                            e.AddRow(New String() {"", My.Resources.NoSourceSiteScanned, "", ""}, False, False, False, "")
                        End If
                    Catch ex As Exception
                        Logging.LogManager.GetLogger().WriteToLog(My.Resources.LogSource, My.Resources.LogDestinationSites, ex.Message)
                    End Try
                End If

            Else
                ' Without a loaded summary file, nothing from the source or destination
                ' configuration is reported, even if those files exist.
                e.AddRow(New Object() {My.Resources.NoScannerActivity}, True, False, False, "")
            End If

            ' OnEndPage and the 100 percent progress update run only when no exception reached the
            ' outer catch.
            e.OnEndPage()
            ProgressReporter.EndProgressTracking(e.ProcessText, 100)
        Catch ex As Exception
            ' The outer catch only logs the error; no row is added, so the report simply ends
            ' where the failure happened.
            Logging.LogManager.GetLogger().WriteToLog(My.Resources.LogSource, My.Resources.LogScannerActivity, ex.Message)
        Finally
            o = Nothing
            ' OnEnd runs on success and on failure alike, so the builder is closed even when
            ' OnEndPage was skipped.
            e.OnEnd()
        End Try

    End Sub

End Class
End Namespace
