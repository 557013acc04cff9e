' Renders the saved settings of one task as an HTML summary and shows it in a WebBrowser control.
' Load runs four steps in a fixed order. It creates a fresh StringBuilder and appends fixed header
' markup. It then reads the task's settings through TaskSettings.CreateInstance and turns them
' into sections chosen by task type. Finally it adds the closing tag and assigns the whole text to
' the browser. The section writers append to one shared builder through small helpers that emit
' paragraph, title, table and row markup, so the order of calls is the order of the page, and
' errors are written to ErrorLog rather than raised to the caller.
Imports Pelvera.Dockit.AllList.UIManagement
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.RibbonLibrary.Controls
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application
Imports Pelvera.DMS
Imports System.Windows.Forms
Imports System.Text
Imports System.Globalization

Namespace Pelvera.Dockit.AllList.UIManagement
    ''' <summary>
    ''' Implements ITaskSummaryViewer for one task name, type and settings path fixed at
    ''' construction. The HTML builder lives only for the length of one Load call, so calling Load
    ''' again rebuilds the page from the settings as they are at that moment.
    ''' </summary>
    Public Class TaskSummaryViewer
        Implements Pelvera.DMS.ITaskSummaryViewer

#Region "Variables"
        ''' <summary>
        ''' Task name passed to TaskSettings.CreateInstance together with the type and the settings
        ''' path.
        ''' </summary>
        Private _taskName As String
        ''' <summary>
        ''' Compared with Constants.Lookup and Constants.AllList to choose which sections OnLoad
        ''' writes and how WriteVersionOptions fills its table; any other value yields only the
        ''' empty content block.
        ''' </summary>
        Private _taskType As String
        ''' <summary>
        ''' Receives the finished HTML through DocumentText in OnEndLoad; it is used nowhere else in
        ''' this class.
        ''' </summary>
        Private _contentBrowser As WebBrowser
        ''' <summary>
        ''' Third argument to TaskSettings.CreateInstance; this class never opens the path itself.
        ''' </summary>
        Private _taskSettingsPath As String
        Private _cancelLoad As Boolean
        ''' <summary>
        ''' Backing field for TaskAccountName. OnLoad resets it to empty before reading settings and
        ''' then stores the result of WriteCommandLineArguments in it.
        ''' </summary>
        Private _taskAccountName As String
        ''' <summary>
        ''' Shared output buffer, created by OnPrepareLoad and set to Nothing by OnEndLoad, so it
        ''' can only be used between those two steps of Load.
        ''' </summary>
        Private _documentTextBuilder As StringBuilder
#End Region

#Region "Constructors"

        ''' <summary>
        ''' Intailizes a new instance of task summary viewer.
        ''' </summary>
        ''' <param name="taskName">The task to show the settings.</param>
        ''' <param name="taskType">The type of task</param>
        ''' <param name="contentBrowser">The browser object to show the settings.</param>
        ''' <param name="taskSettingsPath">The path of task settings to read.</param>
        Public Sub New(ByVal taskName As String, _
                       ByVal taskType As String, _
                       ByVal contentBrowser As WebBrowser, _
                       ByVal taskSettingsPath As String)
            ' Only stores the arguments; no settings are read and the browser is untouched until
            ' Load runs.
            _taskName = taskName
            _taskType = taskType
            _contentBrowser = contentBrowser
            _taskSettingsPath = taskSettingsPath
        End Sub

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' The steps depend on each other through _documentTextBuilder. OnPrepareLoad creates the
        ''' builder, so the other three run only when it succeeded. OnEndLoad must come last because
        ''' it publishes the buffer and then discards it. When preparation fails, the browser keeps
        ''' whatever it showed before.
        ''' </summary>
        Public Sub Load() Implements Pelvera.DMS.ITaskSummaryViewer.Load
            If OnPrepareLoad() Then
                OnBeginLoad()
                OnLoad()
                OnEndLoad()
            End If
        End Sub

#End Region

#Region "Public Properties"

        Public Property CancelLoad() As Boolean Implements Pelvera.DMS.ITaskSummaryViewer.CancelLoad
            Get
                Return _cancelLoad
            End Get
            Set(ByVal value As Boolean)
                _cancelLoad = value
            End Set
        End Property

        ''' <summary>
        ''' After Load this holds the credential command fragment built by
        ''' WriteCommandLineArguments. It is empty when settings could not be read or when the
        ''' destination site does not use a context name. A value set from outside is replaced on
        ''' the next Load.
        ''' </summary>
        Public Property TaskAccountName() As String Implements Pelvera.DMS.ITaskSummaryViewer.TaskAccountName
            Get
                Return _taskAccountName
            End Get
            Set(ByVal value As String)
                _taskAccountName = value
            End Set
        End Property

