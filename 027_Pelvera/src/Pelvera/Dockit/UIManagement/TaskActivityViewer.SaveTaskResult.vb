' Builds a three-column report table from the task's saved XML logs and writes it to the given
' file as a spreadsheet. SaveTaskResult starts with a header row made from the column captions,
' then reads the task-result and task-execution files found under ActivityLogPath. It adds site,
' library and move-outcome rows from the task-result file, then a numbered block for each element
' of the execution file. Progress goes through processStatusUpdater from 0 up to 100 before the
' table is written. Any exception in the outer block is logged, no file is written, and the table
' is always disposed.
Imports Pelvera.Dockit.Importing
Imports Pelvera.Dockit.Importing.ProcessManagement
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.UIManagement

Partial Public Class TaskActivityViewer
    Inherits Pelvera.DMS.Controls.TaskActivityViewerBase

#Region "Save Task Result"

    ''' <summary>
    ''' FileName is the output path passed to OpenXmlManager.Write; nothing is written if any
    ''' earlier step throws, because control jumps to the outer Catch.
    ''' </summary>
    Private Sub SaveTaskResult(ByVal FileName As String)
        ' Set True only when the task-result file loads. It gates all report content, including
        ' the execution section, so an execution file alone produces just the error row.
        Dim restoredfiles As Boolean = False
        Dim results As DataTable = New DataTable
        Try
            processStatusUpdater.OnProcessStatusUpdate(UIMessages.TaskReportIndicator, 0)

            results.Columns.Add(EstablishConnectionCaption)
            results.Columns.Add(StageResultCaption)
            results.Columns.Add(StageDescriptionCaption)
            ' The first data row repeats the three column captions as its values, so it serves as
            ' the sheet's header line.
            Dim dummyRow As DataRow = results.NewRow

            dummyRow.Item(EstablishConnectionCaption) = EstablishConnectionCaption
            dummyRow.Item(StageResultCaption) = StageResultCaption
            dummyRow.Item(StageDescriptionCaption) = StageDescriptionCaption

            results.Rows.Add(dummyRow)

            Dim taskResultXml As XElement = Nothing
            Dim taskExecXml As XElement = Nothing
            ' The inner Try keeps a load failure from aborting the report. The message goes into
            ' the log and into the table's first column. If the result file loaded but the
            ' execution file failed, restoredfiles stays True and taskExecXml stays Nothing.
            Try
                Dim taskResultPath As String = Me.ActivityLogPath + UIMessages.DashedTaskResult
                If System.IO.File.Exists(taskResultPath) Then
                    taskResultXml = XElement.Load(taskResultPath)
                    restoredfiles = True
                End If
                Dim taskExecPath As String = Me.ActivityLogPath + UIMessages.DashedTaskExecution
                If System.IO.File.Exists(taskExecPath) Then
                    taskExecXml = XElement.Load(taskExecPath)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UIMessages.DeserializeTaskActivity, UIMessages.ReadTaskResult, ex.Message)
                AddRow(results, New Object() {ex.Message})
            End Try
            If restoredfiles Then
                Dim itemElements As IEnumerable(Of XElement) = taskResultXml.Elements
                ' Only direct child elements whose name equals LibraryPathVerification are taken.
                ' The site block below is produced only when exactly one such element exists; zero
                ' or duplicates skip it silently.
                Dim siteOutReportXml As IEnumerable(Of XElement) = itemElements.Where(Function(taskProcess As XElement) String.Equals(taskProcess.Name.ToString(), LibraryPathVerification))
                Dim libOutReportXml As IEnumerable(Of XElement) = taskResultXml.Elements.Where(Function(taskProcess As XElement) String.Equals(taskProcess.Name.ToString(), SiteConnectionearification))
                If siteOutReportXml.Count = 1 Then
                    Dim siteReportXml As XElement = siteOutReportXml.First()
                    If siteReportXml IsNot Nothing Then
                        ' These attribute strings are converted implicitly to Boolean and Integer.
                        ' A missing attribute or unconvertible text throws, which the outer Catch
                        ' logs, and then no file is written.
                        Dim siteConnected As Boolean = siteReportXml.Attribute(UIMessages.ConnectedDashedName).Value
                        Dim siteCreated As Integer = siteReportXml.Attribute(UIMessages.CreatedDashedName).Value
                        Dim docLibraryExist As Boolean = siteReportXml.Attribute(UIMessages.ExisitingDashedName).Value
                        ' Optional attributes fall back to an empty string, so the name cells are
                        ' blank rather than failing when the names were never recorded.
                        Dim requiredName As String = If(siteReportXml.Attribute(UIMessages.DashedRequiredName) Is Nothing, "", siteReportXml.Attribute(UIMessages.DashedRequiredName).Value)
                        Dim actualName As String = If(siteReportXml.Attribute(UIMessages.DashedActualName) Is Nothing, "", siteReportXml.Attribute(UIMessages.DashedActualName).Value)
                        ' True only when the required name equals UIMessages.RequiredNameNotSet.
                        ' It decides whether the connection status and message cells get the
                        ' not-attempted and not-connected texts or stay empty.
                        Dim ResultOfSiteConnectionValidation As Boolean = IIf((requiredName = UIMessages.RequiredNameNotSet) = True, True, False)
                        Dim SiteVerificationEmptyDashedFailure As MoveProcessResult
                        If siteReportXml.Attribute(UIMessages.ResultOfOperationDashedName) Is Nothing = True _
                            OrElse String.Equals(siteReportXml.Attribute(UIMessages.ResultOfOperationDashedName).Value, DockitResources.Empty) Then
                            SiteVerificationEmptyDashedFailure = CType(-1, MoveProcessResult)
                        Else
                            SiteVerificationEmptyDashedFailure = CType(Int32.Parse(siteReportXml.Attribute(UIMessages.ResultOfOperationDashedName).Value), MoveProcessResult)
                        End If
                        ' For the three copy-in task types, a site-connection block showing the
                        ' actual name comes before the verification block. All other task types
                        ' get only the verification block, which is identical in both branches.
                        If (MyBase.TaskType = AllListCopyinTask Or MyBase.TaskType = ReferenceListCopyinTask) _
                            Or (MyBase.TaskType = SiteCopyinTask) Then
                            AddRow(results, New Object() {UIMessages.SiteConnection, UIMessages.URLDefinedForSite, StageResultCaption})
                            AddRow(results, New Object() {"", UIMessages.SiteExistence, actualName})
                            AddRow(results, New Object() {UIMessages.SiteVerificationCaption, UIMessages.URLDefinedForSite, StageResultCaption})
                            AddRow(results, New Object() {"", UIMessages.SiteStatus, requiredName})
                            ' The nested IIf picks the status cell. A connected site gives
                            ' SiteConnect. An unconnected site with no required name set gives
                            ' SiteConnectNotAttempt. Otherwise the cell is empty.
                            AddRow(results, New Object() {"", UIMessages.SiteConnectionStatus, IIf(siteConnected, UIMessages.SiteConnect, IIf(ResultOfSiteConnectionValidation, UIMessages.SiteConnectNotAttempt, ""))})
                            If siteConnected Then
                                ' On success, the cell holds the path of the site-connection log
                                ' file built from ActivityLogPath rather than a message.
                                AddRow(results, New Object() {"", UIMessages.SiteConnectMessageCaption, ActivityLogPath + UIMessages.SiteConnectionLogFile})
                            Else
                                AddRow(results, New Object() {"", UIMessages.SiteConnectMessageCaption, IIf(ResultOfSiteConnectionValidation, UIMessages.SiteNotConnected, "")})
                            End If
                        Else
                            AddRow(results, New Object() {UIMessages.SiteVerificationCaption, UIMessages.URLDefinedForSite, StageResultCaption})
                            AddRow(results, New Object() {"", UIMessages.SiteStatus, requiredName})
                            AddRow(results, New Object() {"", UIMessages.SiteConnectionStatus, IIf(siteConnected, UIMessages.SiteConnect, IIf(ResultOfSiteConnectionValidation, UIMessages.SiteConnectNotAttempt, ""))})
                            If siteConnected Then
                                AddRow(results, New Object() {"", UIMessages.SiteConnectMessageCaption, ActivityLogPath + UIMessages.SiteConnectionLogFile})
                            Else
                                AddRow(results, New Object() {"", UIMessages.SiteConnectMessageCaption, IIf(ResultOfSiteConnectionValidation, UIMessages.SiteNotConnected, "")})
                            End If
                        End If
                        AddRow(results, New Object() {UIMessages.DocumentLibraryName, UIMessages.URLDefinedForSite, StageResultCaption})
                        ' Unlike the name attributes, these library attributes are read without a
                        ' null check, so their absence aborts the report through the outer Catch.
                        AddRow(results, New Object() {"", UIMessages.ExistingAttributeCaption, siteReportXml.Attribute(UIMessages.LibraryExistingDashedName).Value})
                        AddRow(results, New Object() {"", UIMessages.CreatedAttributeCaption, siteReportXml.Attribute(UIMessages.LibraryCreatedDashedName).Value})
                        AddRow(results, New Object() {""})
                        ' The move-result section needs a recorded result (not the -1 sentinel)
                        ' and a task type other than list delete or list update.
                        If CInt(SiteVerificationEmptyDashedFailure) <> -1 AndAlso (MyBase.TaskType <> AllListDeleteTask And MyBase.TaskType <> AllListUpdateTask) Then
                            AddRow(results, New Object() {MoveItemProcessResult, UIMessages.URLDefinedForSite, StageResultCaption})
                            Select Case SiteVerificationEmptyDashedFailure
                                Case MoveProcessResult.Failed

                                    AddRow(results, New Object() {"", SiteOperationFailure, UIMessages.FailedAtSiteConnect})
                                    AddRow(results, New Object() {"", UIMessages.ReportFileCaption, ActivityLogPath + UIMessages.SiteReportFilePath})
                                Case MoveProcessResult.Succeed

                                    AddRow(results, New Object() {"", SiteOperationFailure, UIMessages.SucceedAtSiteConnect})
                                    AddRow(results, New Object() {"", UIMessages.ReportFileCaption, ActivityLogPath + UIMessages.SiteReportFilePath})
                                Case MoveProcessResult.PartiallySucceed

                                    AddRow(results, New Object() {"", SiteOperationFailure, UIMessages.PartiallySucceedAtSiteConnect})
                                    AddRow(results, New Object() {"", UIMessages.ReportFileCaption, ActivityLogPath + UIMessages.SiteReportFilePath})

                                ' Any value outside Failed, Succeed and PartiallySucceed gets the
                                ' unknown text and no report-file row.
                                Case Else
                                    AddRow(results, New Object() {"", SiteOperationFailure, UIMessages.UnknownAtSiteConnect})
                            End Select
                            AddRow(results, New Object() {""})
                        End If
                    End If


                End If
                ' Each child element of the execution file becomes one numbered parameter block.
                ' The element count is the denominator for progress, and the heading row appears
                ' only when at least one element exists.
                If taskExecXml IsNot Nothing Then
                    Dim rowCompleted As Integer = 0
                    Dim rowTotal As Integer = taskExecXml.Elements.Count
                    Dim rowCount As Integer = 1
                    If rowTotal > 0 Then
                        AddRow(results, New Object() {TaskParameterCaption, "", ""})
                    End If
                    For Each itemElement In taskExecXml.Elements
