' Rebuilds a finished task's result page from XML files in the activity log folder and streams it
' row by row into an IActivityHandler. LoadTaskResults fills the data sets of a blank
' TaskRunnerCore from up to three files, then renders up to three sections in order: the task
' summary from the process-count set, the source-to-destination library pairs with their content
' types and fields from the library settings, and the user mapping table. Every row goes through
' loader.AddRow between OnPrepare and OnEnd. Errors are logged through ErrorLog, and most are
' caught close to where they happen so one bad row or section does not stop the others.
Imports Pelvera.XPlica.UIManagement
Imports Pelvera.XPlica.Exporting.Common
Imports System.IO
Imports Pelvera.XPlica.Exporting.ProcessManagement
Imports Pelvera.XPlica.Exporting.ProcessManagement.TaskRunnerCore
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Schema
Imports Pelvera.XPlica.Exporting.Schema.ExportProcessResult

Namespace Pelvera.XPlica.UIManagement

Partial Public Class TaskActivityViewer
    Inherits TaskActivityViewerBase

#Region " Methods "

#Region " Load "

    ''' <summary>
    ''' Calls loader.OnPrepare first, loader.OnEndPage and a 100 percent status update only after
    ''' all sections render, and loader.OnEnd in every case, even when an exception escapes the
    ''' body.
    ''' </summary>
    Private Sub LoadTaskResults(ByVal loader As IActivityHandler)
        Dim handler As TaskRunnerCore = Nothing
        ' Whether the page is rendered depends only on this flag, which is set after the
        ' process-count file loads; when that file is absent the page shows just the S390 row.
        Dim IsProcessCountExist As Boolean = False
        Try
            loader.OnPrepare()
            Try
                ' Built with empty strings, False flags and Nothing arguments; here the instance
                ' only holds the three data sets that ReadXml fills.
                handler = New TaskRunnerCore("", "", False, False, False, Nothing, Nothing, False, _
                                             Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Default, _
                                             Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Default, _
                                             Nothing, Nothing)
                ' Each file path is the activity log folder joined directly to a file-name
                ' constant, so ActivityLogPath must already end with whatever separator the
                ' constants expect.
                Dim resultXMLFilePath As String = Me.ActivityLogPath & S525
                If File.Exists(resultXMLFilePath) Then
                    handler.ListItemProcessCountSet.ReadXml(resultXMLFilePath)
                    ' The flag is set before the other two files load, so if a later ReadXml
                    ' throws, the inner catch reports it and the summary is still rendered from
                    ' whatever did load.
                    IsProcessCountExist = True
                End If
                Dim librarySettingXMLFilePath As String = Me.ActivityLogPath & S521
                If File.Exists(librarySettingXMLFilePath) Then
                    handler.LibrarySettingsSet.ReadXml(librarySettingXMLFilePath)
                End If
                Dim mappingXMLPath As String = Me.ActivityLogPath & S522
                If File.Exists(mappingXMLPath) Then
                    handler.MappingDataSet.ReadXml(mappingXMLPath)
                End If
            Catch ex As Exception
                ' A load failure is logged and also shown to the user as a single heading row, and
                ' execution then continues into rendering.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(S41, S121, ex.Message)
                loader.AddRow(New Object() {ex.Message}, True, False, False, "")
            End Try
            If IsProcessCountExist Then
                Dim listProcessStatisticsTable As ListProcessStatisticsDataTable = handler.ListItemProcessCountSet.ListProcessStatistics
                Dim detailsDataTable As TaskProcessDetailsDataTable = handler.ListItemProcessCountSet.TaskProcessDetails
                Dim detailsRow As TaskProcessDetailsRow = Nothing
                ' The summary block is drawn only when exactly one details row exists; with zero
                ' rows or several, it is skipped and the library and mapping sections still
                ' follow.
                If detailsDataTable.Rows.Count = 1 Then
                    detailsRow = CType(detailsDataTable.Rows(0), TaskProcessDetailsRow)
                    If detailsRow IsNot Nothing Then
                        Dim HasActivityError As Boolean = detailsRow.DoesContainExtractionError
                        Dim ErrorCount As Integer = detailsRow.TotalTaskErrorCount
                        ' A null DoesMetadataFileExist column falls back to an empty string, which
                        ' never equals sT, so HasMetadataFile stays False and the status and log
                        ' rows below are omitted.
                        Dim doesMetadataFileExist As String = String.Empty
                        If Not detailsRow.IsDoesMetadataFileExistNull Then
                            doesMetadataFileExist = detailsRow.DoesMetadataFileExist
                        End If
                        Dim HasMetadataFile As Boolean = IIf(doesMetadataFileExist = sT, True, False)
                        loader.AddRow(New Object() {S567}, True, False, False, "")
                        loader.AddRow(New Object() {"", S29101, S29100}, True, False, False, "")
                        ' Both user names default to S564 and are replaced only when the column is
                        ' non-null, so the two rows always show some value.
                        Dim source As String = S564
                        Dim destination As String = S564
                        If Not detailsRow.IsSourceDomainUserNameNull Then
                            source = detailsRow.SourceDomainUserName
                        End If
                        If Not detailsRow.IsDestinationDomainUserNameNull Then
                            destination = detailsRow.DestinationDomainUserName
                        End If
                        loader.AddRow(New Object() {"", S29201, source}, False, False, False, "")
                        loader.AddRow(New Object() {"", S29202, destination}, False, False, False, "")
                        ' The batch-file row appears only for tasks whose TaskType equals S607Key;
                        ' a null column shows as an empty string.
                        If Me.TaskType = S607Key Then
                            Dim doesBatchFileExist As String = String.Empty
                            If Not detailsRow.IsDoesBatchFileExistNull Then
                                doesBatchFileExist = detailsRow.DoesBatchFileExist
                            End If
                            loader.AddRow(New Object() {"", S29102, doesBatchFileExist}, False, False, False, "")
                        End If

                        loader.AddRow(New Object() {"", S33816, doesMetadataFileExist}, False, False, False, "")
                        ' When the metadata file exists, the status reads S664 if
                        ' DoesContainExtractionError is set and S333 otherwise. The next row then
                        ' shows either the error log path (ActivityLogPath & S524, the only row
                        ' passing True as its second flag) or S665.
                        If HasMetadataFile Then
                            loader.AddRow(New Object() {"", S29103, IIf(HasActivityError, S664, S333)}, False, False, False, "")
                            If HasActivityError Then
                                loader.AddRow(New Object() {"", S838, Me.ActivityLogPath & S524}, True, True, False, "")
                            Else
                                loader.AddRow(New Object() {"", S838, S665}, False, False, False, "")
                            End If
                        End If
                        loader.AddRow(New Object() {""}, False, False, False, "")
                    End If
                End If

                ' The library section is attempted whenever the set object exists, even if its
                ' file was missing; an unloaded set simply has no ExportLibraryPair rows, so
                ' nothing beyond this check is drawn.
                If handler.LibrarySettingsSet IsNot Nothing Then
                    Dim exportLibraryPairdataTable As LibrarySettings.ExportLibraryPairDataTable = handler.LibrarySettingsSet.ExportLibraryPair
                    Dim totalExportlibraryPair As Integer = exportLibraryPairdataTable.Rows.Count
                    Dim libraryDataTable As LibrarySettings.LibraryDataTable = handler.LibrarySettingsSet.Library
                    Dim contentTypeDataTable As LibrarySettings.ContentTypeDataTable = handler.LibrarySettingsSet.ContentType
                    Dim libraryColumnDataTable As LibrarySettings.LibraryColumnDataTable = handler.LibrarySettingsSet.LibraryColumn
                    Dim associatedFieldDataTable As LibrarySettings.AssociatedFieldDataTable = handler.LibrarySettingsSet.AssociatedField
                    Dim externalContentSet As LibrarySettings.ExternalContentTypeDataTable = handler.LibrarySettingsSet.ExternalContentType
                    Dim serialLibraryPairCount As Integer = 1
                    If totalExportlibraryPair > 0 Then
                        loader.AddRow(New Object() {S836, "", "", ""}, True, False, False, "")
                    End If
                    For Each pair As LibrarySettings.ExportLibraryPairRow In exportLibraryPairdataTable.Rows
                        Dim index As Integer = pair.ExportIndex
                        Dim sourceLibraryName As String = pair.SourceName
                        Dim destinationLibraryName As String = pair.DestinationName
                        ' Rows.Find looks up the Library table by its primary key. A pair is
                        ' rendered only when both names resolve, so pairs with an unknown library
                        ' are dropped silently.
                        Dim sourceLibrary As LibrarySettings.LibraryRow = libraryDataTable.Rows.Find(sourceLibraryName)
                        Dim destinationLibrary As LibrarySettings.LibraryRow = libraryDataTable.Rows.Find(destinationLibraryName)
                        If sourceLibrary IsNot Nothing AndAlso destinationLibrary IsNot Nothing Then
                            serialLibraryPairCount = index + 1
                            loader.AddRow(New Object() {CStr(serialLibraryPairCount) & S833, sourceLibraryName, destinationLibraryName, pair.Remarks}, True, False, False, "")
                            ' The external content types are filtered by the pair's quoted
                            ' ExportIndex, while the destination content types are filtered by the
                            ' destination library name. Both are sorted by S716.
                            Dim exportExternalContentRows As DataRow() = externalContentSet.Select(S887 & Pelvera.Windows.Application.Text.StringFormat.Quotes(index), S716)
                            Dim contyeTypeRows As DataRow() = contentTypeDataTable.Select(S695 & Pelvera.Windows.Application.Text.StringFormat.Quotes(destinationLibrary.Name), S716)
                            Dim fieldRows As DataRow()
                            If exportExternalContentRows.Length > 0 Then
                                Dim destinationContentTypeNames As New List(Of String)
                                loader.AddRow(New Object() {S828, S834}, True, False, False, "")
                                loader.AddRow(New Object() {"", S716, S2678, S683}, True, False, False, "")
                                For Each dcontent As LibrarySettings.ContentTypeRow In contyeTypeRows
                                    destinationContentTypeNames.Add(dcontent.Name.ToLowerInvariant)
                                Next
                                For Each externalRow As LibrarySettings.ExternalContentTypeRow In exportExternalContentRows
                                    Try
                                        ' IIf evaluates both sT and sU every time; the chosen
                                        ' value only reports whether the external name is among
                                        ' the destination content types.
                                        Dim exists As String = IIf(destinationContentTypeNames.Contains(externalRow.Name.ToLowerInvariant), sT, sU)
                                        Dim sourceType As String = ""
                                        ' A Type value other than 0, 1 or 2 leaves the source type
                                        ' column empty rather than raising an error.
                                        Select Case externalRow.Type
                                            Case 0
                                                sourceType = S279
                                            Case 1
                                                sourceType = S22002
                                            Case 2
                                                sourceType = S148
                                        End Select
                                        loader.AddRow(New Object() {"", externalRow.Name, exists, sourceType}, False, False, False, "")
                                    Catch externalex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(S41, S121, externalex.Message)
                                    End Try
                                Next
                            End If
                            ' Associated fields use the same ExportIndex filter as the external
                            ' content types but are sorted by S22003. They are rendered whether or
                            ' not any external content rows matched.
                            fieldRows = associatedFieldDataTable.Select(S887 & Pelvera.Windows.Application.Text.StringFormat.Quotes(index), S22003)
                            If fieldRows.LongLength > 0 Then
                                loader.AddRow(New Object() {S5701, S23306}, True, False, False, "")
                                loader.AddRow(New Object() {"", S5702, S23306, S683}, True, False, False, "")
                                Dim IsRequired As Boolean = False
                                Dim sourceType As SourceType = SourceType.Field
                                Dim name As String
                                For Each fieldRow As LibrarySettings.AssociatedFieldRow In fieldRows
                                    Try
                                        IsRequired = fieldRow.Required
                                        sourceType = fieldRow.SourceType
                                        name = fieldRow.Name

                                        ' The field's Type is appended between S11313 and S132
                                        ' only when it is non-empty, matching how the source
                                        ' column and its type are always combined in the next row.
                                        If Not fieldRow.Type = String.Empty Then
                                            name &= S11313 & fieldRow.Type & S132
                                        End If
                                        ' Required fields get the S2543 suffix. The last column
                                        ' shows S22002 for SourceType.Field and S148 for every
                                        ' other source type.
                                        loader.AddRow(New Object() {"", _
                                                       fieldRow.SourceColumnName & S11313 & fieldRow.SourceColumnType & S132, _
                                                       name & IIf(IsRequired, S2543, ""), _
                                                       IIf(sourceType = Pelvera.XPlica.Exporting.ProcessManagement.SourceType.Field, S22002, S148)}, False, False, False, "")
                                    Catch ex As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(S41, S121, ex.Message)
                                    End Try
                                Next
                            End If
                        End If
                    Next
                End If
                If handler.MappingDataSet IsNot Nothing Then
                    Try
                        ' An exception anywhere in this block, for example when the named table
                        ' cannot be read, is logged under S560 instead of S121, and the page still
                        ' reaches OnEndPage.
                        Dim mappingDT As DataTable = handler.MappingDataSet.Tables.Item(S24244)
                        loader.AddRow(New Object() {S38212, "", "", ""}, True, False, False, "")
                        ' The S38212 heading is always written; an empty mapping table produces a
                        ' single S740 row instead of column headings.
                        If mappingDT.Rows.Count > 0 Then
                            loader.AddRow(New Object() {"", S33828, S33829, ""}, True, False, False, "")
                            For Each mapRow As DataRow In mappingDT.Rows
                                ' Each mapping row shows only the S829 and S831 columns; any other
                                ' columns in the table are ignored.
                                loader.AddRow(New Object() {"", mapRow(S829), mapRow(S831), ""}, False, False, False, "")
                            Next
                        Else
                            loader.AddRow(New Object() {"", S740, "", ""}, False, False, False, "")
                        End If
                    Catch userMappingex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(S41, S560, userMappingex.Message)
                    End Try
                End If
            Else
                ' Without the process-count file there is no summary, library or mapping output,
                ' only this single row.
                loader.AddRow(New Object() {S390}, True, False, False, "")
            End If
            ' These two calls are skipped if an exception reaches the outer catch, but OnEnd in
            ' the Finally block still runs.
            loader.OnEndPage()
            processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(S41, S121, ex.Message)
        Finally
            ' Clearing the reference drops the loaded data sets after rendering; the loader keeps
            ' only the rows it was given.
            handler = Nothing
            loader.OnEnd()
        End Try
    End Sub

#End Region


#End Region

End Class

End Namespace
