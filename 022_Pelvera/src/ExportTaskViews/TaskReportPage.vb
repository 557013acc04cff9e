' Builds a task summary report as one text buffer and hands it to a WinForms WebBrowser for
' display. Load runs a fixed sequence: InitializeParameters creates a fresh StringBuilder,
' AddReportHead writes the header fragments, AddTaskDetail opens the task's settings and appends
' one section per setting group, and RenderHTMLContent closes the document, assigns it to the
' browser and discards the buffer. The sections chosen depend on whether the operation name
' matches the import or the update operation text. Most section helpers share one bracket pattern
' (section start, detail header, body start, column rows, body end, section end) and log their own
' exceptions, so a failure inside one section's body does not stop the sections after it. Loading
' also fills TaskAccountName as a side effect.
Imports System.Globalization
Imports System.Text
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls
Imports App.MetadataPages
Imports Logging
Imports ReportingFramework

Namespace ExportTaskViews
    ''' <summary>
    ''' Report page for a single task, keyed by site URL, operation name and user name. All report
    ''' text passes through the shared reportBuilder, so the private helpers are only meaningful
    ''' while Load is running.
    ''' </summary>
    Public Class TaskReportPage
        Inherits ReportBase

        ''' <summary>
        ''' Used twice: as one of the keys passed to TaskSettings.Open, and to pick which sections
        ''' AddTaskDetail and AddTargetFileActionSummary emit. A value matching neither the import
        ''' nor the update operation text leaves the detail block empty apart from its opening and
        ''' closing fragments.
        ''' </summary>
        Private operationName As String
        Private siteUrl As String
        ''' <summary>
        ''' Output target; the only write to it is the DocumentText assignment in RenderHTMLContent.
        ''' </summary>
        Private browser As System.Windows.Forms.WebBrowser
        Private userName As String
        Private _cancelLoad As Boolean
        ''' <summary>
        ''' Reset to empty on every AddTaskDetail call and then set from GetAccountName. It stays
        ''' empty when the settings fail to load or the destination site does not use an alternate
        ''' user.
        ''' </summary>
        Private _taskAccountName As String
        ''' <summary>
        ''' Created in InitializeParameters, appended to by every Add helper, then cleared and set
        ''' to Nothing in RenderHTMLContent. Outside a Load call it is Nothing, so a helper called
        ''' on its own would fail with a null reference.
        ''' </summary>
        Private reportBuilder As StringBuilder

        ''' <summary>
        ''' Only stores the arguments. No settings are read and nothing is rendered until Load is
        ''' called.
        ''' </summary>
        Public Sub New(ByVal strSiteUrl As String,
                       ByVal strOperationName As String,
                       ByVal wbBrowser As System.Windows.Forms.WebBrowser,
                       ByVal strUserName As String)
            siteUrl = strSiteUrl
            operationName = strOperationName
            browser = wbBrowser
            userName = strUserName
        End Sub

        ''' <summary>
        '''  Load summary report 
        ''' </summary>
        Public Sub Load()
            ' The order matters: the header must precede the task detail, and RenderHTMLContent
            ' must come last because it appends the closing fragment and then releases the buffer.
            ' If the buffer cannot be created, nothing is rendered and the browser keeps whatever
            ' document it already showed.
            If InitializeParameters() Then
                AddReportHead()
                AddTaskDetail()
                RenderHTMLContent()
            End If
        End Sub

        Public Property CancelLoad As Boolean
            Get
                Return _cancelLoad
            End Get
            Set(ByVal value As Boolean)
                _cancelLoad = value
            End Set
        End Property

        ''' <summary>
        ''' Load overwrites this value through AddTaskDetail, so a value set from outside lasts only
        ''' until the next Load.
        ''' </summary>
        Public Property TaskAccountName() As String
            Get
                Return _taskAccountName
            End Get
            Set(ByVal value As String)
                _taskAccountName = value
            End Set
        End Property

#Region "Private Functions"

        ''' <summary>
        ''' Initialize all shared parameters
        ''' </summary>
        Private Function InitializeParameters() As Boolean
            ' Returns True only once the StringBuilder exists. Any exception is logged, and the
            ' False result makes Load skip every later step.
            Dim blnResult As Boolean = False
            Try
                reportBuilder = New StringBuilder
                blnResult = True
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.SummaryLog, MessageText.ReportLoadOperation, ex.Message)
            End Try
            Return blnResult
        End Function

        ''' <summary>
        ''' Create report head section
        ''' </summary>
        Private Sub AddReportHead()
            ' Writes a fixed list of MessageText fragments between ReportHeadersStart and
            ' ReportHeadersEnd. No task data is involved, so this part is identical for every task
            ' and operation.
            reportBuilder.AppendLine(MessageText.ReportHeadersStart)
            reportBuilder.AppendLine(MessageText.SummaryDiagnosticStartingText)
            reportBuilder.AppendLine(MessageText.SummaryTaskDetailsStartingText)
            reportBuilder.AppendLine(MessageText.SummarySourceFolderSettingsStartingText)
            reportBuilder.AppendLine(MessageText.SummaryTargetFolderSettingsStartingText)
            reportBuilder.AppendLine(MessageText.SummaryLibraryMetadataStartingText)
            reportBuilder.AppendLine(MessageText.SummarySiteMetadataStartingText)
            reportBuilder.AppendLine(MessageText.FolderMetadataStartingText)
            reportBuilder.AppendLine(MessageText.FileMetadataStartingText)
            reportBuilder.AppendLine(MessageText.SummaryFilterStartingText)
            reportBuilder.AppendLine(MessageText.TargetFileActionStartingText)
            reportBuilder.AppendLine(MessageText.FolderTargetTraversalStartingText)
            reportBuilder.AppendLine(MessageText.FolderSourceTraversalStartingText)
            reportBuilder.AppendLine(MessageText.ReportHeadersEnd)
        End Sub

        ''' <summary>
        ''' create task detail section of report 
        ''' </summary>
        Private Sub AddTaskDetail()
            ' Starts as Nothing so that the test further down can tell a failed Open apart from a
            ' loaded settings object.
            Dim objTaskSettings As TaskSettings = Nothing
            Try
                ' Opens the detail block. The matching TaskLogDetailsEnd is appended after the
                ' section calls, whether or not the settings loaded.
                reportBuilder.AppendLine(MessageText.TaskLogDetailsStart)
                ' This inner Try separates a load failure from a section failure. If Open or
                ' GetAccountName throws, the error is logged and also written into the report text
                ' as TaskSettingsLoadFailed, followed by the message and PeriodEndTag. If Open
                ' itself threw, no sections follow.
                Try
                    ' Cleared before the Open call so that a failed load does not leave the
                    ' account name from an earlier Load.
                    _taskAccountName = String.Empty
                    objTaskSettings = TaskSettings.Open(siteUrl, operationName, userName)
                    _taskAccountName = GetAccountName(objTaskSettings)
                Catch ex As Exception
                    LogHost.GetLogger().WriteToLog(MessageText.SummaryLog, MessageText.LoadTaskSettings, ex.Message)
                    reportBuilder.AppendLine(String.Concat(MessageText.TaskSettingsLoadFailed, ex.Message, MessageText.PeriodEndTag))
                End Try
                If Not objTaskSettings Is Nothing Then
                    ' Import tasks get lookup metadata, template, update rules, folder traversal
                    ' and file action sections, in that order. Update tasks get destination site,
                    ' metadata columns, folder options, update rules, delete rules, file action
                    ' and the two filter sections. The update-rule and file-action helpers are
                    ' shared, and each decides internally what to write for the operation.
                    If operationName = MessageText.ImportOperation Then
                        AddLookupMetadataSummary(objTaskSettings)
                        AddLookupTemplateSummary(objTaskSettings)
                        AddUpdateRuleSummary(objTaskSettings)
                        AddFolderTraversalSummary(objTaskSettings)
                        AddTargetFileActionSummary(objTaskSettings)
                    ElseIf operationName = MessageText.UpdateOperation Then
                        AddDestinationSiteSummary(objTaskSettings)
                        AddMetadataColumnsSummary(objTaskSettings)
                        AddFolderOptionsSummary(objTaskSettings)
                        AddUpdateRuleSummary(objTaskSettings)
                        AddDeleteRuleSummary(objTaskSettings)
                        AddTargetFileActionSummary(objTaskSettings)
                        AddInclusionFilterSummary(objTaskSettings)
                        AddExclusionFilterSummary(objTaskSettings)
                    End If
                End If
                ' An exception that escapes a section helper goes to the outer Catch. That Catch
                ' logs it with the SummaryReportError text, and this closing line and any
                ' remaining sections are skipped.
                reportBuilder.AppendLine(MessageText.TaskLogDetailsEnd)
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.LoadTaskSettings, ex.Message)
            Finally
                ' Drops the local reference to the settings object once every section has read
                ' from it.
                objTaskSettings = Nothing
            End Try
        End Sub

        Private Sub RenderHTMLContent()
            ' FormClose is appended first so that the whole document is in the buffer before the
            ' browser sees it.
            reportBuilder.AppendLine(MessageText.FormClose)
            ' Assigning DocumentText replaces the browser's current document with the complete
            ' report string in one step.
            browser.DocumentText = reportBuilder.ToString()
            ' The buffer is emptied and released after rendering, so the next Load has to create a
            ' new one through InitializeParameters.
            reportBuilder.Remove(0, reportBuilder.Length)
            reportBuilder = Nothing
        End Sub

        ''' <summary>
        ''' start a report section
        ''' </summary>
        Private Sub AddSectionStart()
            ' Opens a section; every caller that writes this must also write the matching
            ' AddSectionEnd.
            reportBuilder.AppendLine(MessageText.SectionStart)
        End Sub

        ''' <summary>
        ''' end a report section
        ''' </summary>
        Private Sub AddSectionEnd()
            reportBuilder.AppendLine(MessageText.SectionEnd)
        End Sub

        ''' <summary>
        ''' add detail section in report header
        ''' </summary>
        Private Sub AddDetailSection(ByVal strHeaderText As String)
            ' Writes the section heading as three lines: div start, the caption between
            ' DivContentStart and DivContentEnd, then div end. The caption is inserted as given,
            ' with no character replacement.
            reportBuilder.AppendLine(MessageText.DivTagStart)
            reportBuilder.AppendLine(String.Concat(MessageText.DivContentStart, strHeaderText, MessageText.DivContentEnd))
            reportBuilder.AppendLine(MessageText.DivTagEnd)
        End Sub

        ''' <summary>
        ''' start the body of a detail section
        ''' </summary>
        Private Sub AddDetailBodyStart()
            ' Opens the body of a detail section; AddCloseDetail writes the matching end.
            reportBuilder.AppendLine(MessageText.DivBodyStart)
        End Sub

        ''' <summary>
        ''' add column section in detail header
        ''' </summary>
        Private Sub AddColumnSection(ByVal strColumnName As String,
                                     ByVal strColumnValue As String)
            ' Writes one caption and value row: the caption goes between ColumnKeyStart and
            ' ColumnKeyEnd, the value between ColumnTextStart and ColumnTextEnd. Both are inserted
            ' verbatim, so a caller that passes user-entered text does any angle-bracket
            ' replacement itself beforehand. An empty value, as used for the subheadings in
            ' AddMetadataColumnsSummary, still produces a full row.
            reportBuilder.AppendLine(MessageText.ColumnTagStart)
            reportBuilder.AppendLine(String.Concat(MessageText.ColumnKeyStart, strColumnName, MessageText.ColumnKeyEnd))
            reportBuilder.AppendLine(String.Concat(MessageText.ColumnTextStart, strColumnValue, MessageText.ColumnTextEnd))
            reportBuilder.AppendLine(MessageText.ColumnTagEnd)
            ' AppendLine with an empty string adds only a line break, which separates one row from
            ' the next in the output text.
            reportBuilder.AppendLine("")
        End Sub

        ''' <summary>
        ''' Add end of detail header section
        ''' </summary>
        Private Sub AddCloseDetail()
            reportBuilder.AppendLine(MessageText.DivBodyEnd)
        End Sub

        ''' <summary>
        ''' The opening tags are written before the Try and the closing tags after it. The section
        ''' is therefore balanced even when a destination-site property throws part way through the
        ''' rows.
        ''' </summary>
        Private Sub AddDestinationSiteSummary(ByVal objTaskSettings As TaskSettings)
            AddSectionStart()
            AddDetailSection(MessageText.DestinationSiteHeader)
            AddDetailBodyStart()
            Try
                ' A library URL takes precedence over the site URL. For example, an empty
                ' TargetLibraryUrl gives a SiteUrlCaption row showing DestinationSite.URL, while a
                ' non-empty one gives a LibraryUrlCaption row with that library URL instead. The
                ' two rows are never both written.
                If String.IsNullOrEmpty(objTaskSettings.DestinationSite.TargetLibraryUrl) Then
                    AddColumnSection(MessageText.SiteUrlCaption, objTaskSettings.DestinationSite.URL)
                Else
                    AddColumnSection(MessageText.LibraryUrlCaption, objTaskSettings.DestinationSite.TargetLibraryUrl)
                End If
                ' For the current-user context a fixed caption text is shown; any other credential
                ' type shows the stored UserContextName.
                If objTaskSettings.DestinationSite.UserContextType = SiteCredentialType.CurrentUser Then
                    AddColumnSection(MessageText.UserContextCaption, MessageText.CurrentUserText)
                Else
                    AddColumnSection(MessageText.UserContextCaption, objTaskSettings.DestinationSite.UserContextName)
                End If
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingDestinationSiteSection, ex.Message)
            End Try
            AddCloseDetail()
            AddSectionEnd()
        End Sub

        Private Sub AddLookupMetadataSummary(ByVal objTaskSettings As TaskSettings)
            ' The metadata file path is read before any tags are written, so an exception here
            ' escapes to AddTaskDetail's outer handler.
            Dim strMetadataFile As String = objTaskSettings.Lookup.MetadataFile
            ' VB string comparison treats Nothing as equal to String.Empty. A missing path and an
            ' empty path both skip this section completely, with no tags written.
            If strMetadataFile <> String.Empty Then
                AddSectionStart()
                AddDetailSection(MessageText.MetadataFileHeader)
                AddDetailBodyStart()
                Try
                    ' The path is wrapped in MetadataFileStart and MetadataFileEnd and is not
                    ' passed through the angle-bracket replacement used elsewhere.
                    AddColumnSection(MessageText.MetadataFileCaption, String.Concat(MessageText.MetadataFileStart, strMetadataFile, MessageText.MetadataFileEnd))
                    ' The sheet row is written only for paths ending in either Excel extension.
                    ' The True argument makes the match ignore case, so upper- and lower-case
                    ' forms of the same extension both match.
                    If strMetadataFile.EndsWith(MessageText.ExcelFileExtension, True, Nothing) OrElse strMetadataFile.EndsWith(MessageText.ExcelWorkbookExtension, True, CultureInfo.InvariantCulture) Then
                        AddColumnSection(MessageText.MetadataSheetCaption, objTaskSettings.Lookup.MetadataSheet)
                    End If
                    If objTaskSettings.Metadata.ReferenceOption Then
                        AddColumnSection(MessageText.ReferenceColumnCaption, objTaskSettings.Metadata.ReferenceColumn)
                    End If
                    ' The mixed-action option takes priority. When it is set, the report names the
                    ' column that holds each item's action. Otherwise one fixed action text is
                    ' chosen from ItemAction. ItemAction values not covered here, such as Rename
                    ' or Move, add no row.
                    If objTaskSettings.Metadata.MixedActionOption Then
                        AddColumnSection(MessageText.ActionColumnCaption, objTaskSettings.Metadata.ActionColumn)
                    ElseIf objTaskSettings.Metadata.ItemAction = ItemActionOptions.Create Then
                        AddColumnSection(MessageText.ItemActionCaption, MessageText.CreateActionText)
                    ElseIf objTaskSettings.Metadata.ItemAction = ItemActionOptions.Update Then
                        AddColumnSection(MessageText.ItemActionCaption, MessageText.UpdateActionText)
                    ElseIf objTaskSettings.Metadata.ItemAction = ItemActionOptions.CreateOrUpdate Then
                        AddColumnSection(MessageText.ItemActionCaption, MessageText.CreateOrUpdateActionText)
                    ElseIf objTaskSettings.Metadata.ItemAction = ItemActionOptions.Replace Then
                        AddColumnSection(MessageText.ItemActionCaption, MessageText.ReplaceActionText)
                    ElseIf objTaskSettings.Metadata.ItemAction = ItemActionOptions.Delete Then
                        AddColumnSection(MessageText.ItemActionCaption, MessageText.DeleteActionText)
                    End If
                Catch ex As Exception
                    LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingLookupSection, ex.Message)
                End Try
                AddCloseDetail()
                AddSectionEnd()
            End If
        End Sub

        ''' <summary>
        ''' Unlike the metadata section, this section is written for every import task that reaches
        ''' it, even when it has no rows. That happens when no template is used and both the domain
        ''' and user template names are empty.
        ''' </summary>
        Private Sub AddLookupTemplateSummary(ByVal objTaskSettings As TaskSettings)
            Try
                AddSectionStart()
                AddDetailSection(MessageText.TemplateHeader)
                AddDetailBodyStart()
                ' The template name and the all-columns row appear only under UseTemplate. The
                ' all-columns row shows YesText when MetadataOption is All, otherwise NoText.
                If objTaskSettings.Lookup.MappingOption = MappingOptions.UseTemplate Then
                    AddColumnSection(MessageText.TemplateNameCaption, objTaskSettings.Lookup.TemplateName)
                    AddColumnSection(MessageText.AllColumnsCaption, CStr(IIf(objTaskSettings.Lookup.MetadataOption = MetadataOptions.All, MessageText.YesText, MessageText.NoText)))
                End If
                ' The domain template row and the user template row are tested separately, so
                ' either one, both or neither may appear.
                If Not String.IsNullOrEmpty(objTaskSettings.Lookup.DomainTemplateName) Then
                    AddColumnSection(MessageText.DomainTemplateCaption, objTaskSettings.Lookup.DomainTemplateName)
                End If
                If Not String.IsNullOrEmpty(objTaskSettings.Lookup.UserTemplateName) Then
                    AddColumnSection(MessageText.UserTemplateCaption, objTaskSettings.Lookup.UserTemplateName)
                End If
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingLookupSection, ex.Message)
            End Try
            ' These closing calls sit after the Try block. Because AddSectionStart is inside it, a
            ' throw before the opening tags would still produce closing tags.
            AddCloseDetail()
            AddSectionEnd()
        End Sub

        Private Sub AddFolderTraversalSummary(ByVal objTaskSettings As TaskSettings)
            Try
                AddSectionStart()
                AddDetailSection(MessageText.FolderTraversalHeader)
                AddDetailBodyStart()
                ' Update-type actions (UpdateItems, UpdateFiles, UpdateAndDelete) get an update
                ' traversal row. A second check below adds a delete traversal row for DeleteFiles
                ' and UpdateAndDelete, so UpdateAndDelete shows both rows. Any other action type
                ' leaves the body empty.
                Select Case objTaskSettings.GetActionType()
                    Case BaseActionType.UpdateItems, BaseActionType.UpdateFiles, BaseActionType.UpdateAndDelete
                        Select Case objTaskSettings.FolderOptions.TraverseFolderForUpdateAction
                            Case FolderUpdateOption.DoNotTraverse
                                AddColumnSection(MessageText.UpdateTraversalCaption, MessageText.DoNotTraverseText)
                            Case FolderUpdateOption.FoldersOnly
                                AddColumnSection(MessageText.UpdateTraversalCaption, MessageText.FoldersOnlyText)
                            Case FolderUpdateOption.FoldersAndFiles
                                AddColumnSection(MessageText.UpdateTraversalCaption, MessageText.FoldersAndFilesText)
                            Case FolderUpdateOption.FilesOnly
                                AddColumnSection(MessageText.UpdateTraversalCaption, MessageText.FilesOnlyText)
                        End Select
                End Select
                Select Case objTaskSettings.GetActionType()
                    Case BaseActionType.DeleteFiles, BaseActionType.UpdateAndDelete
                        Select Case objTaskSettings.FolderOptions.TraverseFolderForDeleteAction
                            Case FolderDeleteOption.FilesOnly
                                AddColumnSection(MessageText.DeleteTraversalCaption, MessageText.DeleteFilesOnlyText)
                            Case FolderDeleteOption.EmptyFolders
                                AddColumnSection(MessageText.DeleteTraversalCaption, MessageText.DeleteEmptyFoldersText)
                            Case FolderDeleteOption.FoldersAndFiles
                                AddColumnSection(MessageText.DeleteTraversalCaption, MessageText.DeleteFoldersAndFilesText)
                            Case FolderDeleteOption.FoldersOnly
                                AddColumnSection(MessageText.DeleteTraversalCaption, MessageText.DeleteFoldersOnlyText)
                        End Select
                End Select
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingFolderTraversalSection, ex.Message)
            Finally
                ' The Finally writes the closing tags even after a failure. The opening tags are
                ' inside the Try, so an exception thrown before them still yields closing tags.
                AddCloseDetail()
                AddSectionEnd()
            End Try
        End Sub

        ''' <summary>
        ''' blnSectionAdded records whether the opening tags were written. The Finally uses it so
        ''' that the closing tags are emitted only in that case, including when a later row throws.
        ''' </summary>
        Private Sub AddFolderOptionsSummary(ByVal objTaskSettings As TaskSettings)
            Dim blnSectionAdded As Boolean = False
            Try
                ' Delete-only actions (DeleteItems, DeleteFiles) have no folder options section at
                ' all.
                If objTaskSettings.GetActionType() <> BaseActionType.DeleteItems AndAlso objTaskSettings.GetActionType() <> BaseActionType.DeleteFiles Then
                    AddSectionStart()
                    AddDetailSection(MessageText.FolderOptionsHeader)
                    AddDetailBodyStart()
                    blnSectionAdded = True
                    ' Two independent yes/no settings, each always written as one row once the
                    ' section is open: top level only versus all levels, and root folder only
                    ' versus all folders.
                    If objTaskSettings.FolderOptions.ProcessTopLevelOnly Then
                        AddColumnSection(MessageText.TopLevelCaption, MessageText.TopLevelOnlyText)
                    Else
                        AddColumnSection(MessageText.TopLevelCaption, MessageText.AllLevelsText)
                    End If
                    If objTaskSettings.FolderOptions.ProcessRootFolderOnly Then
                        AddColumnSection(MessageText.RootFolderCaption, MessageText.RootFolderOnlyText)
                    Else
                        AddColumnSection(MessageText.RootFolderCaption, MessageText.AllFoldersText)
                    End If
                End If
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingFolderOptionsSection, ex.Message)
            Finally
                If blnSectionAdded Then
                    AddCloseDetail()
                    AddSectionEnd()
                End If
            End Try
        End Sub

        Private Sub AddUpdateRuleSummary(ByVal objTaskSettings As TaskSettings)
            Dim objRuleSettings As MetadataRuleSettings
            Dim lstRules As List(Of UpdateRules)
            Dim sbRules As StringBuilder
            Dim objRule As UpdateRules
            Dim blnSectionAdded As Boolean = False
            Try
                ' The section needs update-rule settings to exist and an action that is not
                ' delete-only. A missing UpdateRuleSettings object leaves the section out instead
                ' of failing.
                If Not objTaskSettings.UpdateRuleSettings Is Nothing AndAlso objTaskSettings.GetActionType() <> BaseActionType.DeleteItems AndAlso objTaskSettings.GetActionType() <> BaseActionType.DeleteFiles Then
                    objRuleSettings = objTaskSettings.UpdateRuleSettings
                    lstRules = objTaskSettings.metadataRules
                    AddSectionStart()
                    AddDetailSection(MessageText.RulesHeader)
                    AddDetailBodyStart()
                    blnSectionAdded = True
                    ' Without an import condition only the NoConditionText row is written. With
                    ' one, the rule list and the satisfied or not-satisfied result follow.
                    If objRuleSettings.ApplyImportCondition Then
                        AddColumnSection(MessageText.ConditionCaption, MessageText.ApplyConditionText)
                        sbRules = New StringBuilder()
                        ' Each rule's DisplayRule is formatted through RuleFormat and concatenated
                        ' into one string, which is shown as a single row value. An empty rule
                        ' list gives a row with an empty value.
                        For Each objRule In lstRules
                            sbRules.AppendFormat(MessageText.RuleFormat, objRule.DisplayRule)
                        Next
                        AddColumnSection(MessageText.RulesHeader, sbRules.ToString())
                        If objRuleSettings.ImportIfRuleSatisfied Then
                            AddColumnSection(MessageText.RuleResultCaption, MessageText.RuleSatisfiedText)
                        Else
                            AddColumnSection(MessageText.RuleResultCaption, MessageText.RuleNotSatisfiedText)
                        End If
                    Else
                        AddColumnSection(MessageText.ConditionCaption, MessageText.NoConditionText)
                    End If
                End If
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.RuleSummaryError, MessageText.AddingUpdateRuleSection, ex.Message)
            Finally
                If blnSectionAdded Then
                    AddCloseDetail()
                    AddSectionEnd()
                End If
            End Try
        End Sub

        Private Sub AddDeleteRuleSummary(ByVal objTaskSettings As TaskSettings)
            Dim lstRules As List(Of DeleteRules)
            Dim objRuleSettings As DeleteRuleSettings
            Dim sbRules As StringBuilder
            Dim objRule As DeleteRules
            Dim blnSectionAdded As Boolean = False
            Try
                ' This mirrors the update-rule gate with the action types reversed: UpdateItems
                ' and UpdateFiles are excluded. An UpdateAndDelete task therefore gets both rule
                ' sections, each under the same RulesHeader caption.
                If Not objTaskSettings.DeleteRuleSettings Is Nothing AndAlso objTaskSettings.GetActionType() <> BaseActionType.UpdateItems AndAlso objTaskSettings.GetActionType() <> BaseActionType.UpdateFiles Then
                    objRuleSettings = objTaskSettings.DeleteRuleSettings
                    lstRules = objTaskSettings.deleteRules
                    AddSectionStart()
                    AddDetailSection(MessageText.RulesHeader)
                    AddDetailBodyStart()
                    blnSectionAdded = True
                    ' The delete settings use the same ApplyImportCondition and
                    ' ImportIfRuleSatisfied properties as the update settings, and are reported
                    ' with the same captions and texts.
                    If objRuleSettings.ApplyImportCondition Then
                        AddColumnSection(MessageText.ConditionCaption, MessageText.ApplyConditionText)
                        sbRules = New StringBuilder()
                        For Each objRule In lstRules
                            sbRules.AppendFormat(MessageText.RuleFormat, objRule.DisplayRule)
                        Next
                        AddColumnSection(MessageText.RulesHeader, sbRules.ToString())
                        If objRuleSettings.ImportIfRuleSatisfied Then
                            AddColumnSection(MessageText.RuleResultCaption, MessageText.RuleSatisfiedText)
                        Else
                            AddColumnSection(MessageText.RuleResultCaption, MessageText.RuleNotSatisfiedText)
                        End If
                    Else
                        AddColumnSection(MessageText.ConditionCaption, MessageText.NoConditionText)
                    End If
                End If
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.RuleSummaryError, MessageText.AddingDeleteRuleSection, ex.Message)
            Finally
                If blnSectionAdded Then
                    AddCloseDetail()
                    AddSectionEnd()
                End If
            End Try
        End Sub

        Private Sub AddTargetFileActionSummary(ByVal objTaskSettings As TaskSettings)
            Dim strCheckedOutAction As String
            Dim strComments As String
            Dim blnSectionAdded As Boolean = False
            Try
                ' Delete-only actions get no file action section. Otherwise the import operation
                ' reports the file action, checked-out handling and check-in comment, and any
                ' other operation reports versioning and the comment.
                If objTaskSettings.GetActionType() <> BaseActionType.DeleteItems AndAlso objTaskSettings.GetActionType() <> BaseActionType.DeleteFiles Then
                    Dim strAction As String
                    If operationName = MessageText.ImportOperation Then
                        AddSectionStart()
                        AddDetailSection(MessageText.FileActionHeader)
                        AddDetailBodyStart()
                        blnSectionAdded = True
                        ' The file action row appears only for UpdateFiles with the standard
                        ' action option set. Create and CreateOrUpdate share one text, and any
                        ' ItemAction not listed falls back to the replace text.
                        If objTaskSettings.GetActionType() = BaseActionType.UpdateFiles AndAlso objTaskSettings.Metadata.StandardActionOption Then
                            Select Case objTaskSettings.Metadata.ItemAction
                                Case ItemActionOptions.Replace
                                    strAction = MessageText.ReplaceFileText
                                Case ItemActionOptions.Create, ItemActionOptions.CreateOrUpdate
                                    strAction = MessageText.CreateOrUpdateFileText
                                Case ItemActionOptions.Rename
                                    strAction = MessageText.RenameFileText
                                Case ItemActionOptions.Move
                                    strAction = MessageText.MoveFileText
                                Case Else
                                    strAction = MessageText.ReplaceFileText
                            End Select
                            AddColumnSection(MessageText.FileActionCaption, strAction)
                        End If
                        ' Picks the caption text for how a file checked out by a user is handled:
                        ' skip it, discard the checkout, or check it in.
                        If objTaskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Skip Then
                            strCheckedOutAction = MessageText.SkipCheckedOutText
                        ElseIf objTaskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.DiscardCheckOut Then
                            strCheckedOutAction = MessageText.DiscardCheckOutText
                        ElseIf objTaskSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.CheckIn Then
                            strCheckedOutAction = MessageText.CheckInText
                        End If
                        AddColumnSection(MessageText.CheckedOutFileCaption, strCheckedOutAction)
                        ' The check-in comment rows depend on the comment option. None shows
                        ' NoneText. CustomText shows the comment text, or EmptyCommentText when it
                        ' is empty. FromColumn shows the CheckInComments value under the
                        ' comment-column caption.
                        Select Case objTaskSettings.FileOptions.DefaultCheckInCommentOption
                            Case CheckInCommentOptions.None
                                AddColumnSection(MessageText.CheckInCommentCaption, MessageText.NoneText)
                            Case CheckInCommentOptions.CustomText
                                AddColumnSection(MessageText.CheckInCommentCaption, MessageText.CustomCommentText)
                                strComments = objTaskSettings.FileOptions.CheckInComments
                                If Not String.IsNullOrEmpty(strComments) Then
                                    ' Replaces LessThanSign and GreaterThanSign with their entity
                                    ' texts so that the entered comment is shown as text in the
                                    ' browser document. For example, a comment containing both
                                    ' signs has each one replaced before the row is written.
                                    strComments = strComments.Replace(MessageText.LessThanSign, MessageText.LessThanEntity)
                                    strComments = strComments.Replace(MessageText.GreaterThanSign, MessageText.GreaterThanEntity)
                                    AddColumnSection(MessageText.CommentTextCaption, strComments)
                                Else
                                    AddColumnSection(MessageText.CommentTextCaption, MessageText.EmptyCommentText)
                                End If
                            Case CheckInCommentOptions.FromColumn
                                AddColumnSection(MessageText.CheckInCommentCaption, MessageText.FromColumnText)
                                ' This value is inserted without the sign replacement applied in
                                ' the CustomText case.
                                AddColumnSection(MessageText.CommentColumnCaption, objTaskSettings.FileOptions.CheckInComments)
                        End Select
                    Else
                        AddSectionStart()
                        AddDetailSection(MessageText.VersionHeader)
                        AddDetailBodyStart()
                        blnSectionAdded = True
                        ' Outside the import operation the action row reports only whether a new
                        ' version is suppressed or created. The comment below comes from
                        ' CheckInComments without checking any comment option.
                        If objTaskSettings.FileOptions.VersionSuppressRequired Then
                            strAction = MessageText.SuppressVersionText
                        Else
                            strAction = MessageText.CreateVersionText
                        End If
                        AddColumnSection(MessageText.FileActionCaption, strAction)
                        strComments = objTaskSettings.FileOptions.CheckInComments
                        If Not String.IsNullOrEmpty(strComments) Then
                            strComments = strComments.Replace(MessageText.LessThanSign, MessageText.LessThanEntity)
                            strComments = strComments.Replace(MessageText.GreaterThanSign, MessageText.GreaterThanEntity)
                            AddColumnSection(MessageText.CommentTextCaption, strComments)
                        Else
                            AddColumnSection(MessageText.CommentTextCaption, MessageText.EmptyCommentText)
                        End If
                    End If
                End If
            Catch ex As Exception
                LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingFileActionSection, ex.Message)
            Finally
                ' The closing tags depend only on blnSectionAdded, because each branch opens its
                ' own section with a different header.
                If blnSectionAdded Then
                    AddCloseDetail()
                    AddSectionEnd()
                End If
            End Try
        End Sub

        Private Sub AddMetadataColumnsSummary(ByVal objTaskSettings As TaskSettings)
            Dim objFileMetadata As FileMetadata
            Dim objFolderMetadata As FolderMetadata
            ' The section is written when either list has entries. The Or operator evaluates both
            ' Count calls, so both collections must exist even when the first one is non-empty.
            If objTaskSettings.FolderMetadataColumns.Count > 0 Or objTaskSettings.FileMetadataColumns.Count > 0 Then
                AddSectionStart()
                AddDetailSection(MessageText.MetadataColumnsHeader)
                AddDetailBodyStart()
                Try
                    If objTaskSettings.FileMetadataColumns.Count > 0 Then
                        ' A caption row with an empty value acts as a subheading above the file
                        ' columns. Folder columns get their own subheading further down and always
                        ' come after the file columns.
                        AddColumnSection(MessageText.FileColumnsCaption, "")
                        For Each objFileMetadata In objTaskSettings.FileMetadataColumns
                            ' DisplayValue is preferred when present, and Value is used only when
                            ' DisplayValue is null or empty. For example, an empty DisplayValue
                            ' with Value "A<B" shows Value after sign replacement. Column names
                            ' are written as given.
                            If String.IsNullOrEmpty(objFileMetadata.DisplayValue) Then
                                AddColumnSection(objFileMetadata.ColumnName, objFileMetadata.Value.Replace(MessageText.LessThanSign, MessageText.LessThanEntity).Replace(MessageText.GreaterThanSign, MessageText.GreaterThanEntity))
                            Else
                                AddColumnSection(objFileMetadata.ColumnName, objFileMetadata.DisplayValue.Replace(MessageText.LessThanSign, MessageText.LessThanEntity).Replace(MessageText.GreaterThanSign, MessageText.GreaterThanEntity))
                            End If
                        Next
                    End If
                    If objTaskSettings.FolderMetadataColumns.Count > 0 Then
                        AddColumnSection(MessageText.FolderColumnsCaption, "")
                        For Each objFolderMetadata In objTaskSettings.FolderMetadataColumns
                            If String.IsNullOrEmpty(objFolderMetadata.DisplayValue) Then
                                AddColumnSection(objFolderMetadata.ColumnName, objFolderMetadata.Value.Replace(MessageText.LessThanSign, MessageText.LessThanEntity).Replace(MessageText.GreaterThanSign, MessageText.GreaterThanEntity))
                            Else
                                AddColumnSection(objFolderMetadata.ColumnName, objFolderMetadata.DisplayValue.Replace(MessageText.LessThanSign, MessageText.LessThanEntity).Replace(MessageText.GreaterThanSign, MessageText.GreaterThanEntity))
                            End If
                        Next
                    End If
                Catch ex As Exception
                    LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingMetadataColumnsSection, ex.Message)
                End Try
                AddCloseDetail()
                AddSectionEnd()
            End If
        End Sub

        Private Sub AddInclusionFilterSummary(ByVal objTaskSettings As TaskSettings)
            ' The filter table must exist before it is queried. Only a table with at least one row
            ' matching InclusionFilterExpression produces a section.
            If objTaskSettings.GetFilter().ContentTable IsNot Nothing Then
                Dim drFilters As DataRow() = objTaskSettings.GetFilter().ContentTable.Select(MessageText.InclusionFilterExpression)
                If drFilters.Length > 0 Then
                    Try
                        AddSectionStart()
                        ' The header is decided by the settings' own GetOperationName, not by the
                        ' operationName field. When that name does not match UpdateOperation, the
                        ' body follows the section start with no header.
                        If objTaskSettings.GetOperationName() = MessageText.UpdateOperation Then
                            AddDetailSection(MessageText.InclusionFilterHeader)
                        End If
                        AddDetailBodyStart()
                        reportBuilder.AppendLine(MessageText.FilterTableStart)
                        ' The body is the fixed InclusionFilterContent fragment between the filter
                        ' table tags; the matched rows only decide whether it appears and are not
                        ' written out.
                        reportBuilder.AppendLine(MessageText.InclusionFilterContent)
                        reportBuilder.AppendLine(MessageText.FilterTableEnd)
                    Catch ex As Exception
                        LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingInclusionFilterSection, ex.Message)
                    Finally
                        AddCloseDetail()
                        AddSectionEnd()
                    End Try
                End If
            End If
        End Sub

        Private Sub AddExclusionFilterSummary(ByVal objTaskSettings As TaskSettings)
            ' Mirrors the inclusion filter, using ExclusionFilterExpression and the exclusion
            ' header and content fragments. A task can show both filter sections, one, or neither.
            If objTaskSettings.GetFilter().ContentTable IsNot Nothing Then
                Dim drFilters As DataRow() = objTaskSettings.GetFilter().ContentTable.Select(MessageText.ExclusionFilterExpression)
                If drFilters.Length > 0 Then
                    Try
                        AddSectionStart()
                        If objTaskSettings.GetOperationName() = MessageText.UpdateOperation Then
                            AddDetailSection(MessageText.ExclusionFilterHeader)
                        End If
                        AddDetailBodyStart()
                        reportBuilder.AppendLine(MessageText.FilterTableStart)
                        reportBuilder.AppendLine(MessageText.ExclusionFilterContent)
                        reportBuilder.AppendLine(MessageText.FilterTableEnd)
                    Catch ex As Exception
                        LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.AddingExclusionFilterSection, ex.Message)
                    Finally
                        AddCloseDetail()
                        AddSectionEnd()
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns an empty string unless the destination site uses an alternate user. In that case
        ''' the result is AccountNameStart, then UserContextName, then AccountNameEnd. For a context
        ''' name "svc_import" the result is AccountNameStart &amp; "svc_import" &amp;
        ''' AccountNameEnd. If reading the settings throws, the error is logged and an empty string
        ''' is returned.
        ''' </summary>
        Private Function GetAccountName(ByVal objTaskSettings As TaskSettings) As String
            Dim strAccountName As String = String.Empty
            Try
                Dim enmCredentialType As SiteCredentialType = objTaskSettings.DestinationSite.UserContextType
                If enmCredentialType = SiteCredentialType.AlternateUser Then
                    strAccountName = String.Concat(strAccountName, MessageText.AccountNameStart, objTaskSettings.DestinationSite.UserContextName, MessageText.AccountNameEnd)
                End If
            Catch ex As Exception
                strAccountName = String.Empty
                LogHost.GetLogger().WriteToLog(MessageText.SummaryReportError, MessageText.GetAccountNameOperation, ex.Message)
            End Try
            Return strAccountName
        End Function

#End Region

    End Class
End Namespace