#Region "Output Report Items"

                        Dim rowToAdd As String = String.Empty
                        ' The item number is concatenated with DotCaption and the element's name
                        ' attribute, so the first block is labelled 1, then DotCaption, then that
                        ' name.
                        AddRow(results, New Object() {rowCount & DotCaption & itemElement.Attribute(NameAttribute).Value, "", rowToAdd})
                        rowCount += 1
                        AddRow(results, New Object() {GroupFirstLevelCaption, FirstLevelCaption, StageResultCaption})
                        ' Each flag attribute must hold text CBool accepts. SayYesOrNo turns the
                        ' result into the cell text, while the record and file counts are copied
                        ' as the raw strings.
                        AddRow(results, New Object() {"", IncludeSubSitesCaption, SayYesOrNo(CBool(itemElement.Attribute(IncludeSubSitesDashedFirstLevelCaption).Value))})
                        AddRow(results, New Object() {"", AllDocuments, SayYesOrNo(CBool(itemElement.Attribute(ExcludeSystemfiles).Value))})
                        AddRow(results, New Object() {"", SubFoldersCaption, SayYesOrNo(CBool(itemElement.Attribute(SubFolderDashedExcludeCaption).Value))})
                        AddRow(results, New Object() {"", ExporttoRelativeFolder, SayYesOrNo(CBool(itemElement.Attribute(ExporttoRelativeFolderDasheddCaption).Value))})
                        AddRow(results, New Object() {"", ListDivision, itemElement.Attribute(RecordsPerListCaption).Value})
                        AddRow(results, New Object() {"", FileDivision, itemElement.Attribute(FilesPerFolderCaption).Value})
                        Dim listElement As IEnumerable(Of XElement) = itemElement.Elements()

                        Dim contentTypeElement As IEnumerable(Of XElement) = listElement.Where(Function(contentTypeName As XElement) String.Equals(contentTypeName.Name.ToString(), SelectContentTypeCaption))
                        If contentTypeElement.Count > 0 Then
                            AddRow(results, New Object() {ContentTypeCaption, ItemsNamingCaption})
                            ' Only the first content-type row carries the MultipleContentCaption
                            ' suffix. The variable is cleared after the first pass, so later rows
                            ' show the bare name.
                            Dim emapisedContentTypeName As String = MultipleContentCaption
                            For Each contentTypeNameRow As XElement In contentTypeElement.ToList()
                                AddRow(results, New Object() {"", contentTypeNameRow.Attribute(NameAttribute).Value & emapisedContentTypeName})
                                emapisedContentTypeName = ""
                            Next
                        End If
                        Dim metaDataElement As IEnumerable(Of XElement) = listElement.Where(Function(metadataColumnName As XElement) String.Equals(metadataColumnName.Name.ToString(), SelectBetweenColumns))
                        If metaDataElement.Count > 0 Then
                            AddRow(results, New Object() {SourceFieldCaption, SelectedContentType, DestinationcontentTypeCaption})
                            Dim vauetoCopy As Boolean = False
                            For Each metadataRow As XElement In metaDataElement.ToList()
                                ' A missing source-value attribute counts as False. A present one
                                ' must be text Convert.ToBoolean accepts, such as "True" or
                                ' "false", or a FormatException ends the report.
                                If metadataRow.Attribute(IsSourceValueCaption) IsNot Nothing Then
                                    vauetoCopy = Convert.ToBoolean(metadataRow.Attribute(IsSourceValueCaption).Value)
                                Else
                                    vauetoCopy = False
                                End If
                                ' The middle cell joins the column name, a marker chosen by the
                                ' source-value flag, and the metadata source with its suffix. The
                                ' multi-valued flag is rendered as yes or no.
                                AddRow(results, New Object() {"", metadataRow.Attribute(NameAttribute).Value & IIf(vauetoCopy, DockitResources.DefaultContentType, DockitResources.CustomColumn) & metadataRow.Attribute(MetadataSourceattribute).Value & MetadataSourceSuffix, SayYesOrNo(CBool(metadataRow.Attribute(IsMultiValued).Value))})
                            Next
                        End If