#End Region

#Region "Private Methods"

        ''' <summary>
        ''' Returns True only when a new builder was created; a failure is logged and reported as
        ''' False so Load skips the remaining steps.
        ''' </summary>
        Private Function OnPrepareLoad() As Boolean
            Dim success As Boolean = False
            Try
                _documentTextBuilder = New StringBuilder()
                success = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.TaskSummaryViewer, Constants.PrepareLoadOperation, ex.Message)
            End Try
            Return success
        End Function

        ''' <summary>
        ''' Appends the fixed preamble, head and opening body and content markup, all taken from
        ''' Constants; the EndTag appended in OnEndLoad comes after everything opened here and in
        ''' OnLoad.
        ''' </summary>
        Private Sub OnBeginLoad()
            _documentTextBuilder.AppendLine(Constants.DocType)
            _documentTextBuilder.AppendLine(Constants.BeginHtmlTag)
            _documentTextBuilder.AppendLine(Constants.SpaceText)
            _documentTextBuilder.AppendLine(Constants.EndBodyTag)
            _documentTextBuilder.AppendLine(Constants.EndHtmlTag)
            _documentTextBuilder.AppendLine(Constants.BeginSummaryHtmlTag)
            _documentTextBuilder.AppendLine(Constants.BeginHeadTag)
            _documentTextBuilder.AppendLine(Constants.StyleSheetName)
            _documentTextBuilder.AppendLine(Constants.Type)
            _documentTextBuilder.AppendLine(Constants.EndHeadTag)
            _documentTextBuilder.AppendLine(Constants.BeginBodyTag)
            _documentTextBuilder.AppendLine(Constants.BeginYourTaskSettingsText)
            _documentTextBuilder.AppendLine(Constants.BeginTag)
            _documentTextBuilder.AppendLine(Constants.BeginContentTag)
        End Sub

        ''' <summary>
        ''' Wraps all sections in one div. Reading the settings has its own Try: if CreateInstance
        ''' throws, the message goes into the page, settings stays Nothing and no sections follow,
        ''' but the closing div is still appended.
        ''' </summary>
        Private Sub OnLoad()
            Dim settings As TaskSettings = Nothing
            Try
                _documentTextBuilder.AppendLine(Constants.BeginDivTag)
                Try
                    ' Cleared first so that a failed read leaves an empty account name instead of
                    ' the one from an earlier Load.
                    _taskAccountName = String.Empty
                    settings = TaskSettings.CreateInstance(_taskName, _taskType, _taskSettingsPath)
                    _taskAccountName = WriteCommandLineArguments(settings)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.TaskSummaryViewer, Constants.OnLoadOperation, ex.Message)
                    ' The exception message is placed into the page as it is, between the
                    ' not-supported constants.
                    _documentTextBuilder.AppendLine(Constants.NotSupportedTag + ex.Message + Constants.NotSupportedEndTag)
                End Try
                If Not settings Is Nothing Then
                    ' Lookup tasks get the metadata, template, column-mapping, update-condition
                    ' and version sections in that order; AllList tasks get the longer list below;
                    ' any other type gets no sections.
                    If _taskType = Constants.Lookup Then
                        WriteMetadataOptions(settings)
                        WriteMappingTemplates(settings)
                        WriteColumnMapping(settings)
                        WriteUpdateConditions(settings)
                        WriteVersionOptions(settings)
                    ElseIf _taskType = Constants.AllList Then
                        ' Page order for AllList tasks: target site, custom metadata, folder
                        ' options, update and delete conditions, version options, then the update
                        ' and delete item tables.
                        WriteSiteSettings(settings)
                        WriteCustomMetadataOptions(settings)
                        WriteFolderAndItemOptions(settings)
                        WriteUpdateConditions(settings)
                        WriteDeleteConditions(settings)
                        WriteVersionOptions(settings)
                        WriteItemsToUpdate(settings)
                        WriteItemsToDelete(settings)
                    End If
                End If
                ' Reached only when no section writer lets an exception escape. Several writers,
                ' such as WriteMetadataOptions and WriteCustomMetadataOptions, read settings
                ' before entering their own Try. An exception there lands in the outer handler,
                ' and the remaining sections and this closing div are not appended.
                _documentTextBuilder.AppendLine(Constants.EndDivTag)
            Catch ex As Exception
                ' An escaped exception is only logged; Load still calls OnEndLoad afterwards, so
                ' whatever was appended so far is shown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.OnLoadOperation, ex.Message)
            Finally
                settings = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Closes the document and hands the whole text to the browser in one assignment. It then
        ''' empties and drops the builder so its text is not held between loads.
        ''' </summary>
        Private Sub OnEndLoad()
            _documentTextBuilder.AppendLine(Constants.EndTag)
            _contentBrowser.DocumentText = _documentTextBuilder.ToString()
            _documentTextBuilder.Remove(0, _documentTextBuilder.Length)
            _documentTextBuilder = Nothing
        End Sub

        ''' <summary>
        ''' StartParagraph with EndParagraph and StartTable with EndTable are used in pairs around
        ''' each section. The section writers place the closing pair after their Try, in Finally, or
        ''' behind a flag, so the markup stays balanced when a row throws.
        ''' </summary>
        Private Sub StartParagraph()
            _documentTextBuilder.AppendLine(Constants.BeginParaTag)
        End Sub

        Private Sub EndParagraph()
            _documentTextBuilder.AppendLine(Constants.EndParaTag)
        End Sub

        ''' <summary>
        ''' The title is inserted without escaping, between the strong and font markup taken from
        ''' Constants.
        ''' </summary>
        Private Sub WriteTableTitle(ByVal title As String)
            _documentTextBuilder.AppendLine(Constants.BeginStrongTag)
            _documentTextBuilder.AppendLine(Constants.BeginFontTag + title + Constants.BeginFontEndTag)
            _documentTextBuilder.AppendLine(Constants.EndStrongTag)
        End Sub

        ''' <summary>
        ''' Opens a standard two-column table; EndTable closes it.
        ''' </summary>
        Private Sub StartTable()
            _documentTextBuilder.AppendLine(Constants.BeginTableTag)
        End Sub

        Private Sub StartTemplateTable()
            _documentTextBuilder.AppendLine(Constants.BeginTemplateTableTag)
        End Sub

        ''' <summary>
        ''' Emits one row with a name cell that has its own markup and a plain value cell, followed
        ''' by a blank line. Both strings go into the HTML unchanged; WriteCustomMetadataOptions
        ''' replaces the Less and Greater constants in its values before calling this.
        ''' </summary>
        Private Sub AddTableRow(ByVal name As String, ByVal value As String)
            _documentTextBuilder.AppendLine(Constants.BeginTrTag)
            _documentTextBuilder.AppendLine(Constants.BeginNameTdTag + name + Constants.EndNameTdTag)
            _documentTextBuilder.AppendLine(Constants.BeginTdTag + value + Constants.EndTdTag)
            _documentTextBuilder.AppendLine(Constants.EndTrTag)
            _documentTextBuilder.AppendLine("")
        End Sub
        Private Sub AddColumnMappingTableRow(ByVal destination As String, ByVal type As String, ByVal source As String, ByVal defaultvalue As String)
            _documentTextBuilder.AppendLine(Constants.BeginTrTag)
            _documentTextBuilder.AppendLine(Constants.BeginTdTag + destination + Constants.EndTdTag)
            _documentTextBuilder.AppendLine(Constants.BeginTdTag + type + Constants.EndTdTag)
            _documentTextBuilder.AppendLine(Constants.BeginTdTag + source + Constants.EndTdTag)
            _documentTextBuilder.AppendLine(Constants.BeginTdTag + defaultvalue + Constants.EndTdTag)
            _documentTextBuilder.AppendLine(Constants.EndTrTag)
            _documentTextBuilder.AppendLine("")
        End Sub
        Private Sub EndTable()
            _documentTextBuilder.AppendLine(Constants.EndTableTag)
        End Sub

        ''' <summary>
        ''' Shows where the task writes and which account it runs as. The first row shows the
        ''' library URL when one is set and otherwise the site URL. The account row follows a fixed
        ''' precedence: a claims provider wins over a saved credential, which wins over the
        ''' schedule's user name.
        ''' </summary>
        Private Sub WriteSiteSettings(ByVal settings As TaskSettings)
            StartParagraph()
            WriteTableTitle(Constants.TargetSiteSettings)
            StartTable()
            Try
                ' Example: with TargetLibraryUrl empty and URL set, a Site URL row is written; any
                ' non-empty library URL hides the site URL entirely.
                If String.IsNullOrEmpty(settings.DestinationSite.TargetLibraryUrl) Then
                    AddTableRow(Constants.SiteUrl, settings.DestinationSite.URL)
                Else
                    AddTableRow(Constants.TargetLibrary, settings.DestinationSite.TargetLibraryUrl)
                End If
                ' Scheduled runs describe the account used unattended; unscheduled runs fall back
                ' to the logged-in account unless a credential is saved.
                If settings.ScheduleSettings.EnableSchedule Then
                    If settings.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Claims Then
                        AddTableRow(Constants.UserName, Constants.OdfmServiceAccount)
                    ElseIf settings.DestinationSite.SaveCredential Then
                        ' The saved context name is wrapped by StringFormat.Quotes and placed
                        ' between the two saved-credential constants.
                        AddTableRow(Constants.UserName, Constants.SavedCredentialTag + Pelvera.Windows.Application.Text.StringFormat.Quotes(settings.DestinationSite.UserContextName) + Constants.SavedCredentailUser)
                    Else
                        ' Example: scheduled, not claims, no saved credential and UserName "svc"
                        ' gives the Dollar constant, then "svc", then the CommandLineArguments
                        ' constant. An empty or Nothing UserName shows the service-account text
                        ' instead.
                        If String.IsNullOrEmpty(settings.ScheduleSettings.UserName) Then
                            AddTableRow(Constants.UserName, Constants.ServiceAccount)
                        Else
                            AddTableRow(Constants.UserName, Constants.Dollar + settings.ScheduleSettings.UserName + Constants.CommandLineArguments)
                        End If
                    End If
                Else
                    ' Without a schedule, the claims case and the plain case both show the
                    ' logged-in account; only a saved credential changes the row.
                    If settings.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Claims Then
                        AddTableRow(Constants.UserName, Constants.LoggedInAccount)
                    ElseIf settings.DestinationSite.SaveCredential Then
                        AddTableRow(Constants.UserName, Constants.SavedCredentialTag + Pelvera.Windows.Application.Text.StringFormat.Quotes(settings.DestinationSite.UserContextName) + Constants.SavedCredentailUser)
                    Else
                        AddTableRow(Constants.UserName, Constants.LoggedInAccount)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.SiteSettingsOperation, ex.Message)
            End Try
            ' Outside the Try, so the table and paragraph are closed even when a row failed.
            EndTable()
            EndParagraph()
        End Sub

        ''' <summary>
        ''' Lists the metadata file, its worksheet when it is a spreadsheet, and the reference and
        ''' attachment columns when their options are on.
        ''' </summary>
        Private Sub WriteMetadataOptions(ByVal settings As TaskSettings)
            Dim metadatafile As String = settings.Lookup.MetadataFile
            ' VB's string = treats Nothing as equal to String.Empty, so a missing or an empty file
            ' name skips the section and emits no markup.
            If Not metadatafile = String.Empty Then
                StartParagraph()
                WriteTableTitle(Constants.MetadataOptions)
                StartTable()
                Try
                    AddTableRow(Constants.UploadMetadataFile, Constants.Quotes + metadatafile + Constants.EndQuotes)
                    ' Extension checks ignore case: "Data.XLSX" matches the xlsx constant and gets
                    ' a worksheet row. The first check passes Nothing as the culture, which uses
                    ' the current culture.
                    If metadatafile.EndsWith(Constants.xlsExtn, True, Nothing) OrElse metadatafile.EndsWith(Constants.xlsxExtn, True, CultureInfo.InvariantCulture) Then
                        AddTableRow(Constants.Worksheet, settings.Lookup.MetadataSheet)
                    End If
                    ' Each optional column row appears only when its option flag is set.
                    If settings.Metadata.ReferenceOption Then
                        AddTableRow(Constants.ReferenceColumn, settings.Metadata.ReferenceColumn)
                    End If
                    If settings.Metadata.AttachmentOption Then
                        AddTableRow(Constants.AttachmentColumn, settings.Metadata.AttachmentColumn)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.MetadataOperation, ex.Message)
                End Try
                EndTable()
                EndParagraph()
            End If
        End Sub
        Private Sub WriteColumnMapping(ByVal settings As TaskSettings)
        End Sub

        ''' <summary>
        ''' Always writes both template rows; an empty or Nothing template name is shown as the
        ''' Default constant rather than a blank cell.
        ''' </summary>
        Private Sub WriteMappingTemplates(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(Constants.MappingTemples)
                StartTable()

                If Not String.IsNullOrEmpty(settings.Lookup.DomainTemplateName) Then
                    AddTableRow(Constants.DomainTempate, settings.Lookup.DomainTemplateName)
                Else
                    AddTableRow(Constants.DomainTempate, Constants.[Default])
                End If
                If Not String.IsNullOrEmpty(settings.Lookup.UserTemplateName) Then
                    AddTableRow(Constants.UserTemplate, settings.Lookup.UserTemplateName)
                Else
                    AddTableRow(Constants.UserTemplate, Constants.[Default])
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.MetadataOperation, ex.Message)
            End Try
            EndTable()
            EndParagraph()
        End Sub

        Private Sub WriteListItemOptions(ByVal settings As TaskSettings)
            StartParagraph()
            WriteTableTitle(Constants.MetadataGroupText)
            StartTable()
            Try
                Select Case settings.Lookup.MetadataOption
                    Case MetadataOptions.RetainExistingItems
                        AddTableRow(Constants.HowMetadata, Constants.RetainExisting)
                    Case MetadataOptions.OverwriteExistingItems
                        AddTableRow(Constants.HowMetadata, Constants.OverwriteExisting)
                    Case MetadataOptions.AppendToExistingItems
                        AddTableRow(Constants.HowMetadata, Constants.AppendToExisting)
                    Case MetadataOptions.AppendTextAtTop
                        AddTableRow(Constants.HowMetadata, Constants.AppendTextAtTop)
                End Select
                If settings.Lookup.MetadataOption = MetadataOptions.AppendToExistingItems Or settings.Lookup.MetadataOption = MetadataOptions.AppendTextAtTop Then
                    Dim builder As New StringBuilder()
                    For Each columnName As String In settings.Lookup.Columns
                        builder.AppendFormat(Constants.SeparatorFormat, columnName)
                    Next
                    ' Drops the leading separator added before the first column, which assumes the
                    ' text from SeparatorFormat starts with a two-character separator. With no
                    ' columns the builder is empty and the column row is left out.
                    If builder.Length > 0 Then
                        builder.Remove(0, 2)
                        AddTableRow(Constants.Columns, builder.ToString())
                    End If
                End If
                If settings.Metadata.AttachmentOption Then
                    AddTableRow(Constants.AttachmentColumn, settings.Metadata.AttachmentColumn)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.FourthGroupOperation, ex.Message)
            End Try
            EndTable()
            EndParagraph()
        End Sub

        Private Sub WriteContentTypeOptions(ByVal settings As TaskSettings)

        End Sub

        Private Sub WriteContentApprovalStatusOptions(ByVal settings As TaskSettings)

        End Sub

        ''' <summary>
        ''' Folder and item options are written only when the action type is neither Document nor
        ''' Both; otherwise this method appends nothing.
        ''' </summary>
        Private Sub WriteFolderAndItemOptions(ByVal settings As TaskSettings)
            Dim taskRequired As Boolean = False
            Try
                If Not settings.ActionType = BaseActionType.Document AndAlso Not settings.ActionType = BaseActionType.Both Then
                    StartParagraph()
                    WriteTableTitle(Constants.FolderAndItemOptions)
                    StartTable()
                    taskRequired = True
                    ' The first row comes from ProcessTopLevelOnly and the second from
                    ' ProcessTopLevelFolderOnly; each chooses between a top-level text and an
                    ' all-folders text.
                    If settings.FolderOptions.ProcessTopLevelOnly Then
                        AddTableRow(Constants.FolderOption, Constants.ItemsInTopLevelFolder)
                    Else
                        AddTableRow(Constants.FolderOption, Constants.ItemsInAllFolders)
                    End If
                    If settings.FolderOptions.ProcessTopLevelFolderOnly Then
                        AddTableRow(Constants.ItemOption, Constants.ItemsTopLevelOnly)
                    Else
                        AddTableRow(Constants.ItemOption, Constants.ItemAllFolders)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.SevenGroupOperation, ex.Message)
            Finally
                ' taskRequired is set only after the opening markup, so the closing tags are
                ' written exactly when the opening ones were, including when a row threw.
                If taskRequired Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Describes the update rules when update rule settings exist and the action type is not
        ''' Document.
        ''' </summary>
        Private Sub WriteUpdateConditions(ByVal settings As TaskSettings)
            Dim taskRequired As Boolean = False
            Try
                If Not settings.UpdateRuleSettings Is Nothing AndAlso Not settings.ActionType = BaseActionType.Document Then
                    Dim updateRuleSettings As MetadataRuleSettings = settings.UpdateRuleSettings
                    Dim listOfCondition As List(Of UpdateRules) = settings.metadataRules
                    StartParagraph()
                    WriteTableTitle(Constants.MetadataConditionGroup)
                    StartTable()
                    taskRequired = True
                    ' With conditions on, three rows are written. The first is the all-criteria
                    ' text. The second holds each rule's DisplayRule, formatted by
                    ' ConditionSeparatorFormat and joined in list order into one cell. The third
                    ' says whether metadata is updated when the rules are satisfied or not. With
                    ' conditions off, a single row says so.
                    If updateRuleSettings.ApplyImportCondition Then
                        AddTableRow(Constants.HowMetadata, Constants.ApplyAllCriteriaMet)
                        Dim builder As New StringBuilder()
                        ' An empty rule list gives an empty cell. A Nothing list throws here,
                        ' which is logged, and the table is still closed in Finally.
                        For Each metadataRule As UpdateRules In listOfCondition
                            builder.AppendFormat(Constants.ConditionSeparatorFormat, metadataRule.DisplayRule)
                        Next
                        AddTableRow(Constants.MetadataConditionGroup, builder.ToString())
                        If updateRuleSettings.ImportIfRuleSatisfied Then
                            AddTableRow(Constants.MetadataUpdateText, Constants.UpdateMetadata)
                        Else
                            AddTableRow(Constants.MetadataUpdateText, Constants.UpdateMetadataNotSatisfies)
                        End If
                    Else
                        AddTableRow(Constants.HowMetadata, Constants.DoNotMetadataCondition)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MetadataConditonGroupOperation, Constants.EigthGroupOperation, ex.Message)
            Finally
                ' Same flag guard as in WriteFolderAndItemOptions keeps opening and closing markup
                ' balanced.
                If taskRequired Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors WriteUpdateConditions for delete rules. It is shown when delete rule settings
        ''' exist and the action type is neither Update nor Metadata, and it uses the same title and
        ''' row label constants as the update section.
        ''' </summary>
        Private Sub WriteDeleteConditions(ByVal settings As TaskSettings)
            Dim taskRequired As Boolean = False
            Try
                If Not settings.DeleteRuleSettings Is Nothing AndAlso Not settings.ActionType = BaseActionType.Update AndAlso Not settings.ActionType = BaseActionType.Metadata Then
                    Dim deleteRuleSettings As DeleteRuleSettings = settings.DeleteRuleSettings
                    Dim listOfCondition As List(Of DeleteRules) = settings.deleteRules
                    StartParagraph()
                    WriteTableTitle(Constants.MetadataConditionGroup)
                    StartTable()
                    taskRequired = True
                    If deleteRuleSettings.ApplyImportCondition Then
                        AddTableRow(Constants.HowMetadata, Constants.ApplyAllCriteriaMet)
                        Dim builder As New StringBuilder()
                        For Each deleteRule As DeleteRules In listOfCondition
                            builder.AppendFormat(Constants.ConditionSeparatorFormat, deleteRule.DisplayRule)
                        Next
                        AddTableRow(Constants.MetadataConditionGroup, builder.ToString())
                        If deleteRuleSettings.ImportIfRuleSatisfied Then
                            AddTableRow(Constants.MetadataUpdateText, Constants.UpdateMetadata)
                        Else
                            AddTableRow(Constants.MetadataUpdateText, Constants.UpdateMetadataNotSatisfies)
                        End If
                    Else
                        AddTableRow(Constants.HowMetadata, Constants.DoNotMetadataCondition)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.MetadataConditonGroupOperation, Constants.NinthGroupOperation, ex.Message)
            Finally
                If taskRequired Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        Private Sub WriteFileOptions(ByVal settings As TaskSettings)
            Dim fileOption As String = ""
            Try
                If Not settings.ActionType = BaseActionType.Document AndAlso Not settings.ActionType = BaseActionType.Both Then
                    StartParagraph()
                    WriteTableTitle(Constants.FileOptions)
                    StartTable()
                    If settings.ActionType = BaseActionType.Metadata AndAlso settings.Metadata.StandardActionOption Then
                        Select Case settings.Metadata.ItemAction
                            Case ItemActionOptions.Delete
                                fileOption = Constants.AllData
                            Case ItemActionOptions.MoveItem, ItemActionOptions.CopyItem
                                fileOption = Constants.MoveCopy
                            Case ItemActionOptions.Resubmit
                                fileOption = Constants.Resubmit
                            Case ItemActionOptions.Moved
                                fileOption = Constants.Move
                            Case Else
                                fileOption = Constants.AllData
                        End Select
                    End If
                End If
                AddTableRow(Constants.FileOptionText, fileOption)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.SecondGroupOperation, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        ''' <summary>
        ''' Called for both task types and branches on _taskType again inside. Nothing is written
        ''' when the action type is Document or Both.
        ''' </summary>
        Private Sub WriteVersionOptions(ByVal settings As TaskSettings)
            Dim versionOption As String
            Dim taskRequired As Boolean = False
            Try
                If Not settings.ActionType = BaseActionType.Document AndAlso Not settings.ActionType = BaseActionType.Both Then
                    ' Lookup tasks get a file-options table. For Metadata actions with the
                    ' standard option, the item action is mapped to a text. Mixed actions show the
                    ' metadata-version text. Each such table ends with the unavailable-folders
                    ' row.
                    If _taskType = Constants.Lookup Then
                        StartParagraph()
                        WriteTableTitle(Constants.FileOptions)
                        StartTable()
                        taskRequired = True
                        If settings.ActionType = BaseActionType.Metadata Then
                            If settings.Metadata.StandardActionOption Then
                                ' Example: CopyItem or MoveItem gives MoveCopy, Moved gives Move
                                ' and Resubmit gives Resubmit, while Delete and any unlisted
                                ' action both give AllData. When StandardActionOption is off, no
                                ' action row is written.
                                Select Case settings.Metadata.ItemAction
                                    Case ItemActionOptions.Delete
                                        versionOption = Constants.AllData
                                    Case ItemActionOptions.MoveItem, ItemActionOptions.CopyItem
                                        versionOption = Constants.MoveCopy
                                    Case ItemActionOptions.Resubmit
                                        versionOption = Constants.Resubmit
                                    Case ItemActionOptions.Moved
                                        versionOption = Constants.Move
                                    Case Else
                                        versionOption = Constants.AllData
                                End Select
                                AddTableRow(Constants.FileOptionText, versionOption)
                            End If
                        ElseIf settings.ActionType = BaseActionType.Mixed Then
                            Dim WriteFourthGroup As Boolean = settings.Metadata.MixedActionOption
                            AddTableRow(Constants.FileOptionText, Constants.MetadataVersion)
                        End If
                        ' CreateUnavailableFolders chooses between the create text and the
                        ' do-not-create text.
                        AddTableRow(Constants.UnAvailableFolders, If(settings.FolderOptions.CreateUnavailableFolders, Constants.CreateUnAvailableFolders, Constants.DoNotCreate))
                    Else
                        ' For a non-Lookup task, which among OnLoad's callers means AllList, the
                        ' table shows only whether a version is specified, taken from
                        ' FileOptions.VersionSuppressRequired.
                        StartParagraph()
                        WriteTableTitle(Constants.VersionOptions)
                        StartTable()
                        taskRequired = True
                        If settings.FileOptions.VersionSuppressRequired Then
                            versionOption = Constants.SpecifyVersion
                        Else
                            versionOption = Constants.DoNotSpecifyVersion
                        End If
                        AddTableRow(Constants.FileOptionText, versionOption)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.fifthGroupOperation, ex.Message)
            Finally
                If taskRequired Then
                    EndTable()
                    EndParagraph()
                End If
            End Try

        End Sub

        Private Sub WriteSystemDates(ByVal settings As TaskSettings)

        End Sub

        Private Sub WriteSystemUsers(ByVal settings As TaskSettings)

        End Sub

        ''' <summary>
        ''' The section appears when either column list has entries. File columns come first under a
        ''' Document heading row, then folder columns under a Folder heading row; each heading is a
        ''' row with an empty value.
        ''' </summary>
        Private Sub WriteCustomMetadataOptions(ByVal settings As TaskSettings)
            If settings.FolderMetadataColumns.Count > 0 Or settings.FileMetadataColumns.Count > 0 Then
                StartParagraph()
                WriteTableTitle(Constants.CustomMetadataText)
                StartTable()
                Try
                    If settings.FileMetadataColumns.Count > 0 Then
                        AddTableRow(Constants.DocumentText, "")
                        For Each fileColumn As FileMetadata In settings.FileMetadataColumns
                            ' DisplayValue is preferred, and the raw Value is used only when
                            ' DisplayValue is empty or Nothing. Either value has the Less and
                            ' Greater constants replaced by the LessText and GreaterText constants
                            ' before the row is added.
                            If String.IsNullOrEmpty(fileColumn.DisplayValue) Then
                                AddTableRow(fileColumn.ColumnName, fileColumn.Value.Replace(Constants.Less, Constants.LessText).Replace(Constants.Greater, Constants.GreaterText))
                            Else
                                AddTableRow(fileColumn.ColumnName, fileColumn.DisplayValue.Replace(Constants.Less, Constants.LessText).Replace(Constants.Greater, Constants.GreaterText))
                            End If
                        Next
                    End If
                    If settings.FolderMetadataColumns.Count > 0 Then
                        AddTableRow(Constants.FolderText, "")
                        For Each folderColumn As FolderMetadata In settings.FolderMetadataColumns
                            If String.IsNullOrEmpty(folderColumn.DisplayValue) Then
                                AddTableRow(folderColumn.ColumnName, folderColumn.Value.Replace(Constants.Less, Constants.LessText).Replace(Constants.Greater, Constants.GreaterText))
                            Else
                                AddTableRow(folderColumn.ColumnName, folderColumn.DisplayValue.Replace(Constants.Less, Constants.LessText).Replace(Constants.Greater, Constants.GreaterText))
                            End If
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.SystemMetadataOperation, ex.Message)
                End Try
                EndTable()
                EndParagraph()
            End If
        End Sub

        ''' <summary>
        ''' Shown only when the update-items table exists and its Select with the apply filter
        ''' returns at least one row. The Select result only decides whether the section appears;
        ''' the section itself writes the table with its header markup.
        ''' </summary>
        Private Sub WriteItemsToUpdate(ByVal settings As TaskSettings)
            If Not settings.UpdateItems.ContentTable Is Nothing AndAlso settings.UpdateItems.ContentTable.Select(Constants.OperationApplyQuery).Length > 0 Then
                Try
                    StartParagraph()
                    ' The title check uses the task type stored in the settings, not _taskType.
                    If settings.TaskType = Constants.AllList Then
                        WriteTableTitle(Constants.DocumentsAllListText)
                    End If
                    StartTable()
                    _documentTextBuilder.AppendLine(Constants.BeginThTTag)
                    _documentTextBuilder.AppendLine(Constants.BeginThUTag)
                    _documentTextBuilder.AppendLine(Constants.EndThTag)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.ItemsToUpdateOperation, ex.Message)
                Finally
                    ' Closing markup sits in Finally, so it follows whatever opening markup was
                    ' written before a failure.
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as WriteItemsToUpdate, but filtered with the delete query over the same
        ''' UpdateItems table and with its own title and header markup.
        ''' </summary>
        Private Sub WriteItemsToDelete(ByVal settings As TaskSettings)
            If Not settings.UpdateItems.ContentTable Is Nothing AndAlso settings.UpdateItems.ContentTable.Select(Constants.OperationDeleteQuery).Length > 0 Then
                Try
                    StartParagraph()
                    If settings.TaskType = Constants.AllList Then
                        WriteTableTitle(Constants.DeleteDocumentsAllList)
                    End If
                    StartTable()
                    _documentTextBuilder.AppendLine(Constants.BeginThTTag)
                    _documentTextBuilder.AppendLine(Constants.BeginThFTag)
                    _documentTextBuilder.AppendLine(Constants.EndThTag)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.ItemsToDeleteOperation, ex.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Appends nothing to the page; it returns the text that OnLoad stores in TaskAccountName.
        ''' </summary>
        Private Function WriteCommandLineArguments(ByVal settings As TaskSettings) As String
            Dim siteCredentials As String = String.Empty
            Try
                Dim credentialType As SiteCredentialType = settings.DestinationSite.UserContextType
                ' Only the ContextName credential type produces text. Example: context name "ops"
                ' gives SiteCredentialCommand, then "ops", then SiteCredentialEndCommand; every
                ' other type returns an empty string.
                If credentialType = SiteCredentialType.ContextName Then
                    siteCredentials &= Constants.SiteCredentialCommand & settings.DestinationSite.UserContextName & Constants.SiteCredentialEndCommand
                End If
            Catch ex As Exception
                ' Any failure, such as a Nothing DestinationSite, is logged and yields an empty
                ' string rather than a partial fragment.
                siteCredentials = String.Empty
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.SummaryExceptionMessage, Constants.CommandLineArgumentsOperation, ex.Message)
            End Try
            Return siteCredentials
        End Function

#End Region

    End Class
End Namespace
