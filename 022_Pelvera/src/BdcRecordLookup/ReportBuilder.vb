' Builds a report of an update task's saved settings and shows it in a WebBrowser control by
' assigning the assembled text to its DocumentText. Load runs a fixed pipeline: LoadObjects
' creates the shared StringBuilder, and MetadataXmlData writes the header. LoadContent then loads
' TaskSettings from the stored path, mode and target element and appends one section per settings
' group chosen by the mode, and DrawHTML appends the footer, pushes the text to the control and
' drops the builder. Every section writes into that one builder through small Begin/End and row
' primitives, each opening a paragraph, a bold title and a table and closing them afterwards.
' Section helpers log their own exceptions through ErrorLog and carry on, so one broken settings
' group leaves the rest of the report in place.
Imports System.Globalization
Imports System.Text
Imports AllListUpdatingWizard
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace BdcRecordLookup
''' <summary>
''' Holds the inputs for one task report and the buffer that all section writers share. The inputs
''' are fixed at construction, and sb exists only between LoadObjects and DrawHTML within a call to
''' Load.
''' </summary>
Public Class ReportBuilder
    Inherits ReportBase

    ''' <summary>
    ''' File path passed unchanged to TaskSettings.Load in LoadContent; it is not opened or checked
    ''' here.
    ''' </summary>
    Private updatingTaskXMLPath As String
    ''' <summary>
    ''' Compared with ResourceStrings.MetadataFileMode and ResourceStrings.SiteMode to choose which
    ''' sections LoadContent writes and which layout LoadVersionCreationSettings uses. A value
    ''' matching neither leaves the settings part of the report with only its title and footer.
    ''' </summary>
    Private updateTaskMode As String
    ''' <summary>
    ''' Control that receives the finished report; DrawHTML replaces its DocumentText at the end of
    ''' every Load whose LoadObjects step succeeded.
    ''' </summary>
    Private webBrList As WebBrowser
    ''' <summary>
    ''' Passed as the third argument of TaskSettings.Load, together with the path and the mode.
    ''' </summary>
    Private strTargetElmt As String
    Private myCancelLoad As Boolean
    ''' <summary>
    ''' Backing field of TaskAccountName. LoadContent clears it and then fills it from
    ''' GetDestinationSiteURL, so any value assigned before Load is replaced.
    ''' </summary>
    Private strAccountVal As String
    ''' <summary>
    ''' Report buffer written by every helper. It is Nothing before the first Load and again after
    ''' DrawHTML, so calling a section helper outside Load's sequence would fail with a null
    ''' reference.
    ''' </summary>
    Private sb As StringBuilder

    ''' <summary>
    ''' Only stores the four inputs; nothing is read or rendered until Load runs, so the same
    ''' instance can be loaded again later against the same path, mode and control.
    ''' </summary>
    Public Sub New(ByVal updatingTaskXMLPath As String, ByVal updateTaskMode As String, ByVal webBrList As WebBrowser, ByVal strTargetElmt As String)
        Me.updatingTaskXMLPath = updatingTaskXMLPath
        Me.updateTaskMode = updateTaskMode
        Me.webBrList = webBrList
        Me.strTargetElmt = strTargetElmt
    End Sub

    ''' <summary>
    ''' The order is required: the header must come first, and LoadContent appends the body into the
    ''' same builder. DrawHTML must run last because it writes the footer and then discards the
    ''' builder. When LoadObjects reports failure, none of the later steps run and the control keeps
    ''' its previous document.
    ''' </summary>
    Public Sub Load()
        ' LoadObjects returns False only when creating the builder throws, so in practice the rest
        ' of the pipeline runs on every call.
        If LoadObjects() Then
            MetadataXmlData()
            LoadContent()
            ' Rendering happens even when LoadContent logged errors, so a partly filled report is
            ' still shown.
            DrawHTML()
        End If
    End Sub

    Public Property CancelLoad() As Boolean
        Get
            Return myCancelLoad
        End Get
        Set(value As Boolean)
            myCancelLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the account text computed during LoadContent and is meant to be read after Load. It is
    ''' empty when the task file could not be loaded or the destination does not use
    ''' UserCredentials.
    ''' </summary>
    Public Property TaskAccountName() As String
        Get
            Return strAccountVal
        End Get
        Set(value As String)
            strAccountVal = value
        End Set
    End Property

    ''' <summary>
    ''' Returns its result through the function name. The initial False stands whenever the Try
    ''' fails before the True assignment is reached.
    ''' </summary>
    Private Function LoadObjects() As Boolean
        LoadObjects = False
        Try
            ' A fresh builder is created on every Load because DrawHTML releases the previous one
            ' at the end of each run.
            sb = New StringBuilder
            LoadObjects = True
        Catch ex As Exception
            ' The failure is only logged; Load sees False and skips the header, the body and the
            ' rendering.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LoadObjectsFunctionName, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Writes the fourteen header fragments in fixed numeric order, one per line, so reordering
    ''' these calls would reorder the start of the document. Nothing here depends on the task
    ''' settings, and it must run before LoadContent appends the body.
    ''' </summary>
    Private Sub MetadataXmlData()
        sb.AppendLine(ResourceStrings.HtmlHeaderPart1)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart2)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart3)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart4)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart5)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart6)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart7)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart8)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart9)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart10)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart11)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart12)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart13)
        sb.AppendLine(ResourceStrings.HtmlHeaderPart14)
    End Sub

    ''' <summary>
    ''' Appends the settings title, loads the task, writes the mode-specific sections and then the
    ''' settings footer. A failed TaskSettings.Load is reported inside the page as an error line and
    ''' leaves only the title and footer. Sections appear on the page in the order of the calls
    ''' below.
    ''' </summary>
    Private Sub LoadContent()
        ' Declared outside the inner Try so the check after it can tell whether the load
        ' succeeded; it stays Nothing when TaskSettings.Load throws.
        Dim updateTaskSettings As TaskSettings = Nothing
        Try
            ' Written before the load so the page has its section title even when loading fails.
            sb.AppendLine(ResourceStrings.TaskSettingsTitle)
            Try
                ' Cleared first so a failed load leaves TaskAccountName empty rather than holding
                ' the account text of an earlier run.
                strAccountVal = String.Empty
                updateTaskSettings = TaskSettings.Load(updatingTaskXMLPath, updateTaskMode, strTargetElmt)
                ' GetDestinationSiteURL logs its own failures and returns empty text, so an
                ' exception reaching the Catch below comes from TaskSettings.Load.
                strAccountVal = GetDestinationSiteURL(updateTaskSettings)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleName, ResourceStrings.LoadContentFunctionName, ex.Message)
                ' Besides logging, the exception message is placed into the report between the
                ' error prefix and suffix, so the reader of the page sees why no settings follow.
                sb.AppendLine(String.Concat(ResourceStrings.SettingsErrorPrefix, ex.Message, ResourceStrings.SettingsErrorSuffix))
            End Try
            ' With no settings object, only the settings title and footer are written.
            If updateTaskSettings IsNot Nothing Then
                ' Metadata-file mode writes, in order, the metadata file, template, update rule
                ' and version sections.
                If updateTaskMode = ResourceStrings.MetadataFileMode Then
                    LoadMetadataFileSettings(updateTaskSettings)
                    LoadTemplateRelatedSettings(updateTaskSettings)
                    LoadUpdateRuleSetting(updateTaskSettings)
                    LoadVersionCreationSettings(updateTaskSettings)
                ElseIf updateTaskMode = ResourceStrings.SiteMode Then
                    LoadSiteSettings(updateTaskSettings)
                    LoadTaskAdditionalMetadataColumns(updateTaskSettings)
                    LoadFolderSettings(updateTaskSettings)
                    LoadUpdateRuleSetting(updateTaskSettings)
                    LoadImportRuleSetting(updateTaskSettings)
                    LoadVersionCreationSettings(updateTaskSettings)
                    LoadTaskAdditionalSiteColumns(updateTaskSettings)
                    LoadTaskAdditionalContentTypeColumns(updateTaskSettings)
                End If
            End If
            ' Reached only when no exception escapes the helpers above; if one does, the outer
            ' handler logs it and this footer is not written.
            sb.AppendLine(ResourceStrings.TaskSettingsFooter)
        Catch ex As Exception
            ' This handler logs under ModuleName while the inner one uses LogModuleName, so
            ' failures from this method can appear under two module names in the log.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadContentFunctionName, ex.Message)
        Finally
            ' Releases only the local reference at the end of the method.
            updateTaskSettings = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Final step of Load. It closes the document, hands the whole text to the control in one
    ''' assignment, then empties and releases the builder so the next Load starts from scratch.
    ''' </summary>
    Private Sub DrawHTML()
        sb.AppendLine(ResourceStrings.HtmlFooter)
        ' Assigning DocumentText makes the WebBrowser load the string as its document, replacing
        ' whatever it showed before.
        webBrList.DocumentText = sb.ToString
        ' Clearing the content before dropping the reference releases the text buffer. After the
        ' next line sb is Nothing until LoadObjects runs again.
        sb.Remove(0, sb.Length)
        sb = Nothing
    End Sub

    ''' <summary>
    ''' Low-level writers: each appends one fixed fragment on its own line. Section helpers pair
    ''' every Begin call with the matching End call, either after their Try or in a Finally.
    ''' </summary>
    Private Sub LoadBeginParagraph()
        sb.AppendLine(ResourceStrings.BeginParagraph)
    End Sub

    Private Sub LoadEndParagraph()
        sb.AppendLine(ResourceStrings.EndParagraph)
    End Sub

    ''' <summary>
    ''' Emits three lines: the bold opener, the value wrapped in its prefix and suffix, and the bold
    ''' closer. The value is inserted as given; callers that need characters substituted, such as
    ''' the open square bracket, do that before calling.
    ''' </summary>
    Private Sub LoadBold(ByVal Value As String)
        sb.AppendLine(ResourceStrings.BeginBold)
        sb.AppendLine(String.Concat(ResourceStrings.BoldTextPrefix, Value, ResourceStrings.BoldTextSuffix))
        sb.AppendLine(ResourceStrings.EndBold)
    End Sub

    ''' <summary>
    ''' Opens the table used by the two-cell label/value sections; the wide variant below is used by
    ''' the sections that write four-cell rows.
    ''' </summary>
    Private Sub LoadBeginTable()
        sb.AppendLine(ResourceStrings.BeginTable)
    End Sub

    Private Sub LoadBeginWideTable()
        sb.AppendLine(ResourceStrings.BeginWideTable)
    End Sub

    ''' <summary>
    ''' Writes one label/value row as five lines: row start, label cell, value cell, row end and an
    ''' empty line. For example, BuildMetadataRow(TemplateNameLabel, "T") places TemplateNameLabel
    ''' between BeginLabelCell and EndLabelCell and "T" between BeginValueCell and EndValueCell.
    ''' Section sub-headings are written by passing an empty value.
    ''' </summary>
    Private Sub BuildMetadataRow(ByVal FirstColumn As String, ByVal Description As String)
        sb.AppendLine(ResourceStrings.BeginRow)
        ' Only the first cell uses the label markup; every other cell in this class uses the value
        ' markup.
        sb.AppendLine(String.Concat(ResourceStrings.BeginLabelCell, FirstColumn, ResourceStrings.EndLabelCell))
        sb.AppendLine(String.Concat(ResourceStrings.BeginValueCell, Description, ResourceStrings.EndValueCell))
        sb.AppendLine(ResourceStrings.EndRow)
        sb.AppendLine("")
    End Sub

    ''' <summary>
    ''' Four-cell row whose cells all use the value markup, in the same order as the header row
    ''' written in LoadMetadataSettings: column, option, value and alternate value. Despite the
    ''' parameter names, callers pass the configured value third and the alternate value fourth.
    ''' </summary>
    Private Sub BuildAdditionalMetadataRow(ByVal Column As String, ByVal Value As String, ByVal fontColor As String, ByVal System_column As String)
        sb.AppendLine(ResourceStrings.BeginRow)
        sb.AppendLine(String.Concat(ResourceStrings.BeginValueCell, Column, ResourceStrings.EndValueCell))
        sb.AppendLine(String.Concat(ResourceStrings.BeginValueCell, Value, ResourceStrings.EndValueCell))
        sb.AppendLine(String.Concat(ResourceStrings.BeginValueCell, fontColor, ResourceStrings.EndValueCell))
        sb.AppendLine(String.Concat(ResourceStrings.BeginValueCell, System_column, ResourceStrings.EndValueCell))
        sb.AppendLine(ResourceStrings.EndRow)
        sb.AppendLine("")
    End Sub

    Private Sub LoadEndTable()
        sb.AppendLine(ResourceStrings.EndTable)
    End Sub

    ''' <summary>
    ''' Writes the destination and the account the task runs under. The opening markup comes before
    ''' the Try and the closing markup after it, so a failure while reading settings still leaves a
    ''' closed table holding whatever rows were written.
    ''' </summary>
    Private Sub LoadSiteSettings(ByVal updateTaskSettings As TaskSettings)
        LoadBeginParagraph()
        LoadBold(ResourceStrings.SiteSettingsTitle)
        LoadBeginTable()
        Try
            ' A configured target library URL is shown instead of the site URL; the site URL
            ' appears only when the library URL is Nothing or empty.
            If String.IsNullOrEmpty(updateTaskSettings.DestinationSite.TargetLibraryUrl) Then
                BuildMetadataRow(ResourceStrings.SiteUrlLabel, updateTaskSettings.DestinationSite.URL)
            Else
                BuildMetadataRow(ResourceStrings.TargetLibraryLabel, updateTaskSettings.DestinationSite.TargetLibraryUrl)
            End If
            ' A scheduled task shows the account that runs the schedule
            If updateTaskSettings.ScheduleSettings.EnableSchedule Then
                ' Precedence for scheduled tasks: the O365 provider wins, then a saved credential,
                ' then the schedule's own user name, and finally the current user. For example,
                ' EnableSchedule True, a non-O365 provider, SaveCredential False and an empty
                ' UserName produce the CurrentUserAccount text.
                If updateTaskSettings.DestinationSite.Provider = StsProvider.O365 Then
                    BuildMetadataRow(ResourceStrings.AccountInfoLabel, ResourceStrings.ScheduledOffice365Account)
                ElseIf updateTaskSettings.DestinationSite.SaveCredential Then
                    ' The stored user context name goes through StringFormat.Quotes and is then
                    ' wrapped in the account prefix and suffix; unscheduled tasks use the same
                    ' form below.
                    BuildMetadataRow(ResourceStrings.AccountInfoLabel, String.Concat(ResourceStrings.AccountQuotePrefix, StringFormat.Quotes(updateTaskSettings.DestinationSite.UserContextName), ResourceStrings.AccountQuoteSuffix))
                Else
                    If String.IsNullOrEmpty(updateTaskSettings.ScheduleSettings.UserName) Then
                        BuildMetadataRow(ResourceStrings.AccountInfoLabel, ResourceStrings.CurrentUserAccount)
                    Else
                        ' The schedule user name is wrapped in its own prefix and suffix without
                        ' the Quotes step used for saved credentials.
                        BuildMetadataRow(ResourceStrings.AccountInfoLabel, String.Concat(ResourceStrings.ScheduleUserPrefix, updateTaskSettings.ScheduleSettings.UserName, ResourceStrings.ScheduleUserSuffix))
                    End If
                End If
            Else
                ' Unscheduled tasks follow the same order but have no schedule user, so anything
                ' that is neither O365 nor a saved credential shows the current user.
                If updateTaskSettings.DestinationSite.Provider = StsProvider.O365 Then
                    BuildMetadataRow(ResourceStrings.AccountInfoLabel, ResourceStrings.Office365Account)
                ElseIf updateTaskSettings.DestinationSite.SaveCredential Then
                    BuildMetadataRow(ResourceStrings.AccountInfoLabel, String.Concat(ResourceStrings.AccountQuotePrefix, StringFormat.Quotes(updateTaskSettings.DestinationSite.UserContextName), ResourceStrings.AccountQuoteSuffix))
                Else
                    BuildMetadataRow(ResourceStrings.AccountInfoLabel, ResourceStrings.CurrentUserAccount)
                End If
            End If
        Catch ex As Exception
            ' The error is only logged; the table is still closed below.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadSiteSettingsFunctionName, ex.Message)
        End Try
        LoadEndTable()
        LoadEndParagraph()
    End Sub

    ''' <summary>
    ''' Writes the lookup file section only when MetadataFile is not empty. In Visual Basic a
    ''' Nothing string compares equal to String.Empty, so a missing value also skips the section.
    ''' MetadataFile is read outside the Try, so an exception there reaches LoadContent's outer
    ''' handler.
    ''' </summary>
    Private Sub LoadMetadataFileSettings(ByVal updateTaskSettings As TaskSettings)
        Dim metadataFile As String = updateTaskSettings.Lookup.MetadataFile
        If metadataFile <> String.Empty Then
            LoadBeginParagraph()
            LoadBold(ResourceStrings.MetadataFileTitle)
            LoadBeginTable()
            Try
                ' The file name is always the first row, wrapped in its prefix and suffix.
                BuildMetadataRow(ResourceStrings.MetadataFileLabel, String.Concat(ResourceStrings.MetadataFilePrefix, metadataFile, ResourceStrings.MetadataFileSuffix))
                ' The sheet row is added only for names ending in ExcelFileExtension or
                ' ExcelOpenXmlFileExtension, compared ignoring case. The first check passes
                ' Nothing as the culture, which makes EndsWith use the current culture; the second
                ' uses the invariant culture.
                If metadataFile.EndsWith(ResourceStrings.ExcelFileExtension, True, Nothing) OrElse metadataFile.EndsWith(ResourceStrings.ExcelOpenXmlFileExtension, True, CultureInfo.InvariantCulture) Then
                    BuildMetadataRow(ResourceStrings.MetadataSheetLabel, updateTaskSettings.Lookup.MetadataSheet)
                End If
                ' The reference column row appears only when ReferenceOption is set, independently
                ' of the action rows below.
                If updateTaskSettings.Metadata.ReferenceOption Then
                    BuildMetadataRow(ResourceStrings.ReferenceColumnLabel, updateTaskSettings.Metadata.ReferenceColumn)
                End If
                ' A mixed action shows the action column and takes the place of the per-item
                ' action row. Otherwise one of five ItemAction values picks the text, and any
                ' other ItemAction value adds no row.
                If updateTaskSettings.Metadata.MixedActionOption Then
                    BuildMetadataRow(ResourceStrings.ActionColumnLabel, updateTaskSettings.Metadata.ActionColumn)
                ElseIf updateTaskSettings.Metadata.ItemAction = ItemActionOptions.supressversioning Then
                    BuildMetadataRow(ResourceStrings.ItemActionLabel, ResourceStrings.SuppressVersioningAction)
                ElseIf updateTaskSettings.Metadata.ItemAction = ItemActionOptions.KeepCurrentVersion Then
                    BuildMetadataRow(ResourceStrings.ItemActionLabel, ResourceStrings.KeepVersionAction)
                ElseIf updateTaskSettings.Metadata.ItemAction = ItemActionOptions.UpdateandsuppressLMimeversion Then
                    BuildMetadataRow(ResourceStrings.ItemActionLabel, ResourceStrings.UpdateAndSuppressVersionAction)
                ElseIf updateTaskSettings.Metadata.ItemAction = ItemActionOptions.CreateNewVersion Then
                    BuildMetadataRow(ResourceStrings.ItemActionLabel, ResourceStrings.CreateNewVersionAction)
                ElseIf updateTaskSettings.Metadata.ItemAction = ItemActionOptions.CreateMajorVersion Then
                    BuildMetadataRow(ResourceStrings.ItemActionLabel, ResourceStrings.CreateMajorVersionAction)
                End If
            Catch ex As Exception
                ' Logged under LoadMetadataSettingsFunctionName; the table is still closed below.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadMetadataSettingsFunctionName, ex.Message)
            End Try
            LoadEndTable()
            LoadEndParagraph()
        End If
    End Sub

    ''' <summary>
    ''' Four-column summary of the mapping template named by Lookup.TemplateName, written only when
    ''' MappingOption is UseMappingTemplate: folder metadata, then file metadata, then the column
    ''' mapping list. MappingSettings.Load runs before the option check and outside the Try, so it
    ''' is called even when the section is skipped, and its exceptions reach the caller.
    ''' </summary>
    Private Sub LoadMetadataSettings(ByVal updateTaskSettings As TaskSettings)
        Dim loadTaskRelatedSettings As Boolean = False
        Dim _mappingSettings As MappingSettings = MappingSettings.Load(updateTaskSettings.Lookup.TemplateName)
        Dim formattedMetadataColumnComment As String
        Dim formattedItemMetadataColumnComment As String
        Dim formattedCheckInComment As String

        If updateTaskSettings.Lookup.MappingOption = MappingOptions.UseMappingTemplate Then
            Try
                LoadBeginParagraph()
                LoadBold(String.Concat(ResourceStrings.TemplateTitlePrefix, updateTaskSettings.Lookup.TemplateName))
                LoadBold(ResourceStrings.FolderMetadataTitle)
                LoadBeginWideTable()
                ' Set after the opening markup so the Finally knows closing markup is owed, even
                ' if a later Select throws.
                loadTaskRelatedSettings = True
                ' Header row whose four cells match the argument order of
                ' BuildAdditionalMetadataRow: column, option, value and alternate value.
                sb.AppendLine(ResourceStrings.BeginRow)
                sb.AppendLine(ResourceStrings.HeaderColumnCell)
                sb.AppendLine(ResourceStrings.HeaderOptionCell)
                sb.AppendLine(ResourceStrings.HeaderValueCell)
                sb.AppendLine(ResourceStrings.HeaderAlternateValueCell)
                sb.AppendLine(ResourceStrings.EndRow)
                sb.AppendLine("")
                ' Each Select maps a stored option to an option label; the third cell is the
                ' configured value and the fourth is always the alternate value. Unlisted options
                ' reach the Case Else and are shown as copied from the source, with the
                ' source-date placeholder in place of the stored value.
                Select Case _mappingSettings.MetadataSettings.FolderCreatedDateOptions
                    Case SystemDateUpdateOptions.UseaDefinedValue
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.DefinedValueOption, _mappingSettings.MetadataSettings.FolderCreatedDate, _mappingSettings.MetadataSettings.AlternateFolderCreatedDate)
                    Case SystemDateUpdateOptions.PreviousImportDate
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FolderCreatedDate, _mappingSettings.MetadataSettings.AlternateFolderCreatedDate)
                    Case SystemDateUpdateOptions.PreviousImportDateTime
                        ' PreviousImportDateTime is labelled with the default-value option text,
                        ' while PreviousImportDate above is labelled as mapped.
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FolderCreatedDate, _mappingSettings.MetadataSettings.AlternateFolderCreatedDate)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceDateValue, _mappingSettings.MetadataSettings.AlternateFolderCreatedDate)
                End Select
                Select Case _mappingSettings.MetadataSettings.FolderModifiedDateOptions
                    Case SystemDateUpdateOptions.UseaDefinedValue
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.DefinedValueOption, _mappingSettings.MetadataSettings.FolderModifiedDate, _mappingSettings.MetadataSettings.AlternateFolderModifiedDate)
                    Case SystemDateUpdateOptions.PreviousImportDate
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FolderModifiedDate, _mappingSettings.MetadataSettings.AlternateFolderModifiedDate)
                    Case SystemDateUpdateOptions.PreviousImportDateTime
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FolderModifiedDate, _mappingSettings.MetadataSettings.AlternateFolderModifiedDate)
                    ' CurrentRunDateTime shows EmptyValue instead of the stored modified date; in
                    ' the folder section this case exists only for the modified date, not the
                    ' created date.
                    Case SystemDateUpdateOptions.CurrentRunDateTime
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.CurrentValueOption, ResourceStrings.EmptyValue, _mappingSettings.MetadataSettings.AlternateFolderModifiedDate)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceDateValue, _mappingSettings.MetadataSettings.AlternateFolderModifiedDate)
                End Select
                ' User options follow the same scheme as dates. UseByID and SpecifiedUser show the
                ' stored user under their own labels, PreviousImportUser is labelled as mapped,
                ' and unlisted options are shown as copied from the source with the source-user
                ' placeholder.
                Select Case _mappingSettings.MetadataSettings.FolderCreatedByOptions
                    Case SystemUserUpdateOptions.UseByID
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FolderCreatedBy, _mappingSettings.MetadataSettings.AlternateFolderCreatedBy)
                    Case SystemUserUpdateOptions.PreviousImportUser
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FolderCreatedBy, _mappingSettings.MetadataSettings.AlternateFolderCreatedBy)
                    Case SystemUserUpdateOptions.SpecifiedUser
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.SpecifiedUserOption, _mappingSettings.MetadataSettings.FolderCreatedBy, _mappingSettings.MetadataSettings.AlternateFolderCreatedBy)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceUserValue, _mappingSettings.MetadataSettings.AlternateFolderCreatedBy)
                End Select
                Select Case _mappingSettings.MetadataSettings.FolderModifiedByOptions
                    Case SystemUserUpdateOptions.UseByID
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FolderModifiedBy, _mappingSettings.MetadataSettings.AlternateFolderModifiedBy)
                    Case SystemUserUpdateOptions.PreviousImportUser
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FolderModifiedBy, _mappingSettings.MetadataSettings.AlternateFolderModifiedBy)
                    Case SystemUserUpdateOptions.SpecifiedUser
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.SpecifiedUserOption, _mappingSettings.MetadataSettings.FolderModifiedBy, _mappingSettings.MetadataSettings.AlternateFolderModifiedBy)
                    ' CurrentRunUser shows EmptyValue, in the same way CurrentRunDateTime does for
                    ' the modified date.
                    Case SystemUserUpdateOptions.CurrentRunUser
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.CurrentValueOption, ResourceStrings.EmptyValue, _mappingSettings.MetadataSettings.AlternateFolderModifiedBy)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceUserValue, _mappingSettings.MetadataSettings.AlternateFolderModifiedBy)
                End Select
                ' There is no Case Else here, so a folder content-type option outside the four
                ' listed adds no content-type row. MapContentType is labelled copy-from-source
                ' with the source placeholder; the other three show the stored content type.
                Select Case _mappingSettings.MetadataSettings.FolderContentTypeOption
                    Case ContentTypeOptions.MapContentType
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceContentTypeValue, _mappingSettings.MetadataSettings.AlternateFolderContentType)
                    Case ContentTypeOptions.SpecifyContentType
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FolderContentType, _mappingSettings.MetadataSettings.AlternateFolderContentType)
                    Case ContentTypeOptions.KeepExistingCT
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FolderContentType, _mappingSettings.MetadataSettings.AlternateFolderContentType)
                    Case ContentTypeOptions.SpecifyContentTypeFromSource
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.ContentTypeFromSourceOption, _mappingSettings.MetadataSettings.FolderContentType, _mappingSettings.MetadataSettings.AlternateFolderContentType)
                End Select
                ' CopyFromSource and CopyFromList share the copy-from-source label for folders.
                ' Any other status is a fixed status: its enum name is shown, with each Underscore
                ' resource replaced by the Space resource.
                Select Case _mappingSettings.MetadataSettings.FolderContentApprovalStatus
                    Case ContentApprovalStatusOptions.CopyFromSource, ContentApprovalStatusOptions.CopyFromList
                        BuildAdditionalMetadataRow(ResourceStrings.ContentApprovalStatusLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceApprovalStatusValue, _mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus)
                    Case ContentApprovalStatusOptions.MapContentApprovalStatus
                        BuildAdditionalMetadataRow(ResourceStrings.ContentApprovalStatusLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName, _mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.ContentApprovalStatusLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FolderContentApprovalStatus.ToString().Replace(ResourceStrings.Underscore, ResourceStrings.Space), _mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus)
                End Select
                Select Case _mappingSettings.MetadataSettings.FolderApproverCommentsOption
                    Case ApproverCommentOptions.CopyFromSource
                        BuildAdditionalMetadataRow(ResourceStrings.ApproverCommentLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.EmptyValue, _mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatusComment)
                    Case ApproverCommentOptions.MapContentApprovalStatusComment
                        BuildAdditionalMetadataRow(ResourceStrings.ApproverCommentLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FolderContentApprovalStatusComment, _mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatusComment)
                    Case Else
                        ' For a default comment, each OpenSquareBracket resource is replaced with
                        ' HtmlOpenSquareBracket before insertion. If the stored comment is
                        ' Nothing, Replace throws and the outer Catch logs it, so no further rows
                        ' are written.
                        formattedMetadataColumnComment = _mappingSettings.MetadataSettings.FolderContentApprovalStatusComment.Replace(ResourceStrings.OpenSquareBracket, ResourceStrings.HtmlOpenSquareBracket)
                        BuildAdditionalMetadataRow(ResourceStrings.ApproverCommentLabel, ResourceStrings.UseDefaultValueOption, formattedMetadataColumnComment, _mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatusComment)
                End Select

                ' The file section repeats the folder layout in a second paragraph and wide table
                ' with the same header row. File options add CopyFromList cases that the folder
                ' Selects do not have.
                LoadBeginParagraph()
                LoadBold(ResourceStrings.FileMetadataTitle)
                LoadBeginWideTable()
                loadTaskRelatedSettings = True
                sb.AppendLine(ResourceStrings.BeginRow)
                sb.AppendLine(ResourceStrings.HeaderColumnCell)
                sb.AppendLine(ResourceStrings.HeaderOptionCell)
                sb.AppendLine(ResourceStrings.HeaderValueCell)
                sb.AppendLine(ResourceStrings.HeaderAlternateValueCell)
                sb.AppendLine(ResourceStrings.EndRow)
                sb.AppendLine("")
                Select Case _mappingSettings.MetadataSettings.FileCreatedDateOptions
                    Case SystemDateUpdateOptions.UseaDefinedValue
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.DefinedValueOption, _mappingSettings.MetadataSettings.FileCreatedDate, _mappingSettings.MetadataSettings.AlternateFileCreatedDate)
                    Case SystemDateUpdateOptions.PreviousImportDate
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FileCreatedDate, _mappingSettings.MetadataSettings.AlternateFileCreatedDate)
                    Case SystemDateUpdateOptions.PreviousImportDateTime
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FileCreatedDate, _mappingSettings.MetadataSettings.AlternateFileCreatedDate)
                    ' CopyFromList for file dates shows the stored value with the copy-from-list
                    ' label instead of falling into the copy-from-source Case Else.
                    Case SystemDateUpdateOptions.CopyFromList
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.CopyFromListOption, _mappingSettings.MetadataSettings.FileCreatedDate, _mappingSettings.MetadataSettings.AlternateFileCreatedDate)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedDateLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceDateValue, _mappingSettings.MetadataSettings.AlternateFileCreatedDate)
                End Select
                Select Case _mappingSettings.MetadataSettings.FileModifiedDateOptions
                    Case SystemDateUpdateOptions.UseaDefinedValue
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.DefinedValueOption, _mappingSettings.MetadataSettings.FileModifiedDate, _mappingSettings.MetadataSettings.AlternateFileModifiedDate)
                    Case SystemDateUpdateOptions.PreviousImportDate
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FileModifiedDate, _mappingSettings.MetadataSettings.AlternateFileModifiedDate)
                    Case SystemDateUpdateOptions.PreviousImportDateTime
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FileModifiedDate, _mappingSettings.MetadataSettings.AlternateFileModifiedDate)
                    Case SystemDateUpdateOptions.CurrentRunDateTime
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.CurrentValueOption, ResourceStrings.EmptyValue, _mappingSettings.MetadataSettings.AlternateFileModifiedDate)
                    Case SystemDateUpdateOptions.CopyFromList
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.CopyFromListOption, _mappingSettings.MetadataSettings.FileModifiedDate, _mappingSettings.MetadataSettings.AlternateFileModifiedDate)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedDateLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceDateValue, _mappingSettings.MetadataSettings.AlternateFileModifiedDate)
                End Select
                Select Case _mappingSettings.MetadataSettings.FileCreatedByOptions
                    Case SystemUserUpdateOptions.UseByID
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FileCreatedBy, _mappingSettings.MetadataSettings.AlternateFileCreatedBy)
                    Case SystemUserUpdateOptions.PreviousImportUser
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FileCreatedBy, _mappingSettings.MetadataSettings.AlternateFileCreatedBy)
                    Case SystemUserUpdateOptions.SpecifiedUser
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.SpecifiedUserOption, _mappingSettings.MetadataSettings.FileCreatedBy, _mappingSettings.MetadataSettings.AlternateFileCreatedBy)
                    ' CopyFromList for the file creator shows the stored user under the
                    ' copy-from-list label.
                    Case SystemUserUpdateOptions.CopyFromList
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.CopyFromListOption, _mappingSettings.MetadataSettings.FileCreatedBy, _mappingSettings.MetadataSettings.AlternateFileCreatedBy)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.CreatedByLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceUserValue, _mappingSettings.MetadataSettings.AlternateFileCreatedBy)
                End Select
                Select Case _mappingSettings.MetadataSettings.FileModifiedByOptions
                    Case SystemUserUpdateOptions.UseByID
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FileModifiedBy, _mappingSettings.MetadataSettings.AlternateFileModifiedBy)
                    Case SystemUserUpdateOptions.PreviousImportUser
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FileModifiedBy, _mappingSettings.MetadataSettings.AlternateFileModifiedBy)
                    Case SystemUserUpdateOptions.SpecifiedUser
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.SpecifiedUserOption, _mappingSettings.MetadataSettings.FileModifiedBy, _mappingSettings.MetadataSettings.AlternateFileModifiedBy)
                    Case SystemUserUpdateOptions.CurrentRunUser
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.CurrentValueOption, ResourceStrings.EmptyValue, _mappingSettings.MetadataSettings.AlternateFileModifiedBy)
                    Case SystemUserUpdateOptions.CopyFromList
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.CopyFromListOption, _mappingSettings.MetadataSettings.FileModifiedBy, _mappingSettings.MetadataSettings.AlternateFileModifiedBy)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.ModifiedByLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceUserValue, _mappingSettings.MetadataSettings.AlternateFileModifiedBy)
                End Select
                Select Case _mappingSettings.MetadataSettings.FileContentTypeOption
                    Case ContentTypeOptions.MapContentType
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceContentTypeValue, _mappingSettings.MetadataSettings.AlternateFileContentType)
                    Case ContentTypeOptions.SpecifyContentType
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FileContentType, _mappingSettings.MetadataSettings.AlternateFileContentType)
                    Case ContentTypeOptions.KeepExistingCT
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FileContentType, _mappingSettings.MetadataSettings.AlternateFileContentType)
                    ' CopyContentTypeFromList exists only for files; as in the folder Select,
                    ' there is no Case Else.
                    Case ContentTypeOptions.CopyContentTypeFromList
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.CopyFromListOption, _mappingSettings.MetadataSettings.FileContentType, _mappingSettings.MetadataSettings.AlternateFileContentType)
                    Case ContentTypeOptions.SpecifyContentTypeFromSource
                        BuildAdditionalMetadataRow(ResourceStrings.ContentTypeLabel, ResourceStrings.ContentTypeFromSourceOption, _mappingSettings.MetadataSettings.FileContentType, _mappingSettings.MetadataSettings.AlternateFileContentType)
                End Select
                ' Unlike the folder section, CopyFromList has its own row here, showing the status
                ' column name.
                Select Case _mappingSettings.MetadataSettings.FileContentApprovalStatus
                    Case ContentApprovalStatusOptions.CopyFromSource
                        BuildAdditionalMetadataRow(ResourceStrings.ContentApprovalStatusLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.SourceApprovalStatusValue, _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                    Case ContentApprovalStatusOptions.MapContentApprovalStatus
                        BuildAdditionalMetadataRow(ResourceStrings.ContentApprovalStatusLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                    Case ContentApprovalStatusOptions.CopyFromList
                        BuildAdditionalMetadataRow(ResourceStrings.ContentApprovalStatusLabel, ResourceStrings.CopyFromListOption, _mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                    Case Else
                        BuildAdditionalMetadataRow(ResourceStrings.ContentApprovalStatusLabel, ResourceStrings.UseDefaultValueOption, _mappingSettings.MetadataSettings.FileContentApprovalStatus.ToString().Replace(ResourceStrings.Underscore, ResourceStrings.Space), _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                End Select
                Select Case _mappingSettings.MetadataSettings.FileApproverCommentsOption
                    Case ApproverCommentOptions.CopyFromSource
                        BuildAdditionalMetadataRow(ResourceStrings.ApproverCommentLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.EmptyValue, _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                    Case ApproverCommentOptions.MapContentApprovalStatusComment
                        BuildAdditionalMetadataRow(ResourceStrings.ApproverCommentLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.FileContentApprovalStatusComment, _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                    Case Else
                        ' Same bracket replacement as the folder comment; a Nothing file comment
                        ' ends the section through the outer Catch.
                        formattedItemMetadataColumnComment = _mappingSettings.MetadataSettings.FileContentApprovalStatusComment.Replace(ResourceStrings.OpenSquareBracket, ResourceStrings.HtmlOpenSquareBracket)
                        BuildAdditionalMetadataRow(ResourceStrings.ApproverCommentLabel, ResourceStrings.UseDefaultValueOption, formattedItemMetadataColumnComment, _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                End Select
                ' Clearing check-in comments is shown with the copy-from-source label and an empty
                ' value, and keeping them shows the stored comments as mapped. Anything else is
                ' treated as a default comment and escaped like the approver comments.
                Select Case _mappingSettings.MetadataSettings.CheckInCommentOption
                    Case CheckInCommentOptions.ClearCheckInComments
                        BuildAdditionalMetadataRow(ResourceStrings.CheckInCommentLabel, ResourceStrings.CopyFromSourceOption, ResourceStrings.EmptyValue, _mappingSettings.MetadataSettings.AlternateCheckInComments)
                    Case CheckInCommentOptions.KeepExistingCheckInComments
                        BuildAdditionalMetadataRow(ResourceStrings.CheckInCommentLabel, ResourceStrings.MappedOption, _mappingSettings.MetadataSettings.CheckInComments, _mappingSettings.MetadataSettings.AlternateCheckInComments)
                    Case Else
                        formattedCheckInComment = _mappingSettings.MetadataSettings.CheckInComments.Replace(ResourceStrings.OpenSquareBracket, ResourceStrings.HtmlOpenSquareBracket)
                        BuildAdditionalMetadataRow(ResourceStrings.CheckInCommentLabel, ResourceStrings.UseDefaultValueOption, formattedCheckInComment, _mappingSettings.MetadataSettings.AlternateCheckInComments)
                End Select
                ' The mapping list is written only when the template has at least one column.
                If _mappingSettings.ColumnMapping.Columns.Count > 0 Then
                    LoadBeginParagraph()
                    LoadBold(ResourceStrings.ColumnMappingTitle)
                    LoadBeginWideTable()
                    loadTaskRelatedSettings = True
                    sb.AppendLine(ResourceStrings.BeginRow)
                    sb.AppendLine(ResourceStrings.HeaderColumnCell)
                    sb.AppendLine(ResourceStrings.HeaderOptionCell)
                    sb.AppendLine(ResourceStrings.HeaderValueCell)
                    sb.AppendLine(ResourceStrings.HeaderAlternateValueCell)
                    sb.AppendLine(ResourceStrings.EndRow)
                    sb.AppendLine("")
                    For Each mappingColumn As MappingColumns In _mappingSettings.ColumnMapping.Columns
                        ' Each mapping column becomes one four-cell row of destination, type,
                        ' source and default value, in collection order.
                        BuildAdditionalMetadataRow(mappingColumn.Destination, mappingColumn.type, mappingColumn.Source, mappingColumn.DefaultValue)
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadMappingSettingsFunctionName, ex.Message)
            Finally
                ' Closing markup is appended only when the opening markup was written, whether the
                ' Try finished or threw.
                If loadTaskRelatedSettings Then
                    LoadEndTable()
                    LoadEndParagraph()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Template names for the task. The closing markup follows the Try, so it is written after any
    ''' logged failure as well.
    ''' </summary>
    Private Sub LoadTemplateRelatedSettings(ByVal updateTaskSettings As TaskSettings)
        Try
            LoadBeginParagraph()
            LoadBold(ResourceStrings.TemplateSettingsTitle)
            LoadBeginTable()
            If String.IsNullOrEmpty(updateTaskSettings.Lookup.TemplateName) Then
                ' With no template named, a single row shows the none text and the template option
                ' row is left out.
                BuildMetadataRow(ResourceStrings.TemplateNameLabel, ResourceStrings.NoneText)
            Else
                BuildMetadataRow(ResourceStrings.TemplateNameLabel, updateTaskSettings.Lookup.TemplateName)
                ' The option reads yes only for MetadataOption UsetheTemplate. IIf evaluates both
                ' branches and returns Object, hence the CStr; both branches are plain resource
                ' strings, so evaluating both has no side effect.
                BuildMetadataRow(ResourceStrings.TemplateOptionLabel, CStr(IIf(updateTaskSettings.Lookup.MetadataOption = MetadataOptions.UsetheTemplate, ResourceStrings.YesText, ResourceStrings.NoText)))
            End If
            ' Domain and user template rows appear only when those names are set.
            If Not String.IsNullOrEmpty(updateTaskSettings.Lookup.DomainTemplateName) Then
                BuildMetadataRow(ResourceStrings.DomainTemplateLabel, updateTaskSettings.Lookup.DomainTemplateName)
            End If
            If Not String.IsNullOrEmpty(updateTaskSettings.Lookup.UserTemplateName) Then
                BuildMetadataRow(ResourceStrings.UserTemplateLabel, updateTaskSettings.Lookup.UserTemplateName)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadMetadataSettingsFunctionName, ex.Message)
        End Try
        LoadEndTable()
        LoadEndParagraph()
    End Sub

    ''' <summary>
    ''' Writes the task's metadata action, the columns to map, the attachment column and the fill-in
    ''' append mode as two-cell rows.
    ''' </summary>
    Private Sub LoadTaskRelatedSettings(ByVal updateTaskSettings As TaskSettings)
        LoadBeginParagraph()
        LoadBold(ResourceStrings.TaskMetadataTitle)
        LoadBeginTable()
        Try
            ' A MetadataOption outside the four listed adds no action row.
            Select Case updateTaskSettings.Lookup.MetadataOption
                Case MetadataOptions.MapMetadata
                    BuildMetadataRow(ResourceStrings.ActionLabel, ResourceStrings.MapMetadataText)
                Case MetadataOptions.UsetheTemplate
                    BuildMetadataRow(ResourceStrings.ActionLabel, ResourceStrings.UseTemplateMetadataText)
                Case MetadataOptions.OverridetheTemplate
                    BuildMetadataRow(ResourceStrings.ActionLabel, ResourceStrings.OverrideTemplateMetadataText)
                Case MetadataOptions.MapToTheColumnMapping
                    BuildMetadataRow(ResourceStrings.ActionLabel, ResourceStrings.MapToColumnMappingText)
            End Select
            ' The column list is built only for the override and column-mapping options. Or
            ' evaluates both comparisons, which is harmless for enum equality.
            If updateTaskSettings.Lookup.MetadataOption = MetadataOptions.OverridetheTemplate Or updateTaskSettings.Lookup.MetadataOption = MetadataOptions.MapToTheColumnMapping Then
                Dim columnDetail As New StringBuilder
                ' Each column name is formatted with CommaFormat, and the first two characters of
                ' the joined text are then removed, which strips a leading two-character separator
                ' when CommaFormat puts one before each name.
                For Each columnName As String In updateTaskSettings.Lookup.Columns
                    columnDetail.AppendFormat(ResourceStrings.CommaFormat, columnName)
                Next
                ' The length check keeps Remove from throwing ArgumentOutOfRangeException when
                ' there are no columns; an empty list yields an empty value cell.
                If columnDetail.Length >= 2 Then
                    columnDetail.Remove(0, 2)
                End If
                BuildMetadataRow(ResourceStrings.ColumnsToMapLabel, columnDetail.ToString())
            End If
            ' The attachment column row appears only when AttachmentOption is set.
            If updateTaskSettings.Metadata.AttachmentOption Then
                BuildMetadataRow(ResourceStrings.AttachmentColumnLabel, updateTaskSettings.Metadata.AttachmentColumn)
            End If
            ' ReplaceExistingText and NewAtBeginning have their own texts; every other fill-in
            ' setting is shown as appending at the end.
            If updateTaskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.ReplaceExistingText Then
                BuildMetadataRow(ResourceStrings.AppendOptionsLabel, ResourceStrings.ReplaceExistingText)
            ElseIf updateTaskSettings.Metadata.AllowFillInSettings = FillInFieldAppendType.NewAtBeginning Then
                BuildMetadataRow(ResourceStrings.AppendOptionsLabel, ResourceStrings.NewAtBeginningText)
            Else
                BuildMetadataRow(ResourceStrings.AppendOptionsLabel, ResourceStrings.NewAtEndText)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadTaskRelatedSettingsFunctionName, ex.Message)
        End Try
        LoadEndTable()
        LoadEndParagraph()
    End Sub

    ''' <summary>
    ''' Two-cell summary of the folder and file content-type choices from the mapping template.
    ''' MappingSettings.Load is inside the Try here, so if it fails nothing is written, not even the
    ''' opening markup, and the flag keeps the Finally from closing anything.
    ''' </summary>
    Private Sub LoadSharePointLibraryContentTypes(ByVal updateTaskSettings As TaskSettings)
        Dim LoadSettings As Boolean = False
        Try
            Dim _mappingSettings As MappingSettings = MappingSettings.Load(updateTaskSettings.Lookup.TemplateName)
            LoadBeginParagraph()
            LoadBold(ResourceStrings.ContentTypeLabel)
            LoadBeginTable()
            LoadSettings = True
            ' Choices other than MapContentType add a second row naming the chosen content type;
            ' an unlisted folder option adds no row.
            Select Case _mappingSettings.MetadataSettings.FolderContentTypeOption
                Case ContentTypeOptions.MapContentType
                    BuildMetadataRow(ResourceStrings.FolderContentTypeLabel, ResourceStrings.CopyContentTypeFromSourceText)
                Case ContentTypeOptions.SpecifyContentType
                    BuildMetadataRow(ResourceStrings.FolderContentTypeLabel, ResourceStrings.SelectContentTypeText)
                    BuildMetadataRow(ResourceStrings.SelectedFolderContentTypeLabel, _mappingSettings.MetadataSettings.FolderContentType)
                Case ContentTypeOptions.KeepExistingCT
                    BuildMetadataRow(ResourceStrings.FolderContentTypeLabel, ResourceStrings.KeepExistingContentTypeText)
                    BuildMetadataRow(ResourceStrings.ExistingFolderContentTypeLabel, _mappingSettings.MetadataSettings.FolderContentType)
                Case ContentTypeOptions.SpecifyContentTypeFromSource
                    BuildMetadataRow(ResourceStrings.FolderContentTypeLabel, ResourceStrings.ContentTypeFromSourceText)
                    BuildMetadataRow(ResourceStrings.SourceFolderContentTypeLabel, _mappingSettings.MetadataSettings.FolderContentType)
            End Select
            ' A row with a blank label and an empty value separates the folder rows from the file
            ' rows.
            BuildMetadataRow(ResourceStrings.BlankColumn, "")

            Select Case _mappingSettings.MetadataSettings.FileContentTypeOption
                Case ContentTypeOptions.MapContentType
                    BuildMetadataRow(ResourceStrings.FileContentTypeLabel, ResourceStrings.CopyContentTypeFromSourceText)
                Case ContentTypeOptions.SpecifyContentType
                    BuildMetadataRow(ResourceStrings.FileContentTypeLabel, ResourceStrings.SelectContentTypeText)
                    BuildMetadataRow(ResourceStrings.SelectedFileContentTypeLabel, _mappingSettings.MetadataSettings.FileContentType)
                Case ContentTypeOptions.KeepExistingCT
                    BuildMetadataRow(ResourceStrings.FileContentTypeLabel, ResourceStrings.KeepExistingContentTypeText)
                    BuildMetadataRow(ResourceStrings.ExistingFileContentTypeLabel, _mappingSettings.MetadataSettings.FileContentType)
                Case ContentTypeOptions.SpecifyContentTypeFromSource
                    BuildMetadataRow(ResourceStrings.FileContentTypeLabel, ResourceStrings.ContentTypeFromSourceText)
                    BuildMetadataRow(ResourceStrings.SourceFileContentTypeLabel, _mappingSettings.MetadataSettings.FileContentType)
                ' CopyContentTypeFromList is matched but adds no file content-type row, just like
                ' any unlisted option.
                Case ContentTypeOptions.CopyContentTypeFromList
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadContentTypesFunctionName, ex.Message)
        Finally
            If LoadSettings Then
                LoadEndTable()
                LoadEndParagraph()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same two-cell layout for the approval status and approver comments of folders, then
    ''' of files, with a blank row between them. MappingSettings.Load is inside the Try, and the
    ''' flag closes only what was opened.
    ''' </summary>
    Private Sub LoadContentApprovalSetting(ByVal updateTaskSettings As TaskSettings)
        Dim _loadSettings As Boolean = False
        Try
            Dim _mappingSettings As MappingSettings = MappingSettings.Load(updateTaskSettings.Lookup.TemplateName)
            LoadBeginParagraph()
            LoadBold(ResourceStrings.ContentApprovalStatusLabel)
            LoadBeginTable()
            _loadSettings = True
            ' A mapped status adds a second row with the status column name. Every status other
            ' than CopyFromSource and the mapped one, CopyFromList included, shows its enum name
            ' with the Underscore resource replaced by the Space resource.
            Select Case _mappingSettings.MetadataSettings.FolderContentApprovalStatus
                Case ContentApprovalStatusOptions.CopyFromSource
                    BuildMetadataRow(ResourceStrings.FolderApprovalStatusLabel, ResourceStrings.ApprovalCopyFromSourceText)
                Case ContentApprovalStatusOptions.MapContentApprovalStatus
                    BuildMetadataRow(ResourceStrings.FolderApprovalStatusLabel, ResourceStrings.ApprovalMapToColumnText)
                    BuildMetadataRow(ResourceStrings.FolderApprovalColumnLabel, _mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName)
                Case Else
                    BuildMetadataRow(ResourceStrings.FolderApprovalStatusLabel, _mappingSettings.MetadataSettings.FolderContentApprovalStatus.ToString().Replace(ResourceStrings.Underscore, ResourceStrings.Space))
            End Select
            ' The comment rows differ mainly in their label. Copy-from-source shows fixed text,
            ' while mapped and default comments both show the stored comment, under a column label
            ' or a default label.
            Select Case _mappingSettings.MetadataSettings.FolderApproverCommentsOption
                Case ApproverCommentOptions.CopyFromSource
                    BuildMetadataRow(ResourceStrings.FolderApproverCommentLabel, ResourceStrings.ApproverCommentCopyFromSourceText)
                Case ApproverCommentOptions.MapContentApprovalStatusComment
                    BuildMetadataRow(ResourceStrings.FolderApproverCommentColumnLabel, _mappingSettings.MetadataSettings.FolderContentApprovalStatusComment)
                Case Else
                    BuildMetadataRow(ResourceStrings.FolderApproverCommentDefaultLabel, _mappingSettings.MetadataSettings.FolderContentApprovalStatusComment)
            End Select

            BuildMetadataRow(ResourceStrings.BlankColumn, "")

            ' File status follows the same three-way choice as the folder status above.
            Select Case _mappingSettings.MetadataSettings.FileContentApprovalStatus
                Case ContentApprovalStatusOptions.CopyFromSource
                    BuildMetadataRow(ResourceStrings.FileApprovalStatusLabel, ResourceStrings.ApprovalCopyFromSourceText)
                Case ContentApprovalStatusOptions.MapContentApprovalStatus
                    BuildMetadataRow(ResourceStrings.FileApprovalStatusLabel, ResourceStrings.ApprovalMapToColumnText)
                    BuildMetadataRow(ResourceStrings.FileApprovalColumnLabel, _mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName)
                Case Else
                    BuildMetadataRow(ResourceStrings.FileApprovalStatusLabel, _mappingSettings.MetadataSettings.FileContentApprovalStatus.ToString().Replace(ResourceStrings.Underscore, ResourceStrings.Space))
            End Select
            Select Case _mappingSettings.MetadataSettings.FileApproverCommentsOption
                Case ApproverCommentOptions.CopyFromSource
                    BuildMetadataRow(ResourceStrings.FileApproverCommentLabel, ResourceStrings.ApproverCommentCopyFromSourceText)
                Case ApproverCommentOptions.MapContentApprovalStatusComment
                    BuildMetadataRow(ResourceStrings.FileApproverCommentColumnLabel, _mappingSettings.MetadataSettings.FileContentApprovalStatusComment)
                Case Else
                    BuildMetadataRow(ResourceStrings.FileApproverCommentDefaultLabel, _mappingSettings.MetadataSettings.FileContentApprovalStatusComment)
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadContentApprovalFunctionName, ex.Message)
        Finally
            If _loadSettings Then
                LoadEndTable()
                LoadEndParagraph()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Folder traversal options, skipped for the two delete-type actions. The closing markup sits
    ''' in the Finally, so it also follows any logged failure.
    ''' </summary>
    Private Sub LoadFolderSettings(ByVal updateTaskSettings As TaskSettings)
        Try
            If updateTaskSettings.GetActionType() <> BaseActionType.CreateandDeleteItem AndAlso updateTaskSettings.GetActionType() <> BaseActionType.DeleteItemOnly Then
                LoadBeginParagraph()
                LoadBold(ResourceStrings.FolderSettingsTitle)
                LoadBeginTable()
                ' Each of the two options always produces one row showing its yes or no text.
                If updateTaskSettings.FolderOptions.ProcessTopLevelOnly Then
                    BuildMetadataRow(ResourceStrings.TopLevelOnlyLabel, ResourceStrings.TopLevelOnlyYes)
                Else
                    BuildMetadataRow(ResourceStrings.TopLevelOnlyLabel, ResourceStrings.TopLevelOnlyNo)
                End If
                If updateTaskSettings.FolderOptions.ProcessTopLevelFolderOnly Then
                    BuildMetadataRow(ResourceStrings.TopLevelFolderOnlyLabel, ResourceStrings.TopLevelFolderOnlyYes)
                Else
                    BuildMetadataRow(ResourceStrings.TopLevelFolderOnlyLabel, ResourceStrings.TopLevelFolderOnlyNo)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadFolderSettingsFunctionName, ex.Message)
        Finally
            LoadEndTable()
            LoadEndParagraph()
        End Try
    End Sub

    ''' <summary>
    ''' Update-rule section, written when UpdateRuleSettings exists and the action is neither of the
    ''' two delete-type actions. When conditions apply, every rule is listed and followed by whether
    ''' matching items are updated or skipped; otherwise a single update-all row is written. The
    ''' closing markup is in the Finally.
    ''' </summary>
    Private Sub LoadUpdateRuleSetting(ByVal updateTaskSettings As TaskSettings)
        Dim ruleSettings As MetadataRuleSettings
        Dim metadataRules As List(Of UpdateRules)
        Dim ruleDetail As StringBuilder
        Try
            If updateTaskSettings.UpdateRuleSettings IsNot Nothing AndAlso updateTaskSettings.GetActionType() <> BaseActionType.CreateandDeleteItem AndAlso updateTaskSettings.GetActionType() <> BaseActionType.DeleteItemOnly Then
                ruleSettings = updateTaskSettings.UpdateRuleSettings
                ' The listed rules come from metadataRules, read separately from
                ' UpdateRuleSettings; a Nothing list makes the For Each throw, which is logged.
                metadataRules = updateTaskSettings.metadataRules
                LoadBeginParagraph()
                LoadBold(ResourceStrings.RuleTitle)
                LoadBeginTable()
                If ruleSettings.ApplyImportCondition Then
                    BuildMetadataRow(ResourceStrings.ActionLabel, ResourceStrings.DefineConditionText)
                    ruleDetail = New StringBuilder
                    For Each rule As UpdateRules In metadataRules
                        ' Each rule's DisplayRule is formatted with RuleNumberFormat and the
                        ' results are concatenated in list order into one value cell; an empty
                        ' list gives an empty cell.
                        ruleDetail.AppendFormat(ResourceStrings.RuleNumberFormat, rule.DisplayRule)
                    Next
                    BuildMetadataRow(ResourceStrings.RuleTitle, ruleDetail.ToString())
                    ' ImportIfRuleSatisfied picks between the update and skip texts for items that
                    ' match.
                    If ruleSettings.ImportIfRuleSatisfied Then
                        BuildMetadataRow(ResourceStrings.IfRuleSatisfiedLabel, ResourceStrings.UpdateItemText)
                    Else
                        BuildMetadataRow(ResourceStrings.IfRuleSatisfiedLabel, ResourceStrings.SkipItemText)
                    End If
                Else
                    BuildMetadataRow(ResourceStrings.ActionLabel, ResourceStrings.UpdateAllText)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.RuleModuleName, ResourceStrings.LoadUpdateRuleFunctionName, ex.Message)
        Finally
            LoadEndTable()
            LoadEndParagraph()
        End Try
    End Sub

    ''' <summary>
    ''' Same layout as LoadUpdateRuleSetting, but driven by DeleteRuleSettings and the deleteRules
    ''' list, and shown only when the action is neither CreateNewItem nor UpdateExistingItem. It
    ''' reuses the update section's title, action and outcome texts.
    ''' </summary>
    Private Sub LoadImportRuleSetting(ByVal updateTaskSettings As TaskSettings)
        Dim deleteRules As List(Of DeleteRules)
        Dim ruleSettings As DeleteRuleSettings
        Dim ruleDetail As StringBuilder
        Try
            If updateTaskSettings.DeleteRuleSettings IsNot Nothing AndAlso updateTaskSettings.GetActionType() <> BaseActionType.CreateNewItem AndAlso updateTaskSettings.GetActionType() <> BaseActionType.UpdateExistingItem Then
                ruleSettings = updateTaskSettings.DeleteRuleSettings
                deleteRules = updateTaskSettings.deleteRules
                LoadBeginParagraph()
                LoadBold(ResourceStrings.RuleTitle)
                LoadBeginTable()
                ' When conditions are off, one row with the update-all text is written, as in the
                ' update-rule section.
                If ruleSettings.ApplyImportCondition Then
                    BuildMetadataRow(ResourceStrings.ActionLabel, ResourceStrings.DefineConditionText)
                    ruleDetail = New StringBuilder
                    For Each rule As DeleteRules In deleteRules
                        ruleDetail.AppendFormat(ResourceStrings.RuleNumberFormat, rule.DisplayRule)
                    Next
                    BuildMetadataRow(ResourceStrings.RuleTitle, ruleDetail.ToString())
                    If ruleSettings.ImportIfRuleSatisfied Then
                        BuildMetadataRow(ResourceStrings.IfRuleSatisfiedLabel, ResourceStrings.UpdateItemText)
                    Else
                        BuildMetadataRow(ResourceStrings.IfRuleSatisfiedLabel, ResourceStrings.SkipItemText)
                    End If
                Else
                    BuildMetadataRow(ResourceStrings.ActionLabel, ResourceStrings.UpdateAllText)
                End If
            End If
        Catch ex As Exception
            ' Logged under the rule module name, with the delete-rule function name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.RuleModuleName, ResourceStrings.LoadDeleteRuleFunctionName, ex.Message)
        Finally
            LoadEndTable()
            LoadEndParagraph()
        End Try
    End Sub

    ''' <summary>
    ''' Computes the version action text for existing-item updates that use the standard action. The
    ''' VersionActionLabel row is written after the If blocks, so it is appended on every call, with
    ''' an empty value when the action type or StandardActionOption condition is not met.
    ''' </summary>
    Private Sub LoadMetadataLookupSettings(ByVal updateTaskSettings As TaskSettings)
        Dim strlookupColumns As String = ""
        Try
            If updateTaskSettings.GetActionType() <> BaseActionType.CreateandDeleteItem AndAlso updateTaskSettings.GetActionType() <> BaseActionType.DeleteItemOnly Then
                LoadBeginParagraph()
                LoadBold(ResourceStrings.ExecutionSettingsTitle)
                LoadBeginTable()
                If updateTaskSettings.GetActionType() = BaseActionType.UpdateExistingItem AndAlso updateTaskSettings.Metadata.StandardActionOption Then
                    ' The two suppression options share one text. Any unlisted ItemAction falls
                    ' back to the create-new-version text, the same as CreateNewVersion itself.
                    Select Case updateTaskSettings.Metadata.ItemAction
                        Case ItemActionOptions.CreateNewVersion
                            strlookupColumns = ResourceStrings.CreateNewVersionText
                        Case ItemActionOptions.supressversioning, ItemActionOptions.UpdateandsuppressLMimeversion
                            strlookupColumns = ResourceStrings.SuppressVersioningText
                        Case ItemActionOptions.LastModifieddatetimeofparentfolder
                            strlookupColumns = ResourceStrings.LastModifiedOfParentFolderText
                        Case ItemActionOptions.FilesystemattributeoftheFile
                            strlookupColumns = ResourceStrings.FileSystemAttributeText
                        Case Else
                            strlookupColumns = ResourceStrings.CreateNewVersionText
                    End Select
                End If
            End If
            BuildMetadataRow(ResourceStrings.VersionActionLabel, strlookupColumns)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadItemActionFunctionName, ex.Message)
        Finally
            LoadEndTable()
            LoadEndParagraph()
        End Try
    End Sub

    ''' <summary>
    ''' Version section whose layout depends on updateTaskMode, skipped for the two delete-type
    ''' actions. The loadSettings flag makes the Finally close only what was opened.
    ''' </summary>
    Private Sub LoadVersionCreationSettings(ByVal updateTaskSettings As TaskSettings)
        Dim loadSettings As Boolean = False
        Try
            If updateTaskSettings.GetActionType() <> BaseActionType.CreateandDeleteItem AndAlso updateTaskSettings.GetActionType() <> BaseActionType.DeleteItemOnly Then
                Dim itemActionToAppend As String
                ' In metadata-file mode an execution-settings table is opened, and the version row
                ' is added only for UpdateExistingItem with StandardActionOption; otherwise the
                ' table stays empty.
                If updateTaskMode = ResourceStrings.MetadataFileMode Then
                    LoadBeginParagraph()
                    LoadBold(ResourceStrings.ExecutionSettingsTitle)
                    LoadBeginTable()
                    loadSettings = True
                    If updateTaskSettings.GetActionType() = BaseActionType.UpdateExistingItem Then
                        If updateTaskSettings.Metadata.StandardActionOption Then
                            ' Example: UpdateExistingItem, StandardActionOption True and
                            ' ItemAction LastModifieddatetimeofparentfolder give a
                            ' VersionActionLabel row with LastModifiedOfParentFolderText.
                            ' ItemAction CreateMajorVersion is not listed, so it gives
                            ' CreateNewVersionText.
                            Select Case updateTaskSettings.Metadata.ItemAction
                                Case ItemActionOptions.CreateNewVersion
                                    itemActionToAppend = ResourceStrings.CreateNewVersionText
                                Case ItemActionOptions.supressversioning, ItemActionOptions.UpdateandsuppressLMimeversion
                                    itemActionToAppend = ResourceStrings.SuppressVersioningText
                                Case ItemActionOptions.LastModifieddatetimeofparentfolder
                                    itemActionToAppend = ResourceStrings.LastModifiedOfParentFolderText
                                Case ItemActionOptions.FilesystemattributeoftheFile
                                    itemActionToAppend = ResourceStrings.FileSystemAttributeText
                                Case Else
                                    itemActionToAppend = ResourceStrings.CreateNewVersionText
                            End Select
                            BuildMetadataRow(ResourceStrings.VersionActionLabel, itemActionToAppend)
                        End If
                    End If
                Else
                    ' Any mode other than metadata-file mode gets a version table with exactly one
                    ' row, taken from FileOptions.VersionSuppressRequired.
                    LoadBeginParagraph()
                    LoadBold(ResourceStrings.VersionSettingsTitle)
                    LoadBeginTable()
                    loadSettings = True
                    If updateTaskSettings.FileOptions.VersionSuppressRequired Then
                        itemActionToAppend = ResourceStrings.VersionSuppressedText
                    Else
                        itemActionToAppend = ResourceStrings.VersionNotSuppressedText
                    End If
                    BuildMetadataRow(ResourceStrings.VersionActionLabel, itemActionToAppend)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadVersionSettingsFunctionName, ex.Message)
        Finally
            If loadSettings Then
                LoadEndTable()
                LoadEndParagraph()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Import-date section from the mapping template, written only when at least one of the four
    ''' import-date flags is set. It lists a folder sub-heading with created and modified rows, then
    ''' a file sub-heading with the same two rows.
    ''' </summary>
    Private Sub BuildMetadataImportSettings(ByVal updateTaskSettings As TaskSettings)
        Dim _loadSettings As Boolean = False
        Try
            Dim _mappingSettings As MappingSettings = MappingSettings.Load(updateTaskSettings.Lookup.TemplateName)
            ' Or evaluates all four flags; this is harmless, because they are plain Boolean reads.
            If _mappingSettings.MetadataSettings.ImportFolderCreatedDate Or _mappingSettings.MetadataSettings.ImportFolderModifiedDate Or
                _mappingSettings.MetadataSettings.ImportFileCreatedDate Or _mappingSettings.MetadataSettings.ImportFileModifiedDate Then
                LoadBeginParagraph()
                LoadBold(ResourceStrings.ImportDateSettingsTitle)
                LoadBeginTable()
                _loadSettings = True
                ' A sub-heading is a label row with an empty value cell.
                BuildMetadataRow(ResourceStrings.FolderSectionLabel, "")
                If _mappingSettings.MetadataSettings.ImportFolderCreatedDate Then
                    Select Case _mappingSettings.MetadataSettings.FolderCreatedDateOptions
                        Case SystemDateUpdateOptions.PreviousImportDate
                            ' Example: ImportFolderCreatedDate True with PreviousImportDate and a
                            ' stored date v gives PreviousImportPrefix + Quotes(v) + ValueSuffix;
                            ' PreviousImportDateTime only changes the prefix.
                            BuildMetadataRow(ResourceStrings.CreatedDateRowLabel, String.Concat(ResourceStrings.PreviousImportPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FolderCreatedDate), ResourceStrings.ValueSuffix))
                        Case SystemDateUpdateOptions.PreviousImportDateTime
                            BuildMetadataRow(ResourceStrings.CreatedDateRowLabel, String.Concat(ResourceStrings.PreviousImportDateTimePrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FolderCreatedDate), ResourceStrings.ValueSuffix))
                        Case Else
                            BuildMetadataRow(ResourceStrings.CreatedDateRowLabel, ResourceStrings.NoText)
                    End Select
                Else
                    ' A row whose flag is off, like a row whose option is not listed, shows the no
                    ' text.
                    BuildMetadataRow(ResourceStrings.CreatedDateRowLabel, ResourceStrings.NoText)
                End If

                If _mappingSettings.MetadataSettings.ImportFolderModifiedDate Then
                    Select Case _mappingSettings.MetadataSettings.FolderModifiedDateOptions
                        Case SystemDateUpdateOptions.PreviousImportDate
                            BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, String.Concat(ResourceStrings.PreviousImportPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FolderModifiedDate), ResourceStrings.ValueSuffix))
                        ' Only the modified rows have a CurrentDateTime case; it shows fixed text
                        ' instead of a stored value.
                        Case SystemDateUpdateOptions.CurrentDateTime
                            BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, ResourceStrings.CurrentRunDateTimeText)
                        Case SystemDateUpdateOptions.PreviousImportDateTime
                            BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, String.Concat(ResourceStrings.PreviousImportDateTimePrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FolderModifiedDate), ResourceStrings.ValueSuffix))
                        Case Else
                            BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, ResourceStrings.NoText)
                    End Select
                Else
                    BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, ResourceStrings.NoText)
                End If

                ' The file half mirrors the folder half, including the CurrentDateTime case on the
                ' modified row only.
                BuildMetadataRow(ResourceStrings.FileSectionLabel, "")
                If _mappingSettings.MetadataSettings.ImportFileCreatedDate Then
                    Select Case _mappingSettings.MetadataSettings.FileCreatedDateOptions
                        Case SystemDateUpdateOptions.PreviousImportDate
                            BuildMetadataRow(ResourceStrings.CreatedDateRowLabel, String.Concat(ResourceStrings.PreviousImportPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FileCreatedDate), ResourceStrings.ValueSuffix))
                        Case SystemDateUpdateOptions.PreviousImportDateTime
                            BuildMetadataRow(ResourceStrings.CreatedDateRowLabel, String.Concat(ResourceStrings.PreviousImportDateTimePrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FileCreatedDate), ResourceStrings.ValueSuffix))
                        Case Else
                            BuildMetadataRow(ResourceStrings.CreatedDateRowLabel, ResourceStrings.NoText)
                    End Select
                Else
                    BuildMetadataRow(ResourceStrings.CreatedDateRowLabel, ResourceStrings.NoText)
                End If

                If _mappingSettings.MetadataSettings.ImportFileModifiedDate Then
                    Select Case _mappingSettings.MetadataSettings.FileModifiedDateOptions
                        Case SystemDateUpdateOptions.PreviousImportDate
                            BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, String.Concat(ResourceStrings.PreviousImportPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FileModifiedDate), ResourceStrings.ValueSuffix))
                        Case SystemDateUpdateOptions.CurrentDateTime
                            BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, ResourceStrings.CurrentRunDateTimeText)
                        Case SystemDateUpdateOptions.PreviousImportDateTime
                            BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, String.Concat(ResourceStrings.PreviousImportDateTimePrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FileModifiedDate), ResourceStrings.ValueSuffix))
                        Case Else
                            BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, ResourceStrings.NoText)
                    End Select
                Else
                    BuildMetadataRow(ResourceStrings.ModifiedDateRowLabel, ResourceStrings.NoText)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadImportDateFunctionName, ex.Message)
        Finally
            If _loadSettings Then
                LoadEndTable()
                LoadEndParagraph()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Same layout as the import-date section, for the created-by and modified-by users.
    ''' MappingSettings.Load runs before the Try here, so its exceptions go to the caller.
    ''' </summary>
    Private Sub LoadMetadataImportByUserSettings(ByVal updateTaskSettings As TaskSettings)
        Dim _loadSettings As Boolean = False
        Dim _mappingSettings As MappingSettings = MappingSettings.Load(updateTaskSettings.Lookup.TemplateName)
        Try
            ' The section is written only when at least one of the four import-user flags is set.
            If _mappingSettings.MetadataSettings.ImportFolderCreatedBy Or _mappingSettings.MetadataSettings.ImportFolderModifiedBy Or
               _mappingSettings.MetadataSettings.ImportFileCreatedBy Or _mappingSettings.MetadataSettings.ImportFileModifiedBy Then
                LoadBeginParagraph()
                LoadBold(ResourceStrings.ImportUserSettingsTitle)
                LoadBeginTable()
                _loadSettings = True
                BuildMetadataRow(ResourceStrings.FolderSectionLabel, "")
                ' UseByID and PreviousImportUser quote the stored user between a prefix and
                ' ValueSuffix; other options, or a cleared flag, show the no text.
                If _mappingSettings.MetadataSettings.ImportFolderCreatedBy Then
                    Select Case _mappingSettings.MetadataSettings.FolderCreatedByOptions
                        Case SystemUserUpdateOptions.UseByID
                            BuildMetadataRow(ResourceStrings.CreatedByRowLabel, String.Concat(ResourceStrings.CreatedByIdPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FolderCreatedBy), ResourceStrings.ValueSuffix))
                        Case SystemUserUpdateOptions.PreviousImportUser
                            BuildMetadataRow(ResourceStrings.CreatedByRowLabel, String.Concat(ResourceStrings.PreviousImportPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FolderCreatedBy), ResourceStrings.ValueSuffix))
                        Case Else
                            BuildMetadataRow(ResourceStrings.CreatedByRowLabel, ResourceStrings.NoText)
                    End Select
                Else
                    BuildMetadataRow(ResourceStrings.CreatedByRowLabel, ResourceStrings.NoText)
                End If

                If _mappingSettings.MetadataSettings.ImportFolderModifiedBy Then
                    Select Case _mappingSettings.MetadataSettings.FolderModifiedByOptions
                        Case SystemUserUpdateOptions.UseByID
                            BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, String.Concat(ResourceStrings.ModifiedByIdPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FolderModifiedBy), ResourceStrings.ValueSuffix))
                        Case SystemUserUpdateOptions.PreviousImportUser
                            ' Folder modified-by with PreviousImportUser uses
                            ' ModifiedByPreviousImportPrefix, while the file row below uses
                            ' PreviousImportPrefix.
                            BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, String.Concat(ResourceStrings.ModifiedByPreviousImportPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FolderModifiedBy), ResourceStrings.ValueSuffix))
                        ' CurrentUser appears only on the modified rows and shows fixed text.
                        Case SystemUserUpdateOptions.CurrentUser
                            BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, ResourceStrings.CurrentUserText)
                        Case Else
                            BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, ResourceStrings.NoText)
                    End Select
                Else
                    BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, ResourceStrings.NoText)
                End If

                BuildMetadataRow(ResourceStrings.FileSectionLabel, "")
                If _mappingSettings.MetadataSettings.ImportFileCreatedBy Then
                    Select Case _mappingSettings.MetadataSettings.FileCreatedByOptions
                        Case SystemUserUpdateOptions.UseByID
                            BuildMetadataRow(ResourceStrings.CreatedByRowLabel, String.Concat(ResourceStrings.CreatedByIdPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FileCreatedBy), ResourceStrings.ValueSuffix))
                        Case SystemUserUpdateOptions.PreviousImportUser
                            BuildMetadataRow(ResourceStrings.CreatedByRowLabel, String.Concat(ResourceStrings.PreviousImportPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FileCreatedBy), ResourceStrings.ValueSuffix))
                        Case Else
                            BuildMetadataRow(ResourceStrings.CreatedByRowLabel, ResourceStrings.NoText)
                    End Select
                Else
                    BuildMetadataRow(ResourceStrings.CreatedByRowLabel, ResourceStrings.NoText)
                End If

                If _mappingSettings.MetadataSettings.ImportFileModifiedBy Then
                    Select Case _mappingSettings.MetadataSettings.FileModifiedByOptions
                        Case SystemUserUpdateOptions.UseByID
                            BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, String.Concat(ResourceStrings.ModifiedByIdPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FileModifiedBy), ResourceStrings.ValueSuffix))
                        Case SystemUserUpdateOptions.PreviousImportUser
                            BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, String.Concat(ResourceStrings.PreviousImportPrefix, StringFormat.Quotes(_mappingSettings.MetadataSettings.FileModifiedBy), ResourceStrings.ValueSuffix))
                        Case SystemUserUpdateOptions.CurrentUser
                            BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, ResourceStrings.CurrentUserText)
                        Case Else
                            BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, ResourceStrings.NoText)
                    End Select
                Else
                    BuildMetadataRow(ResourceStrings.ModifiedByRowLabel, ResourceStrings.NoText)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadImportUserFunctionName, ex.Message)
        Finally
            If _loadSettings Then
                LoadEndTable()
                LoadEndParagraph()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lists the task's own extra file and folder column values, written only when either
    ''' collection has entries. File columns come first even though the condition checks the folder
    ''' collection first.
    ''' </summary>
    Private Sub LoadTaskAdditionalMetadataColumns(ByVal updateTaskSettings As TaskSettings)
        If updateTaskSettings.FolderMetadataColumns.Count > 0 Or updateTaskSettings.FileMetadataColumns.Count > 0 Then
            LoadBeginParagraph()
            LoadBold(ResourceStrings.AdditionalMetadataTitle)
            LoadBeginTable()
            Try
                If updateTaskSettings.FileMetadataColumns.Count > 0 Then
                    ' Sub-heading row for the file group, written only when that group has
                    ' entries.
                    BuildMetadataRow(ResourceStrings.FileMetadataColumnsLabel, "")
                    For Each FileMetadataCol As FileMetadata In updateTaskSettings.FileMetadataColumns
                        ' DisplayValue is used when it is not empty, otherwise the raw Value. The
                        ' OpenSquareBracket resource is replaced with HtmlOpenSquareBracket, then
                        ' PipeSymbol with EscapedPipeSymbol. A Nothing Value makes Replace throw,
                        ' which is logged and ends the remaining rows, while the closing markup
                        ' after the Try is still written.
                        If String.IsNullOrEmpty(FileMetadataCol.DisplayValue) Then
                            BuildMetadataRow(FileMetadataCol.ColumnName, FileMetadataCol.Value.Replace(ResourceStrings.OpenSquareBracket, ResourceStrings.HtmlOpenSquareBracket).Replace(ResourceStrings.PipeSymbol, ResourceStrings.EscapedPipeSymbol))
                        Else
                            BuildMetadataRow(FileMetadataCol.ColumnName, FileMetadataCol.DisplayValue.Replace(ResourceStrings.OpenSquareBracket, ResourceStrings.HtmlOpenSquareBracket).Replace(ResourceStrings.PipeSymbol, ResourceStrings.EscapedPipeSymbol))
                        End If
                    Next
                End If
                ' Folder columns get the same DisplayValue choice and the same two replacements,
                ' under their own sub-heading.
                If updateTaskSettings.FolderMetadataColumns.Count > 0 Then
                    BuildMetadataRow(ResourceStrings.FolderMetadataColumnsLabel, "")
                    For Each FolderMetadataCol As FolderMetadata In updateTaskSettings.FolderMetadataColumns
                        If String.IsNullOrEmpty(FolderMetadataCol.DisplayValue) Then
                            BuildMetadataRow(FolderMetadataCol.ColumnName, FolderMetadataCol.Value.Replace(ResourceStrings.OpenSquareBracket, ResourceStrings.HtmlOpenSquareBracket).Replace(ResourceStrings.PipeSymbol, ResourceStrings.EscapedPipeSymbol))
                        Else
                            BuildMetadataRow(FolderMetadataCol.ColumnName, FolderMetadataCol.DisplayValue.Replace(ResourceStrings.OpenSquareBracket, ResourceStrings.HtmlOpenSquareBracket).Replace(ResourceStrings.PipeSymbol, ResourceStrings.EscapedPipeSymbol))
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadAdditionalMetadataFunctionName, ex.Message)
            End Try
            LoadEndTable()
            LoadEndParagraph()
        End If
    End Sub

    ''' <summary>
    ''' Adds a fixed note when any row of the metadata content table matches the site-column filter
    ''' resource.
    ''' </summary>
    Private Sub LoadTaskAdditionalSiteColumns(ByVal updateTaskSettings As TaskSettings)
        If updateTaskSettings.MetadataColumnsData.ContentTable IsNot Nothing Then
            ' DataTable.Select evaluates the filter expression and returns the matching rows. It
            ' runs outside the Try, so an error in the expression reaches LoadContent's handler.
            Dim drowCollection As DataRow() = updateTaskSettings.MetadataColumnsData.ContentTable.Select(ResourceStrings.SiteColumnIssueFilter)
            If drowCollection.Length > 0 Then
                Try
                    LoadBeginParagraph()
                    ' The title appears only when GetTaskMode on the settings reports site mode;
                    ' the note itself is always written.
                    If updateTaskSettings.GetTaskMode() = ResourceStrings.SiteMode Then
                        LoadBold(ResourceStrings.SiteColumnsTitle)
                    End If
                    LoadBeginTable()
                    ' Only the count of matching rows matters; the rows themselves are not listed.
                    sb.AppendLine(ResourceStrings.BeginNote)
                    sb.AppendLine(ResourceStrings.SiteColumnsNote)
                    sb.AppendLine(ResourceStrings.EndNote)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadSiteColumnsFunctionName, ex.Message)
                Finally
                    LoadEndTable()
                    LoadEndParagraph()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the site-column note, using the content-type filter, title and note resources.
    ''' </summary>
    Private Sub LoadTaskAdditionalContentTypeColumns(ByVal updateTaskSettings As TaskSettings)
        If updateTaskSettings.MetadataColumnsData.ContentTable IsNot Nothing Then
            Dim drowCollection As DataRow() = updateTaskSettings.MetadataColumnsData.ContentTable.Select(ResourceStrings.ContentTypeColumnIssueFilter)
            If drowCollection.Length > 0 Then
                Try
                    LoadBeginParagraph()
                    If updateTaskSettings.GetTaskMode() = ResourceStrings.SiteMode Then
                        LoadBold(ResourceStrings.ContentTypeColumnsTitle)
                    End If
                    LoadBeginTable()
                    sb.AppendLine(ResourceStrings.BeginNote)
                    sb.AppendLine(ResourceStrings.ContentTypeColumnsNote)
                    sb.AppendLine(ResourceStrings.EndNote)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.LoadContentTypeColumnsFunctionName, ex.Message)
                Finally
                    LoadEndTable()
                    LoadEndParagraph()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns account text rather than a URL. For UserCredentials, the stored user context name is
    ''' wrapped in the account prefix and suffix; every other context type returns an empty string.
    ''' </summary>
    Private Function GetDestinationSiteURL(ByVal updateTaskSettings As TaskSettings) As String
        Dim functionReturnValue As String = String.Empty
        Try
            Select Case updateTaskSettings.DestinationSite.UserContextType
                Case SiteCredentialType.UserCredentials
                    functionReturnValue = String.Concat(functionReturnValue, ResourceStrings.AccountNamePrefix, updateTaskSettings.DestinationSite.UserContextName, ResourceStrings.AccountNameSuffix)
            End Select
        Catch ex As Exception
            ' After logging, any exception resets the result to empty, so the caller always
            ' receives a non-Nothing string.
            functionReturnValue = String.Empty
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName, ResourceStrings.GetDestinationSiteUrlFunctionName, ex.Message)
        End Try
        Return functionReturnValue
    End Function

End Class
End Namespace
