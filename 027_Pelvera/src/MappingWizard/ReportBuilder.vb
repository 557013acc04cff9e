' Builds an HTML summary of one task's saved settings and shows it in a WebBrowser control. Load
' runs a fixed sequence: Initialise creates the shared StringBuilder, WriteReportCaption writes
' the page head, ReportSelectionSource loads a TaskSettings2 from the file, folder and settings
' path given to the constructor and appends one section per settings group, and
' FinishReportFileAndDoNavigation closes the document, hands the text to the browser and discards
' the builder. Every section writer appends to the same _strhtmlbldr field, so the order of calls
' is the order of the page. Each section catches and logs its own errors so that one failing group
' does not end the report. Which sections appear depends mostly on the task type string compared
' with resource values.
Imports Pelvera.Windows.Application.Text
Imports System.Text
Imports System.Globalization
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Controls
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.Importing.Model
Imports App2
Imports Contracts
Imports TaskWizard


Namespace MappingWizard

    ''' <summary>
    ''' Derives from ReportBase and calls its parameterless constructor. Only Load and the two
    ''' properties are public; every section writer is private and works on the shared builder. An
    ''' instance can be loaded more than once, because Initialise creates a new builder at the start
    ''' of each Load.
    ''' </summary>
    Public Class ReportBuilder

        Inherits ReportBase

        ''' <summary>
        ''' The summary file name, its folder and the settings path are stored unchanged and passed
        ''' together to the TaskSettings2 constructor on each Load. _strhtmlbldr is Protected, so
        ''' derived classes write into the same buffer. It is Nothing outside a Load call, because
        ''' FinishReportFileAndDoNavigation releases it at the end.
        ''' </summary>
        Private _datReductionSummaryFile As String : Private _datReductionSummaryPath As String : Protected _strhtmlbldr As StringBuilder : Private _docKITSettngPath As String
        ''' <summary>
        ''' Control that receives the finished HTML. It may be Nothing, in which case the report is
        ''' still built and then discarded.
        ''' </summary>
        Private _rptBrowserCtrl As WebBrowser
        Private _cancelLoad As Boolean
        ''' <summary>
        ''' Backing value for TaskAccountName. ReportSelectionSource resets it to an empty string
        ''' and then fills it with the heading text built for the task's connection account.
        ''' </summary>
        Private _taskAccountName As String

        ''' <summary>
        ''' Only stores the arguments. No file is read and no HTML is produced until Load is called.
        ''' </summary>
        Public Sub New(ByVal strReportFile As String, ByVal strReportPath As String, ByVal rptBrowserCtrl As WebBrowser, ByVal settingsPath As String)
            MyBase.New()
            _datReductionSummaryFile = strReportFile
            _datReductionSummaryPath = strReportPath
            _rptBrowserCtrl = rptBrowserCtrl
            _docKITSettngPath = settingsPath
        End Sub

        ''' <summary>
        ''' Runs the whole report in one synchronous pass. If Initialise reports failure, nothing
        ''' else runs and the browser keeps whatever it showed before. The caption must come before
        ''' the body, and the finishing step must come last. It appends the closing markup and then
        ''' sets the builder to Nothing, so any writer called after it would fail on the null
        ''' builder.
        ''' </summary>
        Public Sub Load()
            If Initialise() Then
                WriteReportCaption()
                ReportSelectionSource()
                FinishReportFileAndDoNavigation()
            End If
        End Sub

        Public Property CancelLoad As Boolean
            Get
                Return _cancelLoad
            End Get
            Set(value As Boolean)
                _cancelLoad = value
            End Set
        End Property

        ''' <summary>
        ''' Read after Load to get the account heading text, which is a prefix, the connection's
        ''' account name and a suffix. It stays empty when the settings file could not be loaded or
        ''' when building the heading threw.
        ''' </summary>
        Public Property TaskAccountName As String
            Get
                Return _taskAccountName
            End Get
            Set(value As String)
                _taskAccountName = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True once a fresh StringBuilder has been assigned. It returns False only if that
        ''' construction throws, and then it logs the message first. Because each Load calls this, a
        ''' builder left at Nothing by the previous run is replaced before any writing starts.
        ''' </summary>
        Private Function Initialise() As Boolean
            Dim initialised As Boolean = False
            Try
                _strhtmlbldr = New StringBuilder
                initialised = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportBuilder(), ResourceStrings.LogInitialise(), ex.Message)
            End Try
            Return initialised
        End Function

        ''' <summary>
        ''' Writes fourteen fixed resource lines in order. No task data enters the caption, so it is
        ''' the same for every report, and it has to precede HtmlBodyStart.
        ''' </summary>
        Private Sub WriteReportCaption()
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader01())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader02())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader03())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader04())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader05())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader06())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader07())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader08())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader09())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader10())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader11())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader12())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader13())
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHeader14())
        End Sub

        ''' <summary>
        ''' Drives the body. The settings are loaded inside an inner Try, so a load failure is
        ''' logged and written into the page while objTaskSettings stays Nothing; every section is
        ''' then skipped, but the body end is still appended. An exception that escapes a section
        ''' reaches the outer Catch. That handler logs it and skips the remaining sections and
        ''' HtmlBodyEnd, while the finishing step in Load still closes the document.
        ''' </summary>
        Private Sub ReportSelectionSource()

            Dim objTaskSettings As TaskSettings2 = Nothing

            Try
                _strhtmlbldr.AppendLine(ResourceStrings.HtmlBodyStart())
                Try
                    ' Cleared before the constructor runs, so a failed load leaves an empty
                    ' heading instead of the value from an earlier Load on the same instance.
                    _taskAccountName = String.Empty
                    objTaskSettings = New TaskSettings2(_datReductionSummaryFile, _datReductionSummaryPath, _docKITSettngPath)
                    ' RetrieveReportHeadingName catches its own errors, so once the constructor
                    ' succeeds, this call cannot leave objTaskSettings unset or jump to the Catch.
                    _taskAccountName = RetrieveReportHeadingName(objTaskSettings)
                Catch ex As Exception
                    'Write error to error log.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportBuilder(), ResourceStrings.LogReportSelectionSource(), ex.Message)
                    ' The exception text is encoded before insertion, so any markup characters in
                    ' a message from the settings loader appear as text instead of breaking the
                    ' page.
                    _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlErrorPrefix(), HtmlText(ex.Message), ResourceStrings.HtmlErrorSuffix()))
                End Try

                ' Sections are written in a fixed order. Each one decides internally, mostly from
                ' the task type, whether it writes anything, so reordering these calls reorders
                ' the page.
                If Not objTaskSettings Is Nothing Then
                    MigrationTaskInfoSectionInLine(objTaskSettings)
                    SourceSharePointSection(objTaskSettings)
                    SourceFolderSection(objTaskSettings)
                    TargetSharePointSection(objTaskSettings)
                    SourceFilterSection(objTaskSettings)
                    MetadataFileSection(objTaskSettings)
                    ColumnMappingSection(objTaskSettings)
                    MappingFilesSection(objTaskSettings)
                    DomainMappingSection(objTaskSettings)
                    UserMappingSection(objTaskSettings)
                    AccessSection(objTaskSettings)
                    ' Existing-file handling is shown only when the change filter is off. When the
                    ' filter is on, the source sections show the change-filter rows instead.
                    If Not objTaskSettings.ChangeFilter().IsEnabled() Then
                        ExistingFilesSection(objTaskSettings)
                    End If
                    PostMigrationSection(objTaskSettings)
                    NotesSection(objTaskSettings)
                End If
                ' Reached only when every section returns normally, so an exception escaping a
                ' section leaves the body unclosed before the document end is added.
                _strhtmlbldr.AppendLine(ResourceStrings.HtmlBodyEnd())
            Catch genException As Exception
                'Write error to error log.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportBuilder(), ResourceStrings.LogReportSelectionSource(), genException.Message)
            Finally
                objTaskSettings = Nothing
            End Try
        End Sub

        Private Sub FinishReportFileAndDoNavigation()

            _strhtmlbldr.AppendLine(ResourceStrings.HtmlDocumentEnd()) ' This line indicate that the report generation is completed'
            ' Setting DocumentText on the WebBrowser control loads the string as a new page. When
            ' there is no control, the HTML is simply dropped.
            If Not _rptBrowserCtrl Is Nothing Then
                _rptBrowserCtrl.DocumentText = _strhtmlbldr.ToString
            End If
            ' The buffer is emptied and released so a large report is not kept between loads. From
            ' here until the next Initialise, the builder field is Nothing.
            _strhtmlbldr.Remove(0, _strhtmlbldr.Length)
            _strhtmlbldr = Nothing

        End Sub

        ''' <summary>
        ''' The spacing helpers write different resource strings. Sections call CreateNewBlankLine
        ''' before their heading, XBlankLine or MappingBlankLine right after it, and EmptyLine after
        ''' the closing rule. XBlankLine and MappingBlankLine write the same string.
        ''' </summary>
        Private Sub CreateNewBlankLine()
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlNewBlankLine())
        End Sub

        Private Sub EmptyLine()
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlEmptyLine())
        End Sub

        ''' <summary>
        ''' Writes a section heading as three lines of markup. The heading text is inserted as
        ''' given, so callers encode any user-supplied part themselves, as the mapping sections do
        ''' with file names.
        ''' </summary>
        Private Sub XRowList(ByVal strHeading As String)
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlSectionHeadingStart())
            _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlSectionHeadingTextStart(), strHeading, ResourceStrings.HtmlSectionHeadingTextEnd()))
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlSectionHeadingEnd())
        End Sub

        Private Sub XBlankLine()
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlBlankLine())
        End Sub

        Private Sub MappingBlankLine()
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlBlankLine())
        End Sub

        ''' <summary>
        ''' Writes a two-cell row, with label markup in the first cell. Neither argument is encoded
        ''' here, so callers must pass resource text or values already passed through HtmlText.
        ''' Encoding them a second time would show entities such as &amp;amp;amp; literally. The
        ''' empty AppendLine only adds a line break between rows.
        ''' </summary>
        Private Sub TitleListRow(ByVal strSubHead As String, ByVal strRecItem As String)
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
            _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlLabelCellStart(), strSubHead, ResourceStrings.HtmlLabelCellEnd()))
            _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlValueCellStart(), strRecItem, ResourceStrings.HtmlValueCellEnd()))
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
            _strhtmlbldr.AppendLine("")
        End Sub

        ''' <summary>
        ''' Writes a mapping row and encodes every cell itself, so callers pass raw values. The
        ''' Comment and Source cells are left out when null or empty, so a row has two to four
        ''' cells. The domain and user lists pass "" for both and get two cells, while a column
        ''' mapping with a type and a source gets four. Target is always written, even when empty.
        ''' </summary>
        Private Sub AddListRow(ByVal Reduce As String, ByVal Comment As String, ByVal Source As String, ByVal Target As String)
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
            _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlValueCellStart(), HtmlText(Reduce), ResourceStrings.HtmlValueCellEnd()))
            If Not String.IsNullOrEmpty(Comment) Then
                _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlValueCellStart(), HtmlText(Comment), ResourceStrings.HtmlValueCellEnd()))
            End If
            If Not String.IsNullOrEmpty(Source) Then
                _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlValueCellStart(), HtmlText(Source), ResourceStrings.HtmlValueCellEnd()))
            End If
            _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlValueCellStart(), HtmlText(Target), ResourceStrings.HtmlValueCellEnd()))
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
            _strhtmlbldr.AppendLine("")
        End Sub

        ''' <summary>
        ''' Works like TitleListRow, except that the first cell uses value-cell markup instead of
        ''' label markup. The arguments are likewise written without encoding.
        ''' </summary>
        Private Sub TitleListOtherRow(ByVal strSubHead As String, ByVal strRecItem As String)
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
            _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlValueCellStart(), strSubHead, ResourceStrings.HtmlValueCellEnd()))
            _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlValueCellStart(), strRecItem, ResourceStrings.HtmlValueCellEnd()))
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
            _strhtmlbldr.AppendLine("")
        End Sub

        Private Sub HrFullRow()
            _strhtmlbldr.AppendLine(ResourceStrings.HtmlHorizontalLine())
        End Sub

        ''' <summary>
        ''' Uses WebUtility.HtmlEncode, so characters such as &lt;, &gt;, &amp; and quotes become
        ''' entities. For example, "A&amp;B &lt;x&gt;" becomes "A&amp;amp;B &amp;lt;x&amp;gt;". Task
        ''' values that go into TitleListRow or a heading pass through here first.
        ''' </summary>
        Private Shared Function HtmlText(ByVal value As String) As String
            Return System.Net.WebUtility.HtmlEncode(value)
        End Function

        ''' <summary>
        ''' Picks the user prefix when the connection uses specific credentials and the account
        ''' prefix otherwise. Both wrap AccountName in the same suffix. The concatenation starts
        ''' from an empty string, so the result is just prefix, name and suffix. Any exception, such
        ''' as a failing ConnectionSettings call, is logged and turns the result into an empty
        ''' string. Shadows hides any inherited member of this name for calls made through this
        ''' class.
        ''' </summary>
        Private Shadows Function RetrieveReportHeadingName(ByVal objDat As TaskSettings2) As String
            Dim isReportHedingFetched As String = String.Empty
            Try
                If objDat.ConnectionSettings().UseSpecificCredentials() Then
                    isReportHedingFetched = String.Concat(isReportHedingFetched,
                                                                ResourceStrings.TextReportHeadingUserPrefix(),
                                                                objDat.ConnectionSettings().AccountName(),
                                                                ResourceStrings.TextReportHeadingSuffix())
                Else
                    isReportHedingFetched = String.Concat(isReportHedingFetched,
                                                               ResourceStrings.TextReportHeadingAccountPrefix(),
                                                               objDat.ConnectionSettings().AccountName(),
                                                               ResourceStrings.TextReportHeadingSuffix())
                End If

            Catch ex As Exception
                isReportHedingFetched = String.Empty
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogRetrieveReportHeading(), ex.Message)

            End Try

            Return isReportHedingFetched

        End Function

        '*****************************************************************************************************************************         
        ' Start of Task Info Section
        '*****************************************************************************************************************************         
        Private Sub MigrationTaskInfoSectionInLine(ByVal objDat As TaskSettings2)
            ' Only task types whose type string starts with the SharePoint prefix get this block.
            ' StartsWith(String) compares using the current culture.
            If DirectCast(objDat, ITaskSettings).TaskType().StartsWith(ResourceStrings.TaskTypeSharePointPrefix()) Then
                CreateNewBlankLine()
                XRowList(ResourceStrings.SectionSourceAndTarget())
                XBlankLine()

                Try
                    ' IIf evaluates both resource calls before choosing one, and CStr turns its
                    ' Object result back into a string. The two rows report subsite and folder
                    ' inclusion from the site settings.
                    TitleListRow(ResourceStrings.LabelOption(), CStr(IIf(objDat.SiteSettings().IncludeSubsites(), ResourceStrings.TextIncludeSubsitesYes(), ResourceStrings.TextIncludeSubsitesNo())))
                    TitleListRow(ResourceStrings.LabelIncludeFolders(), CStr(IIf(objDat.SiteSettings().IncludeFolders(), ResourceStrings.TextIncludeFoldersYes(), ResourceStrings.TextIncludeFoldersNo())))

                Catch ex As Exception
                    ' Errors reading the site settings are logged here. The rule and spacing after
                    ' the Try are still written, so the section stays closed in the page.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogSiteSection(), ex.Message)
                End Try
                'Ending of the Table section
                HrFullRow()
                EmptyLine()
            End If
        End Sub

        Private Sub SourceSharePointSection(ByVal objDat As TaskSettings2)
            ' Applies to the two SharePoint copy types. Or evaluates both comparisons, so TaskType
            ' is read twice even when the first one matches. The server copy type gets its own
            ' heading text.
            If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointCopy() Or DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointServerCopy() Then
                CreateNewBlankLine()
                If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointServerCopy() Then
                    XRowList(ResourceStrings.SectionSharePointServerSource())
                Else
                    XRowList(ResourceStrings.SectionSharePointSource())
                End If
                XBlankLine()
                Try
                    If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointServerCopy() Then
                        ' For the server copy type, the server URL is preferred, and the site URL
                        ' is the fallback when ServerUrl is null or empty. The plain copy type
                        ' always shows the site URL. Both values are encoded.
                        If Not String.IsNullOrEmpty(objDat.ConnectionSettings().ServerUrl()) Then
                            TitleListRow(ResourceStrings.LabelServerUrl(), HtmlText(objDat.ConnectionSettings().ServerUrl()))
                        Else
                            TitleListRow(ResourceStrings.LabelSiteUrl(), HtmlText(objDat.ConnectionSettings().SiteUrl()))
                        End If
                    Else
                        TitleListRow(ResourceStrings.LabelSiteUrl(), HtmlText(objDat.ConnectionSettings().SiteUrl()))
                    End If

                    ' The run-as row depends on whether the task is scheduled. With a schedule,
                    ' the checks run in this order: Office 365 provider, then specific credentials
                    ' with the quoted, encoded account name, then the schedule's default account
                    ' when its user name is empty, and otherwise that user name. A scheduled
                    ' on-premises task without specific credentials and with a schedule user set
                    ' shows the schedule-user prefix, that name and the suffix.
                    If DirectCast(objDat, ITaskSettings).Schedule().EnableSchedule Then
                        If objDat.ConnectionSettings().Provider() = StsProvider.Office365 Then
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsOnlineAccount())
                        ElseIf objDat.ConnectionSettings().UseSpecificCredentials() Then
                            TitleListRow(ResourceStrings.LabelRunAs(), String.Concat(ResourceStrings.TextRunAsUserPrefix(), HtmlText(StringFormat.Quotes(objDat.ConnectionSettings().AccountName())), ResourceStrings.TextRunAsUserSuffix()))
                        ElseIf String.IsNullOrEmpty(DirectCast(objDat, ITaskSettings).Schedule().UserName) Then
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsScheduleAccount())
                        Else
                            TitleListRow(ResourceStrings.LabelRunAs(), String.Concat(ResourceStrings.TextRunAsScheduleUserPrefix(), HtmlText(DirectCast(objDat, ITaskSettings).Schedule().UserName), ResourceStrings.TextRunAsScheduleUserSuffix()))
                        End If
                    Else
                        ' Without a schedule, only specific credentials produce an account name in
                        ' the row. The Office 365, Windows-authentication and remaining cases all
                        ' show the current-user text.
                        If objDat.ConnectionSettings().Provider() = StsProvider.Office365 Then
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsCurrentUser())
                        ElseIf objDat.ConnectionSettings().UseSpecificCredentials() Then
                            TitleListRow(ResourceStrings.LabelRunAs(), String.Concat(ResourceStrings.TextRunAsUserPrefix(), HtmlText(StringFormat.Quotes(objDat.ConnectionSettings().AccountName())), ResourceStrings.TextRunAsUserSuffix()))
                        ElseIf objDat.ConnectionSettings().UseWindowsAuthentication() Then
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsCurrentUser())
                        Else
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsCurrentUser())
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogSharePointSourceSection(), ex.Message)
                End Try
                HrFullRow()
                EmptyLine()
            End If
        End Sub

        '*****************************************************************************************************************************         
        ' Start of Task Target Line
        '*****************************************************************************************************************************
        Private Sub TargetSharePointSection(ByVal objDat As TaskSettings2)
            ' Target section for the file share import, file share metadata import and metadata
            ' update types. It shows only the run-as row, chosen by the same order as the
            ' SharePoint source section. With a schedule, the order is provider, specific
            ' credentials, then the schedule account or schedule user. Without one, only specific
            ' credentials name an account.
            If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareImport() Or DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareMetadataImport() Or DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataUpdate() Then
                CreateNewBlankLine()
                XRowList(ResourceStrings.SectionTargetSharePoint())
                XBlankLine()
                Try
                    If DirectCast(objDat, ITaskSettings).Schedule().EnableSchedule Then
                        If objDat.ConnectionSettings().Provider() = StsProvider.Office365 Then
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsOnlineAccount())
                        ElseIf objDat.ConnectionSettings().UseSpecificCredentials() Then
                            TitleListRow(ResourceStrings.LabelRunAs(), String.Concat(ResourceStrings.TextRunAsUserPrefix(), HtmlText(StringFormat.Quotes(objDat.ConnectionSettings().AccountName())), ResourceStrings.TextRunAsUserSuffix()))
                        ElseIf String.IsNullOrEmpty(DirectCast(objDat, ITaskSettings).Schedule().UserName) Then
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsScheduleAccount())
                        Else
                            TitleListRow(ResourceStrings.LabelRunAs(), String.Concat(ResourceStrings.TextRunAsScheduleUserPrefix(), HtmlText(DirectCast(objDat, ITaskSettings).Schedule().UserName), ResourceStrings.TextRunAsScheduleUserSuffix()))
                        End If
                    Else
                        If objDat.ConnectionSettings().Provider() = StsProvider.Office365 Then
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsCurrentUser())
                        ElseIf objDat.ConnectionSettings().UseSpecificCredentials() Then
                            TitleListRow(ResourceStrings.LabelRunAs(), String.Concat(ResourceStrings.TextRunAsUserPrefix(), HtmlText(StringFormat.Quotes(objDat.ConnectionSettings().AccountName())), ResourceStrings.TextRunAsUserSuffix()))
                        ElseIf objDat.ConnectionSettings().UseWindowsAuthentication() Then
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsCurrentUser())
                        Else
                            TitleListRow(ResourceStrings.LabelRunAs(), ResourceStrings.TextRunAsCurrentUser())
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogTargetSharePointSection(), ex.Message)
                End Try
                'Ending of the Table section
                HrFullRow()
                EmptyLine()
            End If
        End Sub

        Private Sub SourceFolderSection(ByVal objDat As TaskSettings2)
            ' The source path is read before the task-type test and outside the Try. A failure
            ' here is therefore not caught by this section; it goes to the outer handler in
            ' ReportSelectionSource, which then skips the remaining sections.
            Dim sourcePath As String = objDat.SourceFolderSettings().SourcePath()
            ' Only the two file share import types get this section. The Finally writes the
            ' closing rule and empty line even when a row throws, so a partly written section is
            ' still closed.
            If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareImport() OrElse DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareMetadataImport() Then
                Try
                    CreateNewBlankLine()
                    XRowList(ResourceStrings.SectionSourceFolder())
                    XBlankLine()
                    ' The source path row is built from its own resource markup rather than
                    ' TitleListRow. The path is encoded and closed with the shared path-end markup
                    ' that the metadata file row also uses.
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlSourcePathLabel())
                    _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlSourcePathValueStart(), HtmlText(sourcePath), ResourceStrings.HtmlPathValueEnd()))
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
                    _strhtmlbldr.AppendLine("")
                    ' The sheet name row is added only when the path ends with either spreadsheet
                    ' extension. The comparison ignores case under the invariant culture, so an
                    ' extension that differs only in letter case still matches.
                    If sourcePath.EndsWith(ResourceStrings.SpreadsheetExtension(), True, CultureInfo.InvariantCulture) OrElse sourcePath.EndsWith(ResourceStrings.SpreadsheetXmlExtension(), True, CultureInfo.InvariantCulture) Then
                        TitleListRow(ResourceStrings.LabelSheetName(), HtmlText(objDat.SourceFolderSettings().SheetName()))
                    End If
                    ' In Visual Basic, comparing a string to String.Empty with <> treats Nothing
                    ' as empty. A null filter therefore shows the "none" text rather than failing.
                    If objDat.FolderSettings().FilterText() <> String.Empty Then
                        TitleListRow(ResourceStrings.LabelFolderFilter(), HtmlText(objDat.FolderSettings().FilterText()))
                    Else
                        TitleListRow(ResourceStrings.LabelFolderFilter(), ResourceStrings.TextNone())
                    End If
                    If objDat.FileSettings().FilterText() <> String.Empty Then
                        TitleListRow(ResourceStrings.LabelFileFilter(), HtmlText(objDat.FileSettings().FilterText()))
                    Else
                        TitleListRow(ResourceStrings.LabelFileFilter(), ResourceStrings.TextNone())
                    End If
                    ' Limits are shown only when greater than zero; a zero or negative limit adds
                    ' no row. A file limit of 50 shows "50" followed by the limit suffix.
                    If objDat.FileSettings().Limit() > 0 Then
                        TitleListRow(ResourceStrings.LabelFileLimit(), String.Concat(CStr(objDat.FileSettings().Limit()), ResourceStrings.TextLimitSuffix()))
                    End If
                    If objDat.FolderSettings().Limit() > 0 Then
                        TitleListRow(ResourceStrings.LabelFolderLimit(), String.Concat(CStr(objDat.FolderSettings().Limit()), ResourceStrings.TextLimitSuffix()))
                    End If
                    ' Since last run takes precedence over since last successful run, which takes
                    ' precedence over a period. If none of the three is set, only the "changed
                    ' files only: yes" row appears.
                    If objDat.ChangeFilter().IsEnabled() Then
                        TitleListRow(ResourceStrings.LabelChangedFilesOnly(), ResourceStrings.TextYes())
                        If objDat.ChangeFilter().SinceLastRun() Then
                            TitleListRow(ResourceStrings.LabelChangedSince(), ResourceStrings.TextSinceLastRun())
                        ElseIf objDat.ChangeFilter().SinceLastSuccessfulRun() Then
                            TitleListRow(ResourceStrings.LabelChangedSince(), ResourceStrings.TextSinceLastSuccessfulRun())
                        ElseIf objDat.ChangeFilter().UsesPeriod() Then
                            ' The period names are indexed by the numeric value of ChangedType, so
                            ' values 0 through 7 map to PeriodName0 through PeriodName7. For
                            ' example, a ChangedType whose value is 3 selects PeriodName3. The
                            ' Custom type is checked first and shows its encoded custom value
                            ' instead. A value outside 0 to 7 makes the list indexer throw, and
                            ' the section's Catch logs it.
                            Dim periodNames As New List(Of String)(New String() {ResourceStrings.PeriodName0(), ResourceStrings.PeriodName1(), ResourceStrings.PeriodName2(), ResourceStrings.PeriodName3(), ResourceStrings.PeriodName4(), ResourceStrings.PeriodName5(), ResourceStrings.PeriodName6(), ResourceStrings.PeriodName7()})
                            If objDat.ChangeFilter().ChangedType() = ChangeFilterTypes.ChangedTypes.Custom Then
                                TitleListRow(ResourceStrings.LabelChangedSince(), String.Concat(ResourceStrings.TextCustomPrefix(), HtmlText(CStr(objDat.ChangeFilter().CustomValue())), ResourceStrings.TextCustomSuffix()))
                            Else
                                TitleListRow(ResourceStrings.LabelChangedSince(), String.Concat(ResourceStrings.TextPeriodPrefix(), periodNames(CInt(objDat.ChangeFilter().ChangedType()))))
                            End If
                        End If
                    Else
                        TitleListRow(ResourceStrings.LabelChangedFilesOnly(), ResourceStrings.TextNo())
                    End If
                    ' Subfolder inclusion is reported last and always, even when the change filter
                    ' is off, using the same yes and no texts.
                    TitleListRow(ResourceStrings.LabelIncludeSubfolders(), CStr(IIf(objDat.FolderSettings().IncludeSubfolders(), ResourceStrings.TextYes(), ResourceStrings.TextNo())))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogSourceFolderSection(), ex.Message)
                Finally
                    HrFullRow()
                    EmptyLine()
                End Try
            End If
        End Sub

        Private Sub MetadataFileSection(ByVal objDat As TaskSettings2)
            ' The "none" text replaces an empty metadata path, so the row always has a value. This
            ' substituted value is also what the spreadsheet extension test below checks. It is
            ' read outside the Try, so a failure in TaskMetadata propagates to
            ' ReportSelectionSource.
            Dim metadataFilePath As String = CStr(IIf(String.IsNullOrEmpty(objDat.TaskMetadata().MetadataFilePath()), ResourceStrings.TextNone(), objDat.TaskMetadata().MetadataFilePath()))
            ' This section has no task-type condition, so it is written for every task. The rule
            ' after the Try closes it even when a row fails.
            CreateNewBlankLine()
            XRowList(ResourceStrings.SectionMetadataFile())
            XBlankLine()
            Try
                _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
                _strhtmlbldr.AppendLine(ResourceStrings.HtmlMetadataFileLabel())
                ' Empty paths get a separate value-start markup from real paths. In both cases the
                ' displayed text is encoded and ended with the same path-end markup.
                If String.IsNullOrEmpty(objDat.TaskMetadata().MetadataFilePath()) Then
                    _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlMetadataFileNoneValueStart(), HtmlText(metadataFilePath), ResourceStrings.HtmlPathValueEnd()))
                Else
                    _strhtmlbldr.AppendLine(String.Concat(ResourceStrings.HtmlMetadataFileValueStart(), HtmlText(metadataFilePath), ResourceStrings.HtmlPathValueEnd()))
                End If
                _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
                _strhtmlbldr.AppendLine("")
                If metadataFilePath.EndsWith(ResourceStrings.SpreadsheetExtension(), True, CultureInfo.InvariantCulture) OrElse metadataFilePath.EndsWith(ResourceStrings.SpreadsheetXmlExtension(), True, CultureInfo.InvariantCulture) Then
                    TitleListRow(ResourceStrings.LabelSheetName(), HtmlText(objDat.TaskMetadata().SheetName()))
                End If
                ' Comparing with "" treats Nothing as empty in Visual Basic, so an unset key or
                ' path column simply omits its row.
                If objDat.TaskMetadata().KeyColumn() <> "" Then
                    TitleListRow(ResourceStrings.LabelKeyColumn(), HtmlText(objDat.TaskMetadata().KeyColumn()))
                End If
                If objDat.TaskMetadata().PathColumn() <> "" Then
                    TitleListRow(ResourceStrings.LabelPathColumn(), HtmlText(objDat.TaskMetadata().PathColumn()))
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogMetadataFileSection(), ex.Message)
            End Try
            HrFullRow()
            EmptyLine()
        End Sub

        ''' <summary>
        ''' Lists mapping details only for the Custom column mapping option. The template load and
        ''' the possible save below run for every task, whatever the option.
        ''' </summary>
        Private Sub ColumnMappingSection(ByVal objDat As TaskSettings2)
            Dim systemColumns As List(Of String)
            Dim isSectionAdded As Boolean = False
            ' The template is loaded by name before any check. When a template name is set and
            ' MappingSettings.IsSavedExistingTemplate is True, its settings are applied to the
            ' task and the task is saved. Building the report can therefore change the stored
            ' task. And evaluates both operands.
            Dim objMappingSettings As MappingSettings = MappingSettings.Load(objDat.TaskMetadata().MappingTemplate())
            If Not String.IsNullOrEmpty(objDat.TaskMetadata().MappingTemplate()) And MappingSettings.IsSavedExistingTemplate Then
                objDat.ApplyMappingSettings(objMappingSettings)
                objDat.Save()
            End If
            ' The loaded object's metadata and column mapping are then replaced by the task's own.
            ' The rows below therefore describe the task's settings after any template was
            ' applied.
            objMappingSettings.MetadataSettings = objDat.MappingMetadataSettings()
            objMappingSettings.ColumnMapping = objDat.ColumnMappingSettings()
            Dim approverComment As String
            ' System column names are reported in the fixed block below, and this list keeps them
            ' out of the custom column table. List.Contains uses ordinary case-sensitive string
            ' equality, so a destination that differs only in case is listed again.
            systemColumns = New List(Of String)(New String() {ResourceStrings.ColumnName(), ResourceStrings.ColumnCreated(), ResourceStrings.ColumnModified(), ResourceStrings.ColumnCreatedBy(), ResourceStrings.ColumnModifiedBy(), ResourceStrings.ColumnFileContentType(), ResourceStrings.ColumnFolderContentType(), ResourceStrings.ColumnApprovalStatus(), ResourceStrings.ColumnApproverComments(), ResourceStrings.ColumnCheckInComments()})
            If objDat.TaskMetadata().ColumnMappingOption() = ColumnMappingOptions.Custom Then
                Try
                    CreateNewBlankLine()
                    ' The heading shows the encoded template name, or the default-template text
                    ' when none is set. isSectionAdded becomes True only after the headings are
                    ' written, so the Finally adds the closing rule only when something was
                    ' opened.
                    XRowList(String.Concat(ResourceStrings.SectionMappingTemplatePrefix(), If(String.IsNullOrEmpty(objDat.TaskMetadata().MappingTemplate()), ResourceStrings.TextDefaultTemplate(), HtmlText(objDat.TaskMetadata().MappingTemplate()))))
                    XRowList(ResourceStrings.SectionMappingSubheading())
                    XRowList(ResourceStrings.SectionSystemColumns())
                    MappingBlankLine()
                    isSectionAdded = True
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlMappingHeader1())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlMappingHeader2())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlMappingHeader3())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlMappingHeader4())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
                    _strhtmlbldr.AppendLine("")

                    ' The Name row is always written. Each option chooses the mapping-type text
                    ' for the comment cell; the source cell is the configured file name and the
                    ' last cell is the alternate name. Case Else passes an empty source, so that
                    ' row has three cells.
                    Select Case objMappingSettings.MetadataSettings.FileNameOption
                        Case MetadataNameOptions.SourceName
                            AddListRow(ResourceStrings.ColumnName(), ResourceStrings.MappingTypeSource(), objMappingSettings.MetadataSettings.FileName, objMappingSettings.MetadataSettings.AlternateFileName)
                        Case MetadataNameOptions.SourceNameWithoutExtension
                            AddListRow(ResourceStrings.ColumnName(), ResourceStrings.MappingTypeSourceWithoutExtension(), objMappingSettings.MetadataSettings.FileName, objMappingSettings.MetadataSettings.AlternateFileName)
                        Case MetadataNameOptions.MetadataColumn
                            AddListRow(ResourceStrings.ColumnName(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FileName, objMappingSettings.MetadataSettings.AlternateFileName)
                        Case MetadataNameOptions.DefaultValue
                            AddListRow(ResourceStrings.ColumnName(), ResourceStrings.MappingTypeDefaultValue(), objMappingSettings.MetadataSettings.FileName, objMappingSettings.MetadataSettings.AlternateFileName)
                        Case MetadataNameOptions.Formula
                            AddListRow(ResourceStrings.ColumnName(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FileName, objMappingSettings.MetadataSettings.AlternateFileName)
                        Case Else
                            AddListRow(ResourceStrings.ColumnName(), ResourceStrings.TextNone(), "", objMappingSettings.MetadataSettings.AlternateFileName)
                    End Select

                    ' Each system column row appears only when the task's target fields contain a
                    ' field with that name. The date options mirror the name options. For
                    ' DefaultValue the source is empty, so the row shows the column, the type and
                    ' the alternate value only.
                    If Not objDat.TaskMetadata().TargetFields().FindByName(ResourceStrings.ColumnCreated()) Is Nothing Then
                        Select Case objMappingSettings.MetadataSettings.FileCreatedDateOptions
                            Case MetadataSystemDateUpdateOptions.SourceDate
                                AddListRow(ResourceStrings.ColumnCreated(), ResourceStrings.MappingTypeSource(), objMappingSettings.MetadataSettings.FileCreatedDate, objMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                            Case MetadataSystemDateUpdateOptions.MetadataColumn
                                AddListRow(ResourceStrings.ColumnCreated(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FileCreatedDate, objMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                            Case MetadataSystemDateUpdateOptions.DefaultValue
                                AddListRow(ResourceStrings.ColumnCreated(), ResourceStrings.MappingTypeDefaultValue(), "", objMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                            Case MetadataSystemDateUpdateOptions.Formula
                                AddListRow(ResourceStrings.ColumnCreated(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FileCreatedDate, objMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                            Case MetadataSystemDateUpdateOptions.Property
                                AddListRow(ResourceStrings.ColumnCreated(), ResourceStrings.MappingTypeProperty(), objMappingSettings.MetadataSettings.FileCreatedDate, objMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                            Case Else
                                AddListRow(ResourceStrings.ColumnCreated(), ResourceStrings.TextNone(), "", objMappingSettings.MetadataSettings.AlternateFileCreatedDate)
                        End Select
                    End If

                    If Not objDat.TaskMetadata().TargetFields().FindByName(ResourceStrings.ColumnModified()) Is Nothing Then
                        Select Case objMappingSettings.MetadataSettings.FileModifiedDateOptions
                            Case MetadataSystemDateUpdateOptions.SourceDate
                                AddListRow(ResourceStrings.ColumnModified(), ResourceStrings.MappingTypeSource(), objMappingSettings.MetadataSettings.FileModifiedDate, objMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                            Case MetadataSystemDateUpdateOptions.MetadataColumn
                                AddListRow(ResourceStrings.ColumnModified(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FileModifiedDate, objMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                            Case MetadataSystemDateUpdateOptions.DefaultValue
                                AddListRow(ResourceStrings.ColumnModifiedLabel(), ResourceStrings.MappingTypeDefaultValue(), "", objMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                            Case MetadataSystemDateUpdateOptions.Property
                                AddListRow(ResourceStrings.ColumnModified(), ResourceStrings.MappingTypeProperty(), objMappingSettings.MetadataSettings.FileModifiedDate, objMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                            Case MetadataSystemDateUpdateOptions.Formula
                                AddListRow(ResourceStrings.ColumnModified(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FileModifiedDate, objMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                            Case Else
                                AddListRow(ResourceStrings.ColumnModified(), ResourceStrings.TextNone(), "", objMappingSettings.MetadataSettings.AlternateFileModifiedDate)
                        End Select
                    End If

                    If Not objDat.TaskMetadata().TargetFields().FindByName(ResourceStrings.ColumnCreatedBy()) Is Nothing Then
                        Select Case objMappingSettings.MetadataSettings.FileCreatedByOptions
                            Case MetadataSystemUserUpdateOptions.SourceUser
                                AddListRow(ResourceStrings.ColumnCreatedBy(), ResourceStrings.MappingTypeSourceValue(), objMappingSettings.MetadataSettings.FileCreatedBy, objMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                            Case MetadataSystemUserUpdateOptions.Formula
                                AddListRow(ResourceStrings.ColumnCreatedBy(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FileCreatedBy, objMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                            Case MetadataSystemUserUpdateOptions.MetadataColumn
                                AddListRow(ResourceStrings.ColumnCreatedBy(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FileCreatedBy, objMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                            Case MetadataSystemUserUpdateOptions.Property
                                AddListRow(ResourceStrings.ColumnCreatedBy(), ResourceStrings.MappingTypeProperty(), objMappingSettings.MetadataSettings.FileCreatedBy, objMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                            Case MetadataSystemUserUpdateOptions.DefaultValue
                                AddListRow(ResourceStrings.ColumnCreatedBy(), ResourceStrings.MappingTypeDefaultValue(), "", objMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                            Case Else
                                AddListRow(ResourceStrings.ColumnCreatedBy(), ResourceStrings.TextNone(), "", objMappingSettings.MetadataSettings.AlternateFileCreatedBy)
                        End Select
                    End If

                    If Not objDat.TaskMetadata().TargetFields().FindByName(ResourceStrings.ColumnModifiedBy()) Is Nothing Then
                        Select Case objMappingSettings.MetadataSettings.FileModifiedByOptions
                            Case MetadataSystemUserUpdateOptions.DefaultValue
                                AddListRow(ResourceStrings.ColumnModifiedBy(), ResourceStrings.MappingTypeDefaultValue(), "", objMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                            Case MetadataSystemUserUpdateOptions.MetadataColumn
                                AddListRow(ResourceStrings.ColumnModifiedBy(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FileModifiedBy, objMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                            Case MetadataSystemUserUpdateOptions.SourceUser
                                AddListRow(ResourceStrings.ColumnModifiedBy(), ResourceStrings.MappingTypeSourceValue(), objMappingSettings.MetadataSettings.FileModifiedBy, objMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                            Case MetadataSystemUserUpdateOptions.Formula
                                AddListRow(ResourceStrings.ColumnModifiedBy(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FileModifiedBy, objMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                            Case MetadataSystemUserUpdateOptions.Property
                                AddListRow(ResourceStrings.ColumnModifiedBy(), ResourceStrings.MappingTypeProperty(), objMappingSettings.MetadataSettings.FileModifiedBy, objMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                            Case Else
                                AddListRow(ResourceStrings.ColumnModifiedBy(), ResourceStrings.TextNone(), "", objMappingSettings.MetadataSettings.AlternateFileModifiedBy)
                        End Select
                    End If

                    ' The content type, approval status and approver comment selects have no Case
                    ' Else. An option value outside the listed ones writes no row for that column.
                    ' For approval status None, the source cell shows a fixed resource text rather
                    ' than a column name.
                    If Not objDat.TaskMetadata().TargetFields().FindByName(ResourceStrings.ColumnFolderContentType()) Is Nothing Then
                        Select Case objMappingSettings.MetadataSettings.FolderContentTypeOption
                            Case MetadataContentTypeOptions.None
                                AddListRow(ResourceStrings.ColumnFolderContentType(), ResourceStrings.TextNone(), "", objMappingSettings.MetadataSettings.AlternateFolderContentType)
                            Case MetadataContentTypeOptions.DefaultValue
                                AddListRow(ResourceStrings.ColumnFolderContentType(), ResourceStrings.MappingTypeDefaultValue(), "", objMappingSettings.MetadataSettings.AlternateFolderContentType)
                            Case MetadataContentTypeOptions.MetadataColumn
                                AddListRow(ResourceStrings.ColumnFolderContentType(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FolderContentType, objMappingSettings.MetadataSettings.AlternateFolderContentType)
                            Case MetadataContentTypeOptions.Formula
                                AddListRow(ResourceStrings.ColumnFolderContentType(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FolderContentType, objMappingSettings.MetadataSettings.AlternateFolderContentType)
                            Case MetadataContentTypeOptions.SourceValue
                                AddListRow(ResourceStrings.ColumnFolderContentType(), ResourceStrings.MappingTypeSourceValue(), objMappingSettings.MetadataSettings.FolderContentType, objMappingSettings.MetadataSettings.AlternateFolderContentType)
                            Case MetadataContentTypeOptions.Property
                                AddListRow(ResourceStrings.ColumnFolderContentType(), ResourceStrings.MappingTypeProperty(), objMappingSettings.MetadataSettings.FolderContentType, objMappingSettings.MetadataSettings.AlternateFolderContentType)
                        End Select
                    End If

                    If Not objDat.TaskMetadata().TargetFields().FindByName(ResourceStrings.ColumnFileContentType()) Is Nothing Then
                        Select Case objMappingSettings.MetadataSettings.FileContentTypeOption
                            Case MetadataContentTypeOptions.None
                                AddListRow(ResourceStrings.ColumnFileContentType(), ResourceStrings.TextNone(), "", objMappingSettings.MetadataSettings.AlternateFileContentType)
                            Case MetadataContentTypeOptions.DefaultValue
                                AddListRow(ResourceStrings.ColumnFileContentType(), ResourceStrings.MappingTypeDefaultValue(), "", objMappingSettings.MetadataSettings.AlternateFileContentType)
                            Case MetadataContentTypeOptions.MetadataColumn
                                AddListRow(ResourceStrings.ColumnFileContentType(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FileContentType, objMappingSettings.MetadataSettings.AlternateFileContentType)
                            Case MetadataContentTypeOptions.Formula
                                AddListRow(ResourceStrings.ColumnFileContentType(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FileContentType, objMappingSettings.MetadataSettings.AlternateFileContentType)
                            Case MetadataContentTypeOptions.SourceValue
                                AddListRow(ResourceStrings.ColumnFileContentType(), ResourceStrings.MappingTypeSourceValue(), objMappingSettings.MetadataSettings.FileContentType, objMappingSettings.MetadataSettings.AlternateFileContentType)
                            Case MetadataContentTypeOptions.Property
                                AddListRow(ResourceStrings.ColumnFileContentType(), ResourceStrings.MappingTypeProperty(), objMappingSettings.MetadataSettings.FileContentType, objMappingSettings.MetadataSettings.AlternateFileContentType)
                        End Select
                    End If

                    If Not objDat.TaskMetadata().TargetFields().FindByName(ResourceStrings.ColumnApprovalStatus()) Is Nothing Then
                        Select Case objMappingSettings.MetadataSettings.FileContentApprovalStatus
                            Case MetadataContentApprovalStatusOptions.None
                                AddListRow(ResourceStrings.ColumnApprovalStatus(), ResourceStrings.TextNone(), ResourceStrings.TextApprovalStatusValue(), objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                            Case MetadataContentApprovalStatusOptions.Property
                                AddListRow(ResourceStrings.ColumnApprovalStatus(), ResourceStrings.MappingTypeProperty(), objMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                            Case MetadataContentApprovalStatusOptions.DefaultValue
                                AddListRow(ResourceStrings.ColumnApprovalStatus(), ResourceStrings.MappingTypeDefaultValue(), "", objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                            Case MetadataContentApprovalStatusOptions.MetadataColumn
                                AddListRow(ResourceStrings.ColumnApprovalStatus(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                            Case MetadataContentApprovalStatusOptions.Formula
                                AddListRow(ResourceStrings.ColumnApprovalStatus(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                            Case MetadataContentApprovalStatusOptions.SourceValue
                                AddListRow(ResourceStrings.ColumnApprovalStatus(), ResourceStrings.MappingTypeSourceValue(), objMappingSettings.MetadataSettings.FileContentApprovalStatusColumnName, objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatus)
                        End Select
                    End If

                    If Not objDat.TaskMetadata().TargetFields().FindByName(ResourceStrings.ColumnApproverComments()) Is Nothing Then
                        Select Case objMappingSettings.MetadataSettings.FileApproverCommentsOption
                            Case MetadataApproverCommentOptions.None
                                AddListRow(ResourceStrings.ColumnApproverComments(), ResourceStrings.TextNone(), "", objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                            Case MetadataApproverCommentOptions.DefaultValue
                                approverComment = objMappingSettings.MetadataSettings.FileContentApprovalStatusComment.Replace(ResourceStrings.CommentTextFind1(), ResourceStrings.CommentTextReplace1())
                                AddListRow(ResourceStrings.ColumnApproverComments(), ResourceStrings.MappingTypeDefaultValue(), "", objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                            Case MetadataApproverCommentOptions.MetadataColumn
                                AddListRow(ResourceStrings.ColumnApproverComments(), ResourceStrings.MappingTypeMetadataColumn(), objMappingSettings.MetadataSettings.FileContentApprovalStatusComment, objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                            Case MetadataApproverCommentOptions.Formula
                                AddListRow(ResourceStrings.ColumnApproverComments(), ResourceStrings.MappingTypeFormula(), objMappingSettings.MetadataSettings.FileContentApprovalStatusComment, objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                            Case MetadataApproverCommentOptions.SourceValue
                                AddListRow(ResourceStrings.ColumnApproverComments(), ResourceStrings.MappingTypeSourceValue(), objMappingSettings.MetadataSettings.FileContentApprovalStatusComment, objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                            Case MetadataApproverCommentOptions.Property
                                AddListRow(ResourceStrings.ColumnApproverComments(), ResourceStrings.MappingTypeProperty(), objMappingSettings.MetadataSettings.FileContentApprovalStatusComment, objMappingSettings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                        End Select
                    End If

                    ' A second table with its own heading appears only when the task has at least
                    ' one column mapping.
                    If objMappingSettings.ColumnMapping.Columns.Count > 0 Then
                        CreateNewBlankLine()
                        XRowList(ResourceStrings.SectionColumnMapping())
                        MappingBlankLine()
                        isSectionAdded = True
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlMappingHeader1())
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlMappingHeader2())
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlMappingHeader3())
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlMappingHeader4())
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
                        _strhtmlbldr.AppendLine("")
                        ' Each column is wrapped in its own Try, so one bad entry is logged and
                        ' the loop moves on to the next. Columns whose type equals the
                        ' default-value mapping text show the "none" text and no source, with the
                        ' default value in the last cell.
                        For Each objColumn As MappingColumns In objMappingSettings.ColumnMapping.Columns
                            Try
                                If Not systemColumns.Contains(objColumn.Destination) Then
                                    If objColumn.type = ResourceStrings.MappingTypeDefaultValue() Then
                                        AddListRow(objColumn.Destination, ResourceStrings.TextNone(), "", objColumn.DefaultValue)
                                    Else
                                        AddListRow(objColumn.Destination, objColumn.type, objColumn.Source, objColumn.DefaultValue)
                                    End If
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogColumnMappingRow(), ex.Message)
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    'Write error to error log.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogMappingSection(), ex.Message)
                Finally
                    If isSectionAdded Then
                        HrFullRow()
                        EmptyLine()
                    End If
                End Try
            End If
        End Sub

        Private Sub DomainMappingSection(ByVal objDat As TaskSettings2)
            Dim isSectionAdded As Boolean = False
            Dim objPermissionsMapping As PermissionsMappingSettings
            ' Written only when a domain mapping file is named. The file is loaded first, so if
            ' loading throws, nothing is written. Because isSectionAdded is still False at that
            ' point, no closing rule is added either.
            If objDat.PermissionSettings().DomainMappingFile() <> String.Empty Then
                Try
                    objPermissionsMapping = PermissionsMappingSettings.Load(objDat.PermissionSettings().DomainMappingFile(), False, True)
                    CreateNewBlankLine()
                    XRowList(String.Concat(ResourceStrings.SectionDomainMappingPrefix(), HtmlText(objDat.PermissionSettings().DomainMappingFile())))
                    MappingBlankLine()
                    isSectionAdded = True
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlDomainMappingHeader1())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlDomainMappingHeader2())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
                    _strhtmlbldr.AppendLine("")
                    ' Each domain entry becomes a two-cell row of source and destination.
                    ' AddListRow encodes both values, and the empty comment and source arguments
                    ' drop the middle cells.
                    For Each objDomain As MappingDomains In objPermissionsMapping.PermissionsMapping.DomainsList
                        AddListRow(objDomain.Source, "", "", objDomain.Destination)
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogMappingSection(), ex.Message)
                Finally
                    If isSectionAdded Then
                        HrFullRow()
                        EmptyLine()
                    End If
                End Try
            End If
        End Sub

        Private Sub UserMappingSection(ByVal objDat As TaskSettings2)
            Dim isSectionAdded As Boolean = False
            Dim objPermissionsMapping As PermissionsMappingSettings
            ' Follows the same pattern as the domain section. It loads the user mapping file with
            ' the two flags in the opposite order and lists UsersList entries as two-cell rows.
            If objDat.PermissionSettings().UserMappingFile() <> String.Empty Then
                Try
                    objPermissionsMapping = PermissionsMappingSettings.Load(objDat.PermissionSettings().UserMappingFile(), True, False)
                    CreateNewBlankLine()
                    XRowList(String.Concat(ResourceStrings.SectionUserMappingPrefix(), HtmlText(objDat.PermissionSettings().UserMappingFile())))
                    MappingBlankLine()
                    isSectionAdded = True
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlUserMappingHeader1())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlUserMappingHeader2())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
                    _strhtmlbldr.AppendLine("")
                    For Each objUser As MappingUsers In objPermissionsMapping.PermissionsMapping.UsersList
                        AddListRow(objUser.Source, "", "", objUser.Destination)
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogMappingSection(), ex.Message)
                Finally
                    If isSectionAdded Then
                        HrFullRow()
                        EmptyLine()
                    End If
                End Try
            End If
        End Sub

        Private Sub PermissionMappingSection(ByVal objDat As TaskSettings2)
            Dim isSectionAdded As Boolean = False
            Dim objPermissionsMapping As PermissionsMappingSettings
            ' Same pattern for the permission mapping file. It is loaded with both flags False,
            ' and PermissionsList entries are listed as source and destination rows. A load
            ' failure writes nothing and adds no rule.
            If objDat.PermissionSettings().PermissionMappingFile() <> String.Empty Then
                Try
                    objPermissionsMapping = PermissionsMappingSettings.Load(objDat.PermissionSettings().PermissionMappingFile(), False, False)
                    CreateNewBlankLine()
                    XRowList(String.Concat(ResourceStrings.SectionPermissionMappingPrefix(), HtmlText(objDat.PermissionSettings().PermissionMappingFile())))
                    MappingBlankLine()
                    isSectionAdded = True
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowStart())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlPermissionMappingHeader1())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlPermissionMappingHeader2())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlRowEnd())
                    _strhtmlbldr.AppendLine("")
                    For Each objPermission As MappingPermissions In objPermissionsMapping.PermissionsMapping.PermissionsList
                        AddListRow(objPermission.Source, "", "", objPermission.Destination)
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogMappingSection(), ex.Message)
                Finally
                    If isSectionAdded Then
                        HrFullRow()
                        EmptyLine()
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Runs for every task type except metadata update and the two SharePoint copy types. The
        ''' Not ... And chain evaluates all three comparisons. The Finally adds the rule even when a
        ''' row throws.
        ''' </summary>
        Private Sub FolderOptionsSection(ByVal objDat As TaskSettings2)
            If Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataUpdate()) And Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointCopy()) And Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointServerCopy()) Then
                Try
                    CreateNewBlankLine()
                    XRowList(ResourceStrings.SectionFolderOptions())
                    XBlankLine()
                    TitleListRow(ResourceStrings.LabelIncludeSubfolders(), CStr(IIf(objDat.FolderSettings().IncludeSubfolders(), ResourceStrings.TextYes(), ResourceStrings.TextNo())))
                    ' Only one folder structure text is shown, checked in this order: preserve,
                    ' create folders only, skip folders, flatten, and the default text when none
                    ' is set. If two flags are both set, the earlier one in this order wins.
                    If objDat.FolderSettings().PreserveFolderStructure() Then
                        TitleListRow(ResourceStrings.LabelFolderStructure(), ResourceStrings.TextPreserveFolderStructure())
                    ElseIf objDat.FolderSettings().CreateFoldersOnly() Then
                        TitleListRow(ResourceStrings.LabelFolderStructure(), ResourceStrings.TextCreateFoldersOnly())
                    ElseIf objDat.FolderSettings().SkipFolders() Then
                        TitleListRow(ResourceStrings.LabelFolderStructure(), ResourceStrings.TextSkipFolders())
                    ElseIf objDat.FolderSettings().FlattenFolders() Then
                        TitleListRow(ResourceStrings.LabelFolderStructure(), ResourceStrings.TextFlattenFolders())
                    Else
                        TitleListRow(ResourceStrings.LabelFolderStructure(), ResourceStrings.TextDefaultFolderOption())
                    End If
                    ' The preserve permissions row is limited to the two file share import types.
                    If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareImport() Or DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareMetadataImport() Then
                        If objDat.FolderSettings().PreservePermissions() Then
                            TitleListRow(ResourceStrings.LabelPreservePermissions(), ResourceStrings.TextYes())
                        Else
                            TitleListRow(ResourceStrings.LabelPreservePermissions(), ResourceStrings.TextNo())
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogFolderOptionsSection(), ex.Message)
                Finally
                    HrFullRow()
                    EmptyLine()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' The heading is always written. The option rows appear only for task types other than
        ''' metadata update, file share metadata import and SharePoint server copy. An NTFS option
        ''' other than DoNotMigrate or Migrate leaves the heading with no rows.
        ''' </summary>
        Private Sub PermissionOptionsSection(ByVal objDat As TaskSettings2)
            Try
                CreateNewBlankLine()
                XRowList(ResourceStrings.SectionPermissionOptions())
                XBlankLine()
                If Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataUpdate()) And Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareMetadataImport()) And Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointServerCopy()) Then
                    Dim permissionOptionText As String
                    If objDat.PermissionSettings().NtfsMappingOption() = NTFSMappingOptions.DoNotMigrate Then
                        permissionOptionText = ResourceStrings.TextNtfsDoNotMigrate()
                        TitleListRow(ResourceStrings.LabelNtfsPermissions(), permissionOptionText)
                    ElseIf objDat.PermissionSettings().NtfsMappingOption() = NTFSMappingOptions.Migrate Then
                        permissionOptionText = ResourceStrings.TextNtfsMigrate()
                        TitleListRow(ResourceStrings.LabelNtfsPermissions(), permissionOptionText)
                        ' The share permissions row follows only automatic assignment; manual
                        ' assignment shows just the assignment row. The grant, and replace, merge
                        ' or other existing-permission rows are written for every Migrate task.
                        If objDat.PermissionSettings().AssignmentOption() = AssignmentOption.Automatic Then
                            TitleListRow(ResourceStrings.LabelAssignment(), ResourceStrings.TextAssignmentAutomatic())
                            If objDat.PermissionSettings().SharePermissionsOption() = SharePermissionsOptions.Include Then
                                TitleListRow(ResourceStrings.LabelSharePermissions(), ResourceStrings.TextSharePermissionsInclude())
                            Else
                                TitleListRow(ResourceStrings.LabelSharePermissions(), ResourceStrings.TextSharePermissionsExclude())
                            End If
                        Else
                            TitleListRow(ResourceStrings.LabelAssignment(), ResourceStrings.TextAssignmentManual())
                        End If
                        TitleListRow(ResourceStrings.LabelGrantPermissions(), CStr(IIf(objDat.PermissionSettings().GrantPermissionsOption() = GrantPermissionsOption.Grant, ResourceStrings.TextYes(), ResourceStrings.TextNo())))
                        If objDat.PermissionSettings().ExistingPermissionsOption() = PermissionsExistingOptions.Replace Then
                            TitleListRow(ResourceStrings.LabelExistingPermissions(), ResourceStrings.TextExistingPermissionsReplace())
                        ElseIf objDat.PermissionSettings().ExistingPermissionsOption() = PermissionsExistingOptions.Merge Then
                            TitleListRow(ResourceStrings.LabelExistingPermissions(), ResourceStrings.TextExistingPermissionsMerge())
                        Else
                            TitleListRow(ResourceStrings.LabelExistingPermissions(), ResourceStrings.TextExistingPermissionsOther())
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogPermissionSection(), ex.Message)
            Finally
                HrFullRow()
                EmptyLine()
            End Try
        End Sub

        ''' <summary>
        ''' Called only when the change filter is off. The heading differs for metadata update
        ''' tasks, which show the update-target row instead of the existing-file row.
        ''' </summary>
        Private Sub ExistingFilesSection(ByVal objDat As TaskSettings2)
            Dim existingFileText As String = Nothing
            Dim metadataUpdateText As String
            Try
                CreateNewBlankLine()
                If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataUpdate() Then
                    XRowList(ResourceStrings.SectionMetadataUpdateOptions())
                Else
                    XRowList(ResourceStrings.SectionExistingFileOptions())
                End If
                XBlankLine()
                If DirectCast(objDat, ITaskSettings).TaskType() <> ResourceStrings.TaskTypeMetadataUpdate() Then
                    If objDat.FileSettings().ExistingFileOption() = FileSettingsTypes.ExistingFileSettingsOptions.Skip Then
                        existingFileText = ResourceStrings.TextExistingFileSkip()
                    ElseIf objDat.FileSettings().ExistingFileOption() = FileSettingsTypes.ExistingFileSettingsOptions.Overwrite Then
                        existingFileText = ResourceStrings.TextExistingFileOverwrite()
                    ElseIf objDat.FileSettings().ExistingFileOption() = FileSettingsTypes.ExistingFileSettingsOptions.Rename Then
                        existingFileText = ResourceStrings.TextExistingFileRename()
                        ' When both prefix and suffix are set, FormatPrefixAndSuffix receives four
                        ' arguments: the rename text, the prefix label with the encoded prefix,
                        ' the "and" text, and the suffix label with the encoded suffix. With only
                        ' one set, FormatWithAffix wraps the text once; a prefix "old_" with no
                        ' suffix gives FormatWithAffix of the rename text and the prefix label
                        ' followed by "old_". With neither set, the plain rename text remains. And
                        ' evaluates both tests.
                        If Not String.IsNullOrEmpty(objDat.FileSettings().RenamePrefix()) And Not String.IsNullOrEmpty(objDat.FileSettings().RenameSuffix()) Then
                            existingFileText = String.Format(ResourceStrings.FormatPrefixAndSuffix(), existingFileText, String.Concat(ResourceStrings.TextPrefix(), HtmlText(objDat.FileSettings().RenamePrefix())), ResourceStrings.TextAnd(), String.Concat(ResourceStrings.TextSuffix(), HtmlText(objDat.FileSettings().RenameSuffix())))
                        Else
                            If Not String.IsNullOrEmpty(objDat.FileSettings().RenamePrefix()) Then
                                existingFileText = String.Format(ResourceStrings.FormatWithAffix(), existingFileText, String.Concat(ResourceStrings.TextPrefix(), HtmlText(objDat.FileSettings().RenamePrefix())))
                            End If
                            If Not String.IsNullOrEmpty(objDat.FileSettings().RenameSuffix()) Then
                                existingFileText = String.Format(ResourceStrings.FormatWithAffix(), existingFileText, String.Concat(ResourceStrings.TextSuffixOnly(), HtmlText(objDat.FileSettings().RenameSuffix())))
                            End If
                        End If
                    Else
                        existingFileText = ResourceStrings.TextExistingFileOther()
                    End If
                    TitleListRow(ResourceStrings.LabelExistingFiles(), existingFileText)
                End If
                If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataUpdate() Then
                    ' Metadata update tasks report only whether existing items alone are updated,
                    ' taken from the file settings flag.
                    If objDat.FileSettings().UpdateExistingOnly() Then
                        metadataUpdateText = ResourceStrings.TextUpdateExistingOnlyYes()
                    Else
                        metadataUpdateText = ResourceStrings.TextUpdateExistingOnlyNo()
                    End If
                    TitleListRow(ResourceStrings.LabelMetadataUpdateTarget(), metadataUpdateText)
                End If
                ' The checked-out row reuses existingFileText. If CheckedOutUserOption matches
                ' none of the three options, the variable keeps its earlier value. For other task
                ' types that is the "other" text, because OverwriteCheckedOut falls to the Else
                ' branch above; for metadata update tasks it is Nothing.
                If objDat.FileSettings().ExistingFileOption() = FileSettingsTypes.ExistingFileSettingsOptions.OverwriteCheckedOut Then
                    If objDat.FileSettings().CheckedOutUserOption() = FileSettingsTypes.CheckedOutUserOptions.Skip Then
                        existingFileText = ResourceStrings.TextCheckedOutSkip()
                    ElseIf objDat.FileSettings().CheckedOutUserOption() = FileSettingsTypes.CheckedOutUserOptions.DiscardCheckOut Then
                        existingFileText = ResourceStrings.TextCheckedOutDiscard()
                    ElseIf objDat.FileSettings().CheckedOutUserOption() = FileSettingsTypes.CheckedOutUserOptions.CheckIn Then
                        existingFileText = ResourceStrings.TextCheckedOutCheckIn()
                    End If
                    TitleListRow(ResourceStrings.LabelCheckedOutFiles(), existingFileText)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogPermissionSection(), ex.Message)
            Finally
                HrFullRow()
                EmptyLine()
            End Try
        End Sub

        ''' <summary>
        ''' Always written. The domain and user mapping file rows always appear, with the "none"
        ''' text when unset. The permission mapping row is skipped for SharePoint server copy, file
        ''' share metadata import and metadata update tasks.
        ''' </summary>
        Private Sub MappingFilesSection(ByVal objDat As TaskSettings2)
            Try
                CreateNewBlankLine()
                XRowList(ResourceStrings.SectionMappingFiles())
                XBlankLine()
                If objDat.PermissionSettings().DomainMappingFile() <> String.Empty Then
                    TitleListRow(ResourceStrings.LabelDomainMappingFile(), HtmlText(objDat.PermissionSettings().DomainMappingFile()))
                Else
                    TitleListRow(ResourceStrings.LabelDomainMappingFile(), ResourceStrings.TextNone())
                End If
                If objDat.PermissionSettings().UserMappingFile() <> String.Empty Then
                    TitleListRow(ResourceStrings.LabelUserMappingFile(), HtmlText(objDat.PermissionSettings().UserMappingFile()))
                Else
                    TitleListRow(ResourceStrings.LabelUserMappingFile(), ResourceStrings.TextNone())
                End If
                If Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointServerCopy()) And Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareMetadataImport()) And Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataUpdate()) Then
                    If objDat.PermissionSettings().PermissionMappingFile() <> String.Empty Then
                        TitleListRow(ResourceStrings.LabelPermissionMappingFile(), HtmlText(objDat.PermissionSettings().PermissionMappingFile()))
                    Else
                        TitleListRow(ResourceStrings.LabelPermissionMappingFile(), ResourceStrings.TextNone())
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogMappingFilesSection(), ex.Message)
            Finally
                HrFullRow()
                EmptyLine()
            End Try
        End Sub

        Private Sub FilterSection(ByVal objDat As TaskSettings2)
            ' Written only when a file or folder filter text is set or a limit is positive; Or
            ' evaluates all four tests. Each row then appears only for a value that is set. A task
            ' with only a folder limit of 10 shows a single row of "10" plus the limit suffix.
            If Not (objDat.FileSettings().FilterText() = String.Empty) Or Not (objDat.FolderSettings().FilterText() = String.Empty) Or objDat.FileSettings().Limit() > 0 Or objDat.FolderSettings().Limit() > 0 Then
                Try
                    CreateNewBlankLine()
                    XRowList(ResourceStrings.SectionFilters())
                    XBlankLine()
                    If objDat.FileSettings().FilterText() <> String.Empty Then
                        TitleListRow(ResourceStrings.LabelFileFilterValue(), HtmlText(objDat.FileSettings().FilterText()))
                    End If
                    If objDat.FolderSettings().FilterText() <> String.Empty Then
                        TitleListRow(ResourceStrings.LabelFolderFilterValue(), HtmlText(objDat.FolderSettings().FilterText()))
                    End If
                    If objDat.FileSettings().Limit() > 0 Then
                        TitleListRow(ResourceStrings.LabelFileLimit(), String.Concat(CStr(objDat.FileSettings().Limit()), ResourceStrings.TextLimitSuffix()))
                    End If
                    If objDat.FolderSettings().Limit() > 0 Then
                        TitleListRow(ResourceStrings.LabelFolderLimit(), String.Concat(CStr(objDat.FolderSettings().Limit()), ResourceStrings.TextLimitSuffix()))
                    End If
                Catch ex As Exception
                    ' Write error log
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogMappingFilesSection(), ex.Message)
                Finally
                    HrFullRow()
                    EmptyLine()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Secondary access is listed before primary. When either is enabled, each gets a heading
        ''' only if its filter has items, and rows only if it is itself enabled. An enabled list
        ''' with no items writes nothing, and a disabled list with items writes only a heading. When
        ''' neither is enabled, a single block marked disabled is written. The Finally always adds a
        ''' rule, even if no block was written.
        ''' </summary>
        Private Sub AccessSection(ByVal objDat As TaskSettings2)
            Dim objPrimaryAccess As PrimaryAccess
            Dim objSecondaryAccess As SecondaryAccess
            Dim secondaryAccounts As StringBuilder
            Dim primaryAccounts As StringBuilder
            Try
                If objDat.SecondaryAccessSettings().IsEnabled() OrElse objDat.PrimaryAccessSettings().IsEnabled() Then
                    If Not objDat.SecondaryAccessSettings() Is Nothing Then
                        objSecondaryAccess = objDat.SecondaryAccessSettings()
                        If objSecondaryAccess.Filter().Items().Count > 0 Then
                            CreateNewBlankLine()
                            XRowList(ResourceStrings.SectionSecondaryAccess())
                            XBlankLine()
                            If objSecondaryAccess.IsEnabled() Then
                                TitleListRow(ResourceStrings.LabelOption(), ResourceStrings.TextEnabled())
                                secondaryAccounts = New StringBuilder
                                ' Each account name is encoded and formatted with
                                ' FormatAccountItem, and the pieces are joined into one value for
                                ' a single row.
                                For Each accountName As String In objSecondaryAccess.Filter().Items()
                                    secondaryAccounts.AppendFormat(ResourceStrings.FormatAccountItem(), HtmlText(accountName))
                                Next
                                TitleListRow(ResourceStrings.LabelSecondaryAccounts(), secondaryAccounts.ToString())
                                If objDat.SecondaryAccessSettings().ApplyToChildren() Then
                                    TitleListRow(ResourceStrings.LabelApplyToChildren(), ResourceStrings.TextApplyToChildrenYes())
                                Else
                                    TitleListRow(ResourceStrings.LabelApplyToChildren(), ResourceStrings.TextApplyToChildrenNo())
                                End If
                            End If
                        End If
                    End If
                    If Not objDat.PrimaryAccessSettings() Is Nothing Then
                        objPrimaryAccess = objDat.PrimaryAccessSettings()
                        If objPrimaryAccess.Filter().Items().Count > 0 Then
                            CreateNewBlankLine()
                            XRowList(ResourceStrings.SectionPrimaryAccess())
                            XBlankLine()
                            If objPrimaryAccess.IsEnabled() Then
                                TitleListRow(ResourceStrings.LabelOption(), ResourceStrings.TextEnabled())
                                primaryAccounts = New StringBuilder
                                For Each accountName As String In objPrimaryAccess.Filter().Items()
                                    primaryAccounts.AppendFormat(ResourceStrings.FormatAccountItem(), HtmlText(accountName))
                                Next
                                TitleListRow(ResourceStrings.LabelPrimaryAccounts(), primaryAccounts.ToString())
                                If objDat.PrimaryAccessSettings().ApplyToChildren() Then
                                    TitleListRow(ResourceStrings.LabelApplyToChildren(), ResourceStrings.TextApplyToChildrenYes())
                                Else
                                    TitleListRow(ResourceStrings.LabelApplyToChildren(), ResourceStrings.TextApplyToChildrenNo())
                                End If
                            End If
                        End If
                    End If
                Else
                    CreateNewBlankLine()
                    XRowList(ResourceStrings.SectionAccessRestrictions())
                    XBlankLine()
                    TitleListRow(ResourceStrings.LabelOption(), ResourceStrings.TextDisabled())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogAccessSection(), ex.Message)
            Finally
                HrFullRow()
                EmptyLine()
            End Try
        End Sub

        Private Sub PostMigrationSection(ByVal objDat As TaskSettings2)
            Try
                ' Skipped for metadata update and metadata export tasks, and when the move option
                ' is None. Both type tests are evaluated with And, and AndAlso reads the move
                ' option only when neither type matches. The Finally writes a rule and blank line
                ' even when the section is skipped, so every task gets that spacing.
                If Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataUpdate()) And Not (DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataExport()) AndAlso objDat.MoveSettings().MoveOption() <> MoveSettings.MoveOptions.None Then
                    CreateNewBlankLine()
                    XRowList(ResourceStrings.SectionPostMigration())
                    XBlankLine()
                    ' A move option other than Rename, Move or Delete writes no after-migration
                    ' row. The destination, preserve-permissions and overwrite rows still follow.
                    If objDat.MoveSettings().MoveOption() = MoveSettings.MoveOptions.Rename Then
                        TitleListRow(ResourceStrings.LabelAfterMigration(), ResourceStrings.TextRenameSourceFiles())
                    ElseIf objDat.MoveSettings().MoveOption() = MoveSettings.MoveOptions.Move Then
                        TitleListRow(ResourceStrings.LabelAfterMigration(), ResourceStrings.TextMoveSourceFiles())
                    ElseIf objDat.MoveSettings().MoveOption() = MoveSettings.MoveOptions.Delete Then
                        TitleListRow(ResourceStrings.LabelAfterMigration(), ResourceStrings.TextDeleteSourceFiles())
                    End If
                    ' MoveDestination is converted with ToString before encoding, so a null
                    ' destination throws here. The section's Catch then logs it.
                    TitleListRow(ResourceStrings.LabelMoveDestination(), HtmlText(objDat.MoveSettings().MoveDestination().ToString()))
                    If objDat.MoveSettings().PreservePermissions() Then
                        TitleListRow(ResourceStrings.LabelMovePreservePermissions(), ResourceStrings.TextYes())
                    Else
                        TitleListRow(ResourceStrings.LabelMovePreservePermissions(), ResourceStrings.TextNo())
                    End If
                    If objDat.MoveSettings().OverwriteExisting() Then
                        TitleListRow(ResourceStrings.LabelOverwriteAtDestination(), ResourceStrings.TextYes())
                    Else
                        TitleListRow(ResourceStrings.LabelOverwriteAtDestination(), ResourceStrings.TextNo())
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogPostMigrationSection(), ex.Message)
            Finally
                HrFullRow()
                EmptyLine()
            End Try
        End Sub

        ''' <summary>
        ''' Uses the metadata update options heading. A status row is written only for Published or
        ''' Draft, so any other option leaves just the check-in comment row.
        ''' </summary>
        Private Sub DocumentStatusSection(ByVal objDat As TaskSettings2)
            Dim checkInComment As String = String.Empty
            Try
                CreateNewBlankLine()
                XRowList(ResourceStrings.SectionMetadataUpdateOptions())
                XBlankLine()
                Select Case objDat.FileSettings().DocumentStatusOption()
                    Case FileSettingsTypes.DocumentStatusOptions.Published
                        TitleListRow(ResourceStrings.LabelDocumentStatus(), ResourceStrings.TextPublished())
                    Case FileSettingsTypes.DocumentStatusOptions.Draft
                        TitleListRow(ResourceStrings.LabelDocumentStatus(), ResourceStrings.TextDraft())
                End Select
                ' The check-in comment is encoded first, and then the two replacements run on the
                ' encoded text in order. The find strings must therefore match the encoded form,
                ' and the second replacement works on the output of the first. An empty or null
                ' comment shows the no-comment text instead.
                checkInComment = objDat.FileSettings().CheckInComment()
                If Not String.IsNullOrEmpty(checkInComment) Then
                    checkInComment = HtmlText(checkInComment)
                    checkInComment = checkInComment.Replace(ResourceStrings.CommentTextFind1(), ResourceStrings.CommentTextReplace1())
                    checkInComment = checkInComment.Replace(ResourceStrings.CommentTextFind2(), ResourceStrings.CommentTextReplace2())
                    TitleListRow(ResourceStrings.LabelCheckInComment(), checkInComment)
                Else
                    TitleListRow(ResourceStrings.LabelCheckInComment(), ResourceStrings.TextNoComment())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogDocumentStatusSection(), ex.Message)
            Finally
                HrFullRow()
                EmptyLine()
            End Try
        End Sub

        Private Sub SourceFilterSection(ByVal objDat As TaskSettings2)
            ' Filter section for the two SharePoint copy types. The spacer and filter header
            ' markup come first, then the folder and file filter rows with "none" for unset
            ' values, then the change-filter rows. Those rows use the same precedence and
            ' period-name indexing as the source folder section.
            If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointCopy() Or DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointServerCopy() Then
                Try
                    CreateNewBlankLine()
                    XRowList(ResourceStrings.SectionSourceFilters())
                    XBlankLine()
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlSpacerStart())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlFilterHeader())
                    _strhtmlbldr.AppendLine(ResourceStrings.HtmlSpacerEnd())
                    If objDat.FolderSettings().FilterText() <> String.Empty Then
                        TitleListRow(ResourceStrings.LabelFolderFilter(), HtmlText(objDat.FolderSettings().FilterText()))
                    Else
                        TitleListRow(ResourceStrings.LabelFolderFilter(), ResourceStrings.TextNone())
                    End If
                    If objDat.FileSettings().FilterText() <> String.Empty Then
                        TitleListRow(ResourceStrings.LabelFileFilter(), HtmlText(objDat.FileSettings().FilterText()))
                    Else
                        TitleListRow(ResourceStrings.LabelFileFilter(), ResourceStrings.TextNone())
                    End If
                    If objDat.ChangeFilter().IsEnabled() Then
                        TitleListRow(ResourceStrings.LabelChangedFilesOnly(), ResourceStrings.TextYes())
                        If objDat.ChangeFilter().SinceLastRun() Then
                            TitleListRow(ResourceStrings.LabelChangedSince(), ResourceStrings.TextSinceLastRun())
                        ElseIf objDat.ChangeFilter().SinceLastSuccessfulRun() Then
                            TitleListRow(ResourceStrings.LabelChangedSince(), ResourceStrings.TextSinceLastSuccessfulRun())
                        ElseIf objDat.ChangeFilter().UsesPeriod() Then
                            Dim periodNames As New List(Of String)(New String() {ResourceStrings.PeriodName0(), ResourceStrings.PeriodName1(), ResourceStrings.PeriodName2(), ResourceStrings.PeriodName3(), ResourceStrings.PeriodName4(), ResourceStrings.PeriodName5(), ResourceStrings.PeriodName6(), ResourceStrings.PeriodName7()})
                            If objDat.ChangeFilter().ChangedType() = ChangeFilterTypes.ChangedTypes.Custom Then
                                TitleListRow(ResourceStrings.LabelChangedSince(), String.Concat(ResourceStrings.TextCustomPrefix(), HtmlText(CStr(objDat.ChangeFilter().CustomValue())), ResourceStrings.TextCustomSuffix()))
                            Else
                                TitleListRow(ResourceStrings.LabelChangedSince(), String.Concat(ResourceStrings.TextPeriodPrefix(), periodNames(CInt(objDat.ChangeFilter().ChangedType()))))
                            End If
                        End If
                    Else
                        TitleListRow(ResourceStrings.LabelChangedFilesOnly(), ResourceStrings.TextNo())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogSummarySection(), ex.Message)
                Finally
                    HrFullRow()
                    EmptyLine()
                End Try
            End If
        End Sub

        Private Sub NotesSection(ByVal objDat As TaskSettings2)
            ' Written only for the SharePoint copy, file share import and metadata update types,
            ' and only when the notes are not empty. Because the Try is inside both Ifs, the rule
            ' and spacing are added only when notes were written. The notes are encoded, and the
            ' spacer and notes header markup follow the row.
            If DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeSharePointCopy() OrElse DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeFileShareImport() OrElse DirectCast(objDat, ITaskSettings).TaskType() = ResourceStrings.TaskTypeMetadataUpdate() Then
                If Not String.IsNullOrEmpty(DirectCast(objDat, ITaskSettings).TaskNotes()) Then
                    Try
                        CreateNewBlankLine()
                        XRowList(ResourceStrings.SectionNotes())
                        XBlankLine()
                        TitleListRow(ResourceStrings.LabelNotes(), HtmlText(DirectCast(objDat, ITaskSettings).TaskNotes()))
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlSpacerStart())
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlNotesHeader())
                        _strhtmlbldr.AppendLine(ResourceStrings.HtmlSpacerEnd())
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogModuleReportSections(), ResourceStrings.LogSummarySection(), ex.Message)
                    Finally
                        HrFullRow()
                        EmptyLine()
                    End Try
                End If
            End If
        End Sub
    End Class
End Namespace
