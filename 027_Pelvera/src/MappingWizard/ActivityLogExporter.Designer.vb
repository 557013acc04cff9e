Imports Pelvera.DocKIT.Importing.ProcessManagement

Namespace MappingWizard
Partial Public Class ActivityLogExporter
    Inherits Contracts.ProcessTaskBase

    Private Sub LoadActivityLog2()
        Dim designGridLayout As System.Windows.Forms.DataGridView = Nothing
        Try

            designGridLayout = DirectCast(designLogsControl.ContentView, System.Windows.Forms.DataGridView)

            PrepareGrid(designGridLayout)
            designLogsControl.SetBackGroundColor(designGridLayout)

            Dim ActivityLogFileNameSuccess As String
            Dim ActivityPropertySuccess As XElement

            Dim ActivityLogFileNameFailed As String
            Dim ActivityPropertyFailed As XElement

            Dim SuccessMoveIsDocument As Boolean
            Dim SuccessMoveItemType As String
            Dim SuccessMoveIsError As Boolean

            Dim hasSuccessLog As Boolean = True

            Try


                ActivityLogFileNameSuccess = ActivityLogPath + AppConstant.PROPERTIES_FILE_SUCCESSMOVE
                If (System.IO.File.Exists(ActivityLogFileNameSuccess)) Then ActivityPropertySuccess = XElement.Load(ActivityLogFileNameSuccess)

                ActivityLogFileNameFailed = ActivityLogPath + AppConstant.PROPERTIES_FILE_FAILUREMOVE
                If (System.IO.File.Exists(ActivityLogFileNameFailed)) Then ActivityPropertyFailed = XElement.Load(ActivityLogFileNameFailed)

            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppTexts.MODULE_NAME, AppTexts.LOAD_COMPONENT_ERROR_LOGMOVEDETAILS, ex.Message)
                BindPropertyValue(designGridLayout, New Object() {ex.Message}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                hasSuccessLog = False
            End Try
            If hasSuccessLog Then

                Dim MoveLogDataRow = From elem In If(ActivityPropertySuccess IsNot Nothing, ActivityPropertySuccess.Elements(), Enumerable.Empty(Of XElement)())
                                 Where Not ((elem.Attribute("ID").Value + String.Empty) = String.Empty)

                If (MoveLogDataRow.Count() = 1) Then
                    If MoveLogDataRow IsNot Nothing Then
                        Dim MoveLogData As XElement = MoveLogDataRow.First()
                        SuccessMoveIsDocument = CBool(MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_ISDOCUMENT).Value)
                        SuccessMoveIsError = CBool(MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_ISERROR).Value)

                        SuccessMoveItemType = If(MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_ITEMTYPE) Is Nothing, "", MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_ITEMTYPE).Value)
                        Dim SuccessMoveTargetSiteUrl As String = If(MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_TARGETSITEURL) Is Nothing, "", MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_TARGETSITEURL).Value)

                        Dim SuccessMoveIsRecycleBin As Boolean = IIf(SuccessMoveItemType = AppConstant.OPTIONS_RECYCLEBIN, True, False)
                        Dim SuccessMoveResult As Pelvera.DocKIT.Importing.ProcessManagement.MoveProcessResult
                        If ((MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_RESULT) Is Nothing) OrElse String.Equals(MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_RESULT).Value, AppConstant.PROPERTY_SKIP)) Then
                            SuccessMoveResult = -1
                        Else
                            SuccessMoveResult = Integer.Parse(MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_RESULT).Value)
                        End If

                        If ((TaskType = AppConstant.MOVECONTENT) Or (TaskType = AppConstant.COPYCONTENT) Or (TaskType = AppConstant.MOVESHAREDDRIVE)) Then
                            BindPropertyValue(designGridLayout, New Object() {AppConstant.PROPERTY_SOURCELOCATION, AppTexts.CSV_VERSION, AppTexts.PROCESSLOG_VERSION_11}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            BindPropertyValue(designGridLayout, New Object() {"", AppConstant.SOURCEITEMURL, SuccessMoveTargetSiteUrl}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")

                            BindPropertyValue(designGridLayout, New Object() {"", ""}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            BindPropertyValue(designGridLayout, New Object() {AppConstant.PROPERTY_TARGETLOCATION, AppTexts.CSV_VERSION, AppTexts.PROCESSLOG_VERSION_11}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            BindPropertyValue(designGridLayout, New Object() {"", AppConstant.PROPERTY_TARGETLOCATION, SuccessMoveItemType}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            BindPropertyValue(designGridLayout, New Object() {"", AppTexts.PROPERTY_TARGET, IIf(SuccessMoveIsRecycleBin, AppTexts.TASK_ACTION_RECYCLE_BIN, IIf(SuccessMoveIsDocument, AppTexts.IS_DOCUMENT, ""))}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            If (SuccessMoveIsDocument) Then
                                BindHyperlinkValue(designGridLayout, New Object() {"", AppTexts.PROPERTIES_FILE_NAME, ActivityLogPath + AppTexts.MOVE_SUCCESS_LOG}, True, 2)
                            Else
                                BindPropertyValue(designGridLayout, New Object() {"", AppTexts.PROPERTIES_FILE_NAME, IIf(SuccessMoveIsRecycleBin, AppTexts.RECYCLE_BIN_NAME, "")}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            End If
                        Else
                            BindPropertyValue(designGridLayout, New Object() {AppConstant.PROPERTY_SOURCELOCATION, AppTexts.CSV_VERSION, AppTexts.PROCESSLOG_VERSION_11}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            BindPropertyValue(designGridLayout, New Object() {"", AppConstant.SOURCEITEMURL, SuccessMoveTargetSiteUrl}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            BindPropertyValue(designGridLayout, New Object() {"", AppConstant.PROPERTY_TARGETLOCATION, IIf(SuccessMoveIsRecycleBin, AppTexts.TASK_ACTION_RECYCLE_BIN, IIf(SuccessMoveIsDocument, AppTexts.IS_DOCUMENT, ""))}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            If (SuccessMoveIsDocument) Then
                                BindHyperlinkValue(designGridLayout, New Object() {"", AppTexts.PROPERTIES_FILE_NAME, ActivityLogPath + AppTexts.MOVE_SUCCESS_LOG}, True, 2)
                            Else
                                BindPropertyValue(designGridLayout, New Object() {"", AppTexts.PROPERTIES_FILE_NAME, IIf(SuccessMoveIsRecycleBin, AppTexts.RECYCLE_BIN_NAME, "")}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            End If
                        End If

                        BindPropertyValue(designGridLayout, New Object() {"", ""}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        BindPropertyValue(designGridLayout, New Object() {AppTexts.PROCESS_STATUS, AppTexts.CSV_VERSION, AppTexts.PROCESSLOG_VERSION_11}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        BindPropertyValue(designGridLayout, New Object() {"", AppTexts.RESULT, If(MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_MESSAGE) Is Nothing, "", MoveLogData.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_MESSAGE).Value)}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        Dim successStep As String = CStr(MoveLogData.Attribute(AppConstant.STEP).Value)
                        BindPropertyValue(designGridLayout, New Object() {"", "Step", successStep}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        If ((CInt(SuccessMoveResult)) <> -1 And Not (TaskType = AppConstant.MOVERETENTIONCONTENT Or TaskType = AppConstant.COPYRETENTIONCONTENT)) Then
                            BindPropertyValue(designGridLayout, New Object() {AppTexts.PROCESS_STATUS_FINAL_RESULT, AppTexts.CSV_VERSION, AppTexts.PROCESSLOG_VERSION_11}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            Dim SuccessMoveResultMessage As String = ""
                            Select Case SuccessMoveResult
                                Case MoveProcessResult.Failed
                                    BindPropertyValue(designGridLayout, New Object() {"", AppTexts.RESULT, AppConstant.FAILED}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                                    BindHyperlinkValue(designGridLayout, New Object() {"", AppTexts.PROPERTIES_FILE_NAME, ActivityLogPath + AppTexts.MOVE_SUCCESS_LOG}, True, 2)
                                Case MoveProcessResult.Succeed
                                    BindPropertyValue(designGridLayout, New Object() {"", AppTexts.RESULT, AppConstant.SUCCESS}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                                    BindHyperlinkValue(designGridLayout, New Object() {"", AppTexts.PROPERTIES_FILE_NAME, ActivityLogPath + AppTexts.MOVE_SUCCESS_LOG}, True, 2)
                                Case MoveProcessResult.SucceedWithWarning
                                    BindPropertyValue(designGridLayout, New Object() {"", AppTexts.RESULT, AppTexts.SUCCESS_WITH_WARNING}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                                    BindHyperlinkValue(designGridLayout, New Object() {"", AppTexts.PROPERTIES_FILE_NAME, ActivityLogPath + AppTexts.MOVE_SUCCESS_LOG}, True, 2)
                                Case Else
                                    BindPropertyValue(designGridLayout, New Object() {"", AppTexts.RESULT, AppTexts.UNKNOWN}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            End Select

                            BindPropertyValue(designGridLayout, New Object() {"", ""}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        End If
                    End If
                End If

                If ActivityPropertyFailed IsNot Nothing Then
                    Dim failedItemCount As Integer = 0
                    Dim totalItemCount As Integer = ActivityPropertyFailed.Elements().Count
                    Dim SourceLogItemNumber As Integer = 1
                    If (totalItemCount > 0) Then
                        BindPropertyValue(designGridLayout, New Object() {AppTexts.TASK_FAILED_ITEMS, "", ""}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                    End If
                    For Each MoveLogDataFailure In ActivityPropertyFailed.Elements()
                        Dim itemCollectionSourceLogErrorMsgdesc As String = String.Empty
                        BindPropertyValue(designGridLayout, New Object() {CStr(SourceLogItemNumber) + AppConstant.ARROW + MoveLogDataFailure.Attribute(AppConstant.PROPERTY_NAME).Value, "", itemCollectionSourceLogErrorMsgdesc}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        SourceLogItemNumber += 1

                        BindPropertyValue(designGridLayout, New Object() {AppTexts.SOURCE, AppTexts.CSV_VERSION, AppTexts.PROCESSLOG_VERSION_11}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        BindPropertyValue(designGridLayout, New Object() {"", AppTexts.PROPERTY_SOURCEITEM, MoveLogDataFailure.Attribute(AppConstant.PROPERTY_NAME).Value}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")

                        BindPropertyValue(designGridLayout, New Object() {"", AppTexts.PROPERTY_ERRORMESSAGE, MoveLogDataFailure.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_MESSAGE).Value}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        Dim logFailedStep As String = CStr(MoveLogDataFailure.Attribute(AppConstant.STEP).Value)
                        BindPropertyValue(designGridLayout, New Object() {"", "Step", logFailedStep}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        Dim failedDescriptionItems = From elem In MoveLogDataFailure.Elements()
                                                       Where elem.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_ITEMNAME).Value + String.Empty = AppConstant.HEADER_DESCRIPTION
                        If failedDescriptionItems.Count() > 0 Then
                            BindPropertyValue(designGridLayout, New Object() {AppTexts.FAILED_DESCRIPTION, AppTexts.CSV_VERSION, AppTexts.PROCESSLOG_VERSION_11}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            Dim itemCollectionSourceLogErrorMsg As String = AppConstant.COLON
                            For Each descriptionItem In failedDescriptionItems.ToList()

                                BindPropertyValue(designGridLayout, New Object() {"", descriptionItem.Attribute(AppConstant.PROPERTY_NAME).Value + itemCollectionSourceLogErrorMsg}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                                itemCollectionSourceLogErrorMsg = ""
                            Next
                        End If

                        ' Items Collection.
                        Dim itemCollection = From elem In MoveLogDataFailure.Elements()
                              Where elem.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_ITEMNAME).Value + String.Empty = AppConstant.HEADER_ITEMCOLLECTION

                        If itemCollection.Count() > 0 Then

                            BindPropertyValue(designGridLayout, New Object() {AppTexts.ITEMS_COLLECTION, AppTexts.CSV_VERSION, AppTexts.PROCESSLOG_VERSION_11}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            Dim itemCollectionSourceLogErrorMsg As Boolean = False
                            For Each itemCollectionStep In itemCollection.ToList()
                                If (itemCollectionStep.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_SUCCESS)) IsNot Nothing Then
                                    itemCollectionSourceLogErrorMsg = Convert.ToBoolean(itemCollectionStep.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_SUCCESS).Value)
                                Else
                                    itemCollectionSourceLogErrorMsg = False
                                End If
                                BindPropertyValue(designGridLayout, New Object() {"", itemCollectionStep.Attribute(AppConstant.PROPERTY_NAME).Value + IIf(itemCollectionSourceLogErrorMsg, AppTexts.MOVE_ITEM_COLLECTION_SUCCESS, AppTexts.MOVE_ITEM_COLLECTION_FAILED) + itemCollectionStep.Attribute(AppConstant.ATTRIBUTE_MOVEDETAILS_MESSAGE).Value + AppConstant.COMA}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                            Next

                        End If

                        BindPropertyValue(designGridLayout, New Object() {"", ""}, False, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")
                        failedItemCount += 1
                        ProgressNotifier.OnProcessStatusUpdate(AppTexts.MOVE_PROGRESS_TEXT, CInt((CDbl(failedItemCount) / CDbl(totalItemCount)) * 100))
                    Next

                End If

            Else
                BindPropertyValue(designGridLayout, New Object() {AppTexts.HAS_NO_LOG}, True, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, "")

            End If
            ProgressNotifier.OnProcessStatusUpdate(AppTexts.MOVE_PROGRESS_TEXT, 100)
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppTexts.MODULE_NAME, AppTexts.LOAD_COMPONENT_ERROR_LOGMOVEDETAILS, ex.Message)
        Finally
            designLogsControl.EndUpdate(designGridLayout)
            Pelvera.Windows.Management.NativeMethods.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
End Class
End Namespace