#End Region
                        AddRow(results, New Object() {""})
                        rowCompleted += 1
                        ' rowTotal is at least 1 inside the loop, so the division is defined. With
                        ' 3 items, the progress values are CInt(33.33)=33, CInt(66.67)=67 and 100.
                        processStatusUpdater.OnProcessStatusUpdate(UIMessages.TaskGeneration, CInt(rowCompleted / rowTotal * 100))
                        AddRow(results, New Object() {"", ""})
                        AddRow(results, New Object() {"", ""})
                    Next
                End If
            Else
                AddRow(results, New Object() {UIMessages.ErrorAtTaskResultFetch})
            End If
            ' Progress is set to 100 even when no execution items were found, and the marquee
            ' style is switched on before the potentially long spreadsheet write.
            processStatusUpdater.OnProcessStatusUpdate(taskresult, 100)
            processStatusUpdater.MarqueeStyle = True
            ' The whole table, including the caption header row and any error rows, is written as
            ' one sheet named by UIMessages.SheetName.
            Pelvera.Windows.Application.Data.OpenXmlManager.Write(FileName, UIMessages.SheetName, results)
        Catch ex As Exception
            ' Failures while building or writing the report are only logged and not rethrown, so
            ' the caller gets no indication that the file was not produced.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UIMessages.SaveResultMethod, UIMessages.ReadTaskResult, ErrorAtCreatingResultFileCaption, ex.Message)
        Finally
            ' The Finally block runs on both success and failure, releasing the DataTable after
            ' the write or after the logged error.
            If results IsNot Nothing Then
                results.Dispose()
                results = Nothing
            End If
        End Try
    End Sub

#End Region

End Class

End Namespace
