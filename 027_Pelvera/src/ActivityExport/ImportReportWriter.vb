' Builds an HTML report of an import task's settings and shows it in a WebBrowser control. Load
' runs four steps on one shared StringBuilder: InitializeSummary creates it, CreateHeader writes
' the page head, BuildAllSettings builds a ContentSource from the stored path and URLs and calls
' the section writers in a fixed order, and CompleteSummary closes the page, hands it to the
' browser and releases the builder. Each section writer decides from the task type or its settings
' whether to write anything, and pairs its open and close helpers. Most failures are logged inside
' their own section, so later sections still render.
Imports System.Globalization
Imports System.Text
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.DocKIT.Controls
Imports ImportModel
Imports AppEnvironmentHost
Imports TaskWizard

Namespace ActivityExport
    ''' <summary>
    ''' Builds the task summary as one HTML string and assigns it to the browser. Sections are
    ''' written in the order set by BuildAllSettings. Each section writer opens its markup, adds
    ''' rows, closes it, and logs its own failures, so one unreadable setting does not stop the
    ''' rest.
    ''' </summary>
    Public Class ImportReportWriter
        Inherits ReportBase

#Region "Private Variables"

        ''' <summary>
        ''' Passed unchanged, with _url and _siteUrl, to the ContentSource constructor on every
        ''' load.
        ''' </summary>
        Private _filePath As String
        ''' <summary>
        ''' Second argument to the ContentSource constructor in BuildAllSettings; nothing else in
        ''' the class reads it.
        ''' </summary>
        Private _url As String
        ''' <summary>
        ''' May be Nothing; the summary is then built and discarded.
        ''' </summary>
        Private _webBrowser As WebBrowser
        ''' <summary>
        ''' Third argument to the ContentSource constructor, after the file path and _url.
        ''' </summary>
        Private _siteUrl As String
        ''' <summary>
        ''' Backing field for CancelLoad; it holds False until a caller sets it.
        ''' </summary>
        Private _cancelLoad As Boolean
        ''' <summary>
        ''' Overwritten by BuildAllSettings on every load; empty when the account cannot be
        ''' described.
        ''' </summary>
        Private _taskAccountName As String
        ''' <summary>
        ''' Non-null only while Load runs; CompleteSummary releases it.
        ''' </summary>
        Private _buildSummary As StringBuilder

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Only stores the arguments; the settings are read when Load is called.
        ''' </summary>
        Public Sub New(ByVal filePath As String, ByVal url As String, ByVal webBrowser As WebBrowser, ByVal siteUrl As String)
            ' No argument is checked here. A bad path or URL shows up only when BuildAllSettings
            ' constructs the ContentSource, where the exception text is written into the page body
            ' and logged.
            _filePath = filePath
            _url = url
            ' WebBrowser is a reference type, so the writer keeps a reference to the caller's
            ' control, and each Load replaces that control's document.
            _webBrowser = webBrowser
            _siteUrl = siteUrl
        End Sub

#End Region

        ''' <summary>
        ''' Builds the whole page in three steps: header, all setting sections, footer. Each call
        ''' starts from a new builder, so Load can be repeated on the same writer.
        ''' </summary>
        Public Sub Load()
            ' InitializeSummary fails only if the StringBuilder cannot be created. In that case
            ' nothing is rendered and the browser keeps its previous document.
            If InitializeSummary() Then
                ' The three calls append to the same builder in page order. CreateHeader and
                ' CompleteSummary have no handler of their own, so an exception from either
                ' reaches Load's caller. BuildAllSettings catches its own failures, so
                ' CompleteSummary runs after it returns.
                CreateHeader()
                BuildAllSettings()
                CompleteSummary()
            End If
        End Sub

        ''' <summary>
        ''' Plain read and write of _cancelLoad with no side effects.
        ''' </summary>
        Public Property CancelLoad() As Boolean
            Get
                Return _cancelLoad
            End Get
            Set(ByVal value As Boolean)
                _cancelLoad = value
            End Set
        End Property

        ''' <summary>
        ''' Load replaces this value, so anything set from outside is lost once Load runs.
        ''' </summary>
        Public Property TaskAccountName() As String
            Get
                Return _taskAccountName
            End Get
            Set(ByVal value As String)
                _taskAccountName = value
            End Set
        End Property

#Region "Create Header of the HTML Stringbuilder Object"

        ''' <summary>
        ''' Returns False and logs when the builder cannot be created; Load then writes nothing.
        ''' </summary>
        Private Function InitializeSummary() As Boolean
            ' The flag becomes True only after the constructor returns, so a failed construction
            ' reports False to Load.
            Dim initialized As Boolean = False
            Try
                ' A fresh builder on every call. The builder from the previous Load was already
                ' set to Nothing by CompleteSummary, so no text carries over between loads.
                _buildSummary = New StringBuilder()
                initialized = True
            Catch ex As Exception
                ' Only the exception message is logged. The caller sees just the False result and
                ' skips the rest of Load.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSummary(), UiText.LogInitializeSummary(), ex.Message)
            End Try
            Return initialized
        End Function

        ''' <summary>
        ''' The header lines are written in fixed order and open the page that SummaryEnd closes in
        ''' CompleteSummary.
        ''' </summary>
        Private Sub CreateHeader()
            ' The fourteen head pieces are each appended as a separate line. All of their text
            ' comes from UiText, so changes to the page head belong there and not here.
            _buildSummary.AppendLine(UiText.HeaderLine1())
            _buildSummary.AppendLine(UiText.HeaderLine2())
            _buildSummary.AppendLine(UiText.HeaderLine3())
            _buildSummary.AppendLine(UiText.HeaderLine4())
            _buildSummary.AppendLine(UiText.HeaderLine5())
            _buildSummary.AppendLine(UiText.HeaderLine6())
            _buildSummary.AppendLine(UiText.HeaderLine7())
            _buildSummary.AppendLine(UiText.HeaderLine8())
            _buildSummary.AppendLine(UiText.HeaderLine9())
            _buildSummary.AppendLine(UiText.HeaderLine10())
            _buildSummary.AppendLine(UiText.HeaderLine11())
            _buildSummary.AppendLine(UiText.HeaderLine12())
            _buildSummary.AppendLine(UiText.HeaderLine13())
            _buildSummary.AppendLine(UiText.HeaderLine14())
        End Sub

#End Region

#Region "Sub Methods for Appending General Settings Summary"

        Private Sub BuildAllSettings()
            Dim source As ContentSource = Nothing
            Try
                ' Appended outside the inner Try, so the error text from a failed ContentSource
                ' build still lands after the body start markup.
                _buildSummary.AppendLine(UiText.SummaryBodyStart())
                Try
                    ' This is cleared before the source is built, so a failed build leaves an
                    ' empty name rather than one from an earlier load.
                    _taskAccountName = String.Empty
                    ' If the ContentSource constructor throws, source stays Nothing and the error
                    ' text is written into the page. Every section below is then skipped, while
                    ' the body start and end still bracket the page.
                    source = New ContentSource(_filePath, _url, _siteUrl)
                    ' GetAccountDescription catches its own exceptions and returns an empty
                    ' string, so an account read cannot send control to the Catch below. Only the
                    ' constructor above can.
                    _taskAccountName = GetAccountDescription(source)
                Catch ex As Exception
                    ' The inner and outer handlers log under the same source and message labels.
                    ' The log alone does not show whether the failure came from building the
                    ' source or from a section.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSummary(), UiText.LogBuildSummary(), ex.Message)
                    ' The raw exception message sits between the error prefix and suffix. The user
                    ' sees why no settings sections follow.
                    _buildSummary.AppendLine(UiText.ErrorPrefix() & ex.Message & UiText.ErrorSuffix())
                End Try
                ' The order of these calls is the order in which sections appear in the report.
                ' Each method decides from the task type or its settings whether it writes
                ' anything.
                If source IsNot Nothing Then
                    ' AppendRunOptions matches the task type by prefix, while most later writers
                    ' compare for equality. A task type can therefore get run options without
                    ' matching any other type check.
                    AppendRunOptions(source)
                    AppendSiteAccountSettings(source)
                    AppendSourceFileSettings(source)
                    AppendTaskAccountSettings(source)
                    AppendSiteNotes(source)
                    AppendMetadataSourceSettings(source)
                    ' AppendMappingFilesSummary, AppendNtfsPermissionSettings and
                    ' AppendExistingFileSettings have no task-type or settings guard around
                    ' opening their section. They contribute a section for every task type that
                    ' gets this far.
                    AppendMappingFilesSummary(source)
                    AppendColumnMappingDetails(source)
                    ' Each of the three permission mapping writers reads its own mapping file by
                    ' name. A task that names all three mappings causes three separate reads.
                    AppendDomainMapping(source)
                    AppendUserMapping(source)
                    AppendPermissionLevelMapping(source)
                    AppendNtfsPermissionSettings(source)
                    AppendTargetSettings(source)
                    AppendExistingFileSettings(source)
                    AppendAccessSettings(source)
                    AppendMoveSettings(source)
                End If
                ' This line is reached only when no section lets an exception escape. A cast or
                ' read that fails outside a section's own Try lands in the outer Catch and skips
                ' this line. CompleteSummary still runs afterwards.
                _buildSummary.AppendLine(UiText.SummaryBodyEnd())
            Catch ex As Exception
                ' Exceptions arrive here only when they escape a section's own handler. Examples
                ' are a failed DirectCast to ConfigurationSource, the path read at the start of
                ' AppendSourceFileSettings, or a mapping read placed outside a Try. The sections
                ' after the failing one are not written.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSummary(), UiText.LogBuildSummary(), ex.Message)
            Finally
                ' Runs on every exit path and clears only the local reference. Nothing else is
                ' done to release the source.
                source = Nothing
            End Try
        End Sub

#End Region

#Region "Create Footer of the HTML Stringbuilder Object"

        Private Sub CompleteSummary()
            ' SummaryEnd closes the outer page opened by CreateHeader. It is appended whether or
            ' not BuildAllSettings reached SummaryBodyEnd.
            _buildSummary.AppendLine(UiText.SummaryEnd())
            ' With no browser the built text is discarded; the builder is cleared either way.
            If _webBrowser IsNot Nothing Then
                ' Assigning DocumentText makes the WebBrowser load the string as a new document,
                ' which replaces what the control showed before.
                _webBrowser.DocumentText = _buildSummary.ToString()
            End If
            ' The builder is emptied and released after each render. Any Append after this point
            ' would fail until InitializeSummary creates a new one.
            _buildSummary.Remove(0, _buildSummary.Length)
            _buildSummary = Nothing
        End Sub

#End Region

#Region "Common methods for appending all the elements of the Task Summary"

        ''' <summary>
        ''' Every CreateSubHead must be matched by CloseSubHead, and every CreateSubDetails or
        ''' CreateGridDetails by CloseSubDetails. The section writers do this in Finally blocks so
        ''' the markup stays nested when a row fails.
        ''' </summary>
        Private Sub CreateSubHead()
            ' Opens the outer block of one section. Each call is balanced by CloseSubHead in the
            ' same writer, usually in a Finally.
            _buildSummary.AppendLine(UiText.SectionStart())
        End Sub

        Private Sub CloseSubHead()
            _buildSummary.AppendLine(UiText.SectionEnd())
        End Sub

        Private Sub AppendSubTitle(ByVal text As String)
            ' The title text is inserted as given. Callers that prefix a mapping name get that
            ' combined string in the page exactly as stored in the task.
            _buildSummary.AppendLine(UiText.TitleStart())
            _buildSummary.AppendLine(UiText.TitleTextStart() & text & UiText.TitleTextEnd())
            _buildSummary.AppendLine(UiText.TitleEnd())
        End Sub

        Private Sub CreateSubDetails()
            ' Opens the key/value block used by AppendSubPoint rows.
            _buildSummary.AppendLine(UiText.DetailsStart())
        End Sub

        Private Sub CreateGridDetails()
            ' Opens the block used by the multi-column mapping grids. It is closed by the same
            ' CloseSubDetails as the key/value block, so both openers must match one closing
            ' markup.
            _buildSummary.AppendLine(UiText.GridStart())
        End Sub

        ''' <summary>
        ''' Writes one two-cell key/value row. The trailing blank line only separates rows in the
        ''' markup text.
        ''' </summary>
        Private Sub AppendSubPoint(ByVal keyText As String, ByVal valueText As String)
            ' The key goes into a key cell and the value into a plain cell. Subheadings and
            ' separators pass an empty value, which still writes an empty value cell.
            _buildSummary.AppendLine(UiText.RowStart())
            _buildSummary.AppendLine(UiText.KeyCellStart() & keyText & UiText.KeyCellEnd())
            _buildSummary.AppendLine(UiText.CellStart() & valueText & UiText.CellEnd())
            _buildSummary.AppendLine(UiText.RowEnd())
            _buildSummary.AppendLine("")
        End Sub

        ''' <summary>
        ''' The second and third cells are dropped when null or empty, so a row can have two, three
        ''' or four cells. Permission mapping rows pass "" for both to get exactly two cells under
        ''' their two-column headers. A mapped column whose type or source is empty gets a shorter
        ''' row under the four-column header.
        ''' </summary>
        Private Sub AppendGridRow(ByVal firstValue As String, ByVal secondValue As String, ByVal thirdValue As String, ByVal fourthValue As String)
            ' Example: AppendGridRow("A", "", "", "B") writes two cells, A and B.
            ' AppendGridRow("A", "x", "", "B") writes three cells, A, x and B. Only the middle two
            ' arguments can be dropped.
            _buildSummary.AppendLine(UiText.RowStart())
            _buildSummary.AppendLine(UiText.CellStart() & firstValue & UiText.CellEnd())
            If Not String.IsNullOrEmpty(secondValue) Then
                _buildSummary.AppendLine(UiText.CellStart() & secondValue & UiText.CellEnd())
            End If
            If Not String.IsNullOrEmpty(thirdValue) Then
                _buildSummary.AppendLine(UiText.CellStart() & thirdValue & UiText.CellEnd())
            End If
            ' The first and fourth cells are written even when Nothing or empty. In Visual Basic,
            ' concatenating Nothing gives an empty string, so every grid row has at least two
            ' cells.
            _buildSummary.AppendLine(UiText.CellStart() & fourthValue & UiText.CellEnd())
            _buildSummary.AppendLine(UiText.RowEnd())
            _buildSummary.AppendLine("")
        End Sub

        ''' <summary>
        ''' Both cells are always written, even when empty, unlike AppendGridRow.
        ''' </summary>
        Private Sub AppendGridPoint(ByVal firstValue As String, ByVal secondValue As String)
            _buildSummary.AppendLine(UiText.RowStart())
            _buildSummary.AppendLine(UiText.CellStart() & firstValue & UiText.CellEnd())
            _buildSummary.AppendLine(UiText.CellStart() & secondValue & UiText.CellEnd())
            _buildSummary.AppendLine(UiText.RowEnd())
            _buildSummary.AppendLine("")
        End Sub

        Private Sub CloseSubDetails()
            ' Closes either kind of details block, so callers track only whether a block is open,
            ' not which kind.
            _buildSummary.AppendLine(UiText.DetailsEnd())
        End Sub

#End Region

#Region "Account and Scheduling"

        ''' <summary>
        ''' Only the prefix differs for an alternate account. Any failure is logged and yields an
        ''' empty string rather than a partial description.
        ''' </summary>
        Private Function GetAccountDescription(ByVal source As ContentSource) As String
            ' Built with one concatenation per branch. Example: with the alternate flag set and
            ' user name U, the result is the alternate prefix, then U, then AccountSuffix.
            ' Otherwise it is the plain prefix, then U, then the same suffix.
            Dim description As String = String.Empty
            Try
                ' Account() is called twice on the chosen path. A throw from either call, or from
                ' UserName(), skips to the Catch before description is assigned.
                If source.Account().UseAlternateAccount() Then
                    description = description & UiText.AccountAlternatePrefix() & source.Account().UserName() & UiText.AccountSuffix()
                Else
                    description = description & UiText.AccountPrefix() & source.Account().UserName() & UiText.AccountSuffix()
                End If
            Catch ex As Exception
                ' Resetting here guarantees that a failure returns an empty string and never a
                ' half-built one.
                description = String.Empty
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogAccountDescription(), ex.Message)
            End Try
            Return description
        End Function

        Private Sub AppendRunOptions(ByVal source As ContentSource)
            ' Run options match the task type by prefix, while the other sections compare for
            ' equality. Any task type that starts with the run prefix gets this section. The cast
            ' sits outside the Try, so an invalid cast propagates to BuildAllSettings and skips
            ' all later sections.
            If DirectCast(source, ConfigurationSource).TaskType().StartsWith(UiText.RunTaskTypePrefix()) Then
                ' The section is opened before the Try, and the closers come after it. A failing
                ' row is logged and the section is still closed, but a failure in the opening
                ' calls propagates.
                CreateSubHead()
                AppendSubTitle(UiText.RunOptionsTitle())
                CreateSubDetails()
                Try
                    ' IIf evaluates both of its result arguments before choosing, so both the yes
                    ' and no texts are fetched on every call. CStr turns IIf's Object result back
                    ' into a String.
                    AppendSubPoint(UiText.StatusLabel(), CStr(IIf(source.RunSettings().ContinueOnError(), UiText.ContinueOnErrorYes(), UiText.ContinueOnErrorNo())))
                    ' Both rows share one Try. If the continue-on-error read throws, the
                    ' validate-only row is skipped as well, and only a log entry records the
                    ' failure.
                    AppendSubPoint(UiText.ValidateOnlyLabel(), CStr(IIf(source.RunSettings().ValidateOnly(), UiText.ValidateOnlyYes(), UiText.ValidateOnlyNo())))
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogRunOptions(), ex.Message)
                End Try
                ' These closers run after the Try completes or after the Catch logs, so the
                ' section stays balanced whenever a row fails.
                CloseSubDetails()
                CloseSubHead()
            End If
        End Sub

        Private Sub AppendSiteAccountSettings(ByVal source As ContentSource)
            If DirectCast(source, ConfigurationSource).TaskType() = UiText.SiteTaskType() Then
                CreateSubHead()
                AppendSubTitle(UiText.SiteAccountTitle())
                CreateSubDetails()
                Try
                    ' The site URL row comes first. If a later account read throws, this row stays
                    ' in the page and only the account row is missing.
                    AppendSubPoint(UiText.SiteUrlLabel(), source.Account().SiteUrl())
                    ' Scheduled and interactive runs share a precedence: an online provider first,
                    ' then an alternate account, then the fallbacks. Only the scheduled branch
                    ' consults the schedule's user name.
                    If DirectCast(source, ConfigurationSource).ScheduleSettings().EnableSchedule Then
                        ' Example: a scheduled task on the online provider shows the cloud account
                        ' text even when UseAlternateAccount is also true, because the provider
                        ' test comes first.
                        If source.Account().Provider() = StsProvider.SharePointOnline Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.CloudAccountText())
                        ElseIf source.Account().UseAlternateAccount() Then
                            ' The user name passes through StringFormat.Quotes before the
                            ' alternate prefix and suffix are added. The scheduled and unscheduled
                            ' branches build this row the same way.
                            AppendSubPoint(UiText.AccountLabel(), UiText.AlternateAccountPrefix() & StringFormat.Quotes(source.Account().UserName()) & UiText.AlternateAccountSuffix())
                        ElseIf String.IsNullOrEmpty(DirectCast(source, ConfigurationSource).ScheduleSettings().UserName) Then
                            ' An empty or Nothing schedule user name selects the generic schedule
                            ' account text. Only a non-empty name is shown, through the branch
                            ' below.
                            AppendSubPoint(UiText.AccountLabel(), UiText.ScheduleAccountText())
                        Else
                            ' Unlike the alternate account row, the schedule user name is inserted
                            ' without StringFormat.Quotes.
                            AppendSubPoint(UiText.AccountLabel(), UiText.ScheduleUserPrefix() & DirectCast(source, ConfigurationSource).ScheduleSettings().UserName & UiText.ScheduleUserSuffix())
                        End If
                    Else
                        ' Without a schedule, every case except an alternate account reports the
                        ' current user.
                        If source.Account().Provider() = StsProvider.SharePointOnline Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.CurrentUserText())
                        ElseIf source.Account().UseAlternateAccount() Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.AlternateAccountPrefix() & StringFormat.Quotes(source.Account().UserName()) & UiText.AlternateAccountSuffix())
                        ElseIf source.Account().UseDefaultCredentials() Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.CurrentUserText())
                        Else
                            AppendSubPoint(UiText.AccountLabel(), UiText.CurrentUserText())
                        End If
                    End If
                Catch ex As Exception
                    ' Only the account rows are lost on failure. The site URL row already written
                    ' stays, and the closers below still run.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogSiteAccount(), ex.Message)
                End Try
                CloseSubDetails()
                CloseSubHead()
            End If
        End Sub

        Private Sub AppendTaskAccountSettings(ByVal source As ContentSource)
            ' Applies to file and list tasks only; site tasks get their account row from
            ' AppendSiteAccountSettings.
            If DirectCast(source, ConfigurationSource).TaskType() = UiText.FileTaskType() Or DirectCast(source, ConfigurationSource).TaskType() = UiText.ListTaskType() Then
                CreateSubHead()
                AppendSubTitle(UiText.TaskAccountTitle())
                CreateSubDetails()
                Try
                    ' The same precedence as the site account section: online provider, alternate
                    ' account, then the schedule user or the current user.
                    If DirectCast(source, ConfigurationSource).ScheduleSettings().EnableSchedule Then
                        ' Example: a scheduled file task with no alternate account and an empty
                        ' schedule user name falls to the generic schedule account text.
                        If source.Account().Provider() = StsProvider.SharePointOnline Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.CloudAccountText())
                        ElseIf source.Account().UseAlternateAccount() Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.AlternateAccountPrefix() & StringFormat.Quotes(source.Account().UserName()) & UiText.AlternateAccountSuffix())
                        ElseIf String.IsNullOrEmpty(DirectCast(source, ConfigurationSource).ScheduleSettings().UserName) Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.ScheduleAccountText())
                        Else
                            AppendSubPoint(UiText.AccountLabel(), UiText.ScheduleUserPrefix() & DirectCast(source, ConfigurationSource).ScheduleSettings().UserName & UiText.ScheduleUserSuffix())
                        End If
                    Else
                        ' Unscheduled, only an alternate account changes the row. The online
                        ' provider, default credentials and the final Else all write the
                        ' current-user text.
                        If source.Account().Provider() = StsProvider.SharePointOnline Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.CurrentUserText())
                        ElseIf source.Account().UseAlternateAccount() Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.AlternateAccountPrefix() & StringFormat.Quotes(source.Account().UserName()) & UiText.AlternateAccountSuffix())
                        ElseIf source.Account().UseDefaultCredentials() Then
                            AppendSubPoint(UiText.AccountLabel(), UiText.CurrentUserText())
                        Else
                            AppendSubPoint(UiText.AccountLabel(), UiText.CurrentUserText())
                        End If
                    End If
                Catch ex As Exception
                    ' The section opened before the Try is closed by the calls after it, as in the
                    ' site account section.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogTaskAccount(), ex.Message)
                End Try
                CloseSubDetails()
                CloseSubHead()
            End If
        End Sub

#End Region

#Region "Source and Metadata Files"

        Private Sub AppendSourceFileSettings(ByVal source As ContentSource)
            ' The path is read before the task-type check, so SourceFile() is evaluated for every
            ' task type. An exception here reaches BuildAllSettings rather than this method's
            ' Catch.
            Dim sourceFilePath As String = source.SourceFile().FilePath()
            If DirectCast(source, ConfigurationSource).TaskType() = UiText.FileTaskType() Then
                Try
                    ' Here the opening calls sit inside the Try, so the Finally below pairs with
                    ' them whatever fails after the path was read.
                    CreateSubHead()
                    AppendSubTitle(UiText.SourceFileTitle())
                    CreateSubDetails()
                    ' The path row is written by hand rather than with AppendSubPoint because its
                    ' label and value cells use their own markup from UiText.
                    _buildSummary.AppendLine(UiText.RowStart())
                    _buildSummary.AppendLine(UiText.SourceFileLabelCell())
                    ' The source path is inserted into the cell exactly as stored.
                    _buildSummary.AppendLine(UiText.SourceFileValueStart() & sourceFilePath & UiText.ValueCellEnd())
                    _buildSummary.AppendLine(UiText.RowEnd())
                    _buildSummary.AppendLine("")
                    ' The extension test ignores case and uses the invariant culture, so
                    ' upper-case extensions also get the sheet name row.
                    If sourceFilePath.EndsWith(UiText.ExcelExtension(), True, CultureInfo.InvariantCulture) OrElse sourceFilePath.EndsWith(UiText.ExcelOpenXmlExtension(), True, CultureInfo.InvariantCulture) Then
                        ' The sheet name is read only when the path names a workbook, so
                        ' SheetName() is never called for other file types.
                        AppendSubPoint(UiText.SheetNameLabel(), source.SourceFile().SheetName())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogSourceFile(), ex.Message)
                Finally
                    ' These close calls sit in Finally so the section stays balanced even when a
                    ' row throws.
                    CloseSubDetails()
                    CloseSubHead()
                End Try
            End If
        End Sub

        Private Sub AppendMetadataSourceSettings(ByVal source As ContentSource)
            ' The mapping file is read by name before the section opens and outside the Try. A
            ' failed read leaves this method and ends the remaining sections in BuildAllSettings.
            Dim settings As MappingSettings = MappingSettings.Read(source.ColumnMapping().MappingName())
            ' With no metadata file, the placeholder text takes the path's place, both in the
            ' value cell and in the extension test below.
            Dim metadataFile As String = CStr(IIf(String.IsNullOrEmpty(source.ColumnMapping().MetadataFilePath()), UiText.NoneText(), source.ColumnMapping().MetadataFilePath()))
            ' No task-type or settings guard applies, so this section opens for every task type
            ' once the reads above succeed.
            CreateSubHead()
            AppendSubTitle(UiText.MetadataSourceTitle())
            CreateSubDetails()
            Try
                _buildSummary.AppendLine(UiText.RowStart())
                _buildSummary.AppendLine(UiText.MetadataFileLabelCell())
                ' The raw path is tested again rather than metadataFile, because after the
                ' substitution above metadataFile is never empty. This test picks the missing-file
                ' markup for the placeholder.
                If String.IsNullOrEmpty(source.ColumnMapping().MetadataFilePath()) Then
                    _buildSummary.AppendLine(UiText.MetadataFileMissingStart() & metadataFile & UiText.ValueCellEnd())
                Else
                    _buildSummary.AppendLine(UiText.MetadataFileValueStart() & metadataFile & UiText.ValueCellEnd())
                End If
                _buildSummary.AppendLine(UiText.RowEnd())
                _buildSummary.AppendLine("")
                ' When no file is set, the placeholder text is tested here instead of a path.
                If metadataFile.EndsWith(UiText.ExcelExtension(), True, CultureInfo.InvariantCulture) OrElse metadataFile.EndsWith(UiText.ExcelOpenXmlExtension(), True, CultureInfo.InvariantCulture) Then
                    ' The sheet name comes from the column mapping, not from SourceFile, so it
                    ' describes the metadata workbook rather than the import source file.
                    AppendSubPoint(UiText.SheetNameLabel(), source.ColumnMapping().SheetName())
                End If
                ' In Visual Basic a Nothing string compares equal to "", so both null and empty
                ' column names skip this row.
                If source.ColumnMapping().KeyColumn() <> "" Then
                    ' Key and name column rows are independent. A mapping with only a name column
                    ' writes just the name column row.
                    AppendSubPoint(UiText.KeyColumnLabel(), source.ColumnMapping().KeyColumn())
                End If
                If source.ColumnMapping().NameColumn() <> "" Then
                    AppendSubPoint(UiText.NameColumnLabel(), source.ColumnMapping().NameColumn())
                End If
                ' Any fill-in type other than Append or Prepend is reported as replace.
                If source.ColumnMapping().FillInAppendType() = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.Append Then
                    ' FillInAppendType() is read up to twice, once per comparison.
                    AppendSubPoint(UiText.FillInLabel(), UiText.FillInAppend())
                ElseIf source.ColumnMapping().FillInAppendType() = Pelvera.DocKIT.Importing.Model.FillInFieldAppendType.Prepend Then
                    AppendSubPoint(UiText.FillInLabel(), UiText.FillInPrepend())
                Else
                    AppendSubPoint(UiText.FillInLabel(), UiText.FillInReplace())
                End If
                ' List tasks use a different label for the same subfolder setting.
                If DirectCast(source, ConfigurationSource).TaskType() <> UiText.ListTaskType() Then
                    ' The row reports whether subfolders are included, so a True SkipSubfolders
                    ' shows the no text.
                    If source.FileSettings().SkipSubfolders() Then
                        AppendSubPoint(UiText.SubfoldersLabel(), UiText.NoText())
                    Else
                        AppendSubPoint(UiText.SubfoldersLabel(), UiText.YesText())
                    End If
                Else
                    If source.FileSettings().SkipSubfolders() Then
                        AppendSubPoint(UiText.ListSubfoldersLabel(), UiText.NoText())
                    Else
                        AppendSubPoint(UiText.ListSubfoldersLabel(), UiText.YesText())
                    End If
                End If
            Catch ex As Exception
                ' A failure logs and abandons the remaining rows of this section only. The closers
                ' below still run because they follow the Try.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogMetadataSource(), ex.Message)
            End Try
            CloseSubDetails()
            CloseSubHead()
        End Sub

        Private Sub AppendReservedSettings(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            Try
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogReservedSection(), ex.Message)
            Finally
                If sectionOpened Then
                    CloseSubDetails()
                    CloseSubHead()
                End If
            End Try
        End Sub

#End Region

#Region "Column Mapping"

        Private Sub AppendColumnMappingDetails(ByVal source As ContentSource)
            ' Tracks whether a grid block is open. The Finally uses it to close exactly the block
            ' that is open when the method ends or fails.
            Dim sectionOpened As Boolean = False
            ' The mapping is read before the enabled check and outside the Try. A failed read
            ' therefore propagates to BuildAllSettings even when column mapping is off.
            Dim settings As MappingSettings = MappingSettings.Read(source.ColumnMapping().MappingName())
            ' These three hold comment text after its replacement. Each is assigned only in its
            ' Case Else branch and used on the next line.
            Dim folderComment As String
            Dim fileComment As String
            Dim checkInComment As String
            ' The whole mapping section, with its folder, file and column grids, is written only
            ' when column mapping is enabled.
            If source.ColumnMapping().TargetAction() = Pelvera.DocKIT.Importing.Model.ColumnMappingOptions.Enabled Then
                Try
                    CreateSubHead()
                    ' Two titles follow each other inside the first section: the mapping title
                    ' with the stored mapping name, then the folder properties title that heads
                    ' the grid.
                    AppendSubTitle(UiText.MappingTitlePrefix() & source.ColumnMapping().MappingName())
                    AppendSubTitle(UiText.FolderPropertiesTitle())
                    CreateGridDetails()
                    sectionOpened = True
                    ' The four header cells line up with the four AppendGridRow arguments below:
                    ' property, option, value and alternate value.
                    _buildSummary.AppendLine(UiText.RowStart())
                    _buildSummary.AppendLine(UiText.GridHeader1())
                    _buildSummary.AppendLine(UiText.GridHeader2())
                    _buildSummary.AppendLine(UiText.GridHeader3())
                    _buildSummary.AppendLine(UiText.GridHeader4())
                    _buildSummary.AppendLine(UiText.RowEnd())
                    _buildSummary.AppendLine("")

                    ' Example: with FolderNameOption set to CustomColumn and an empty FolderName,
                    ' the third cell is dropped, so the alternate value moves under the value
                    ' header and the row has three cells.
                    Select Case settings.MetadataSettings.FolderNameOption
                        Case NameOptions.CustomColumn
                            AppendGridRow(UiText.NameProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FolderName, settings.MetadataSettings.AlternateFolderName)
                        Case NameOptions.SpecificValue
                            AppendGridRow(UiText.NameProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FolderName, settings.MetadataSettings.AlternateFolderName)
                        Case NameOptions.Expression
                            AppendGridRow(UiText.NameProperty(), UiText.ExpressionText(), settings.MetadataSettings.FolderName, settings.MetadataSettings.AlternateFolderName)
                        ' Options not listed fall back to the default row. It shows the
                        ' empty-value text but still the alternate value.
                        Case Else
                            AppendGridRow(UiText.NameProperty(), UiText.DefaultText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateFolderName)
                    End Select

                    ' Created dates have no CurrentDate case, so a current-date created option
                    ' falls to Case Else and shows the source-date text.
                    Select Case settings.MetadataSettings.FolderCreatedDateOptions
                        Case SystemDateUpdateOptions.SpecificDate
                            ' SpecificDate and FixedValue show the same stored FolderCreatedDate.
                            ' Only the option label differs, specific-date text versus
                            ' specific-value text.
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.SpecificDateText(), settings.MetadataSettings.FolderCreatedDate, settings.MetadataSettings.AlternateFolderCreatedDate)
                        Case SystemDateUpdateOptions.CustomColumn
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FolderCreatedDate, settings.MetadataSettings.AlternateFolderCreatedDate)
                        Case SystemDateUpdateOptions.FixedValue
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FolderCreatedDate, settings.MetadataSettings.AlternateFolderCreatedDate)
                        Case Else
                            ' The default created date is reported as coming from the source.
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.DefaultText(), UiText.SourceDateText(), settings.MetadataSettings.AlternateFolderCreatedDate)
                    End Select

                    Select Case settings.MetadataSettings.FolderModifiedDateOptions
                        Case SystemDateUpdateOptions.SpecificDate
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.SpecificDateText(), settings.MetadataSettings.FolderModifiedDate, settings.MetadataSettings.AlternateFolderModifiedDate)
                        Case SystemDateUpdateOptions.CustomColumn
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FolderModifiedDate, settings.MetadataSettings.AlternateFolderModifiedDate)
                        Case SystemDateUpdateOptions.FixedValue
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FolderModifiedDate, settings.MetadataSettings.AlternateFolderModifiedDate)
                        Case SystemDateUpdateOptions.CurrentDate
                            ' A current-date option has no stored value, so the empty-value text
                            ' fills the third cell.
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.CurrentValueText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateFolderModifiedDate)
                        Case Else
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.DefaultText(), UiText.SourceDateText(), settings.MetadataSettings.AlternateFolderModifiedDate)
                    End Select

                    ' Created-by has no CurrentUser case, so that option falls to Case Else and
                    ' shows the source-user text.
                    Select Case settings.MetadataSettings.FolderCreatedByOptions
                        Case SystemUserUpdateOptions.SpecificUser
                            AppendGridRow(UiText.CreatedByProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FolderCreatedBy, settings.MetadataSettings.AlternateFolderCreatedBy)
                        Case SystemUserUpdateOptions.CustomColumn
                            AppendGridRow(UiText.CreatedByProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FolderCreatedBy, settings.MetadataSettings.AlternateFolderCreatedBy)
                        Case SystemUserUpdateOptions.MappedUser
                            AppendGridRow(UiText.CreatedByProperty(), UiText.MappedUserText(), settings.MetadataSettings.FolderCreatedBy, settings.MetadataSettings.AlternateFolderCreatedBy)
                        Case Else
                            AppendGridRow(UiText.CreatedByProperty(), UiText.DefaultText(), UiText.SourceUserText(), settings.MetadataSettings.AlternateFolderCreatedBy)
                    End Select

                    ' Modified-by adds CurrentUser, which has no stored value and shows the
                    ' empty-value text.
                    Select Case settings.MetadataSettings.FolderModifiedByOptions
                        Case SystemUserUpdateOptions.SpecificUser
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FolderModifiedBy, settings.MetadataSettings.AlternateFolderModifiedBy)
                        Case SystemUserUpdateOptions.CustomColumn
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FolderModifiedBy, settings.MetadataSettings.AlternateFolderModifiedBy)
                        Case SystemUserUpdateOptions.MappedUser
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.MappedUserText(), settings.MetadataSettings.FolderModifiedBy, settings.MetadataSettings.AlternateFolderModifiedBy)
                        Case SystemUserUpdateOptions.CurrentUser
                            ' A current-user option has no stored value, so the empty-value text
                            ' fills the third cell.
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.CurrentValueText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateFolderModifiedBy)
                        Case Else
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.DefaultText(), UiText.SourceUserText(), settings.MetadataSettings.AlternateFolderModifiedBy)
                    End Select

                    ' There is no Case Else here, so a folder content type option not listed
                    ' writes no row.
                    Select Case settings.MetadataSettings.FolderContentTypeOption
                        Case ContentTypeOptions.Default
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.DefaultText(), UiText.DefaultContentTypeText(), settings.MetadataSettings.AlternateFolderContentType)
                        Case ContentTypeOptions.SpecificContentType
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FolderContentType, settings.MetadataSettings.AlternateFolderContentType)
                        Case ContentTypeOptions.CustomColumn
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FolderContentType, settings.MetadataSettings.AlternateFolderContentType)
                        Case ContentTypeOptions.Expression
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.ExpressionText(), settings.MetadataSettings.FolderContentType, settings.MetadataSettings.AlternateFolderContentType)
                    End Select

                    Select Case settings.MetadataSettings.FolderContentApprovalStatus
                        ' For folders, SameAsFolder is shown the same way as no approval status.
                        Case ContentApprovalStatusOptions.None, ContentApprovalStatusOptions.SameAsFolder
                            ' AlternateFolderContentApprovalStatus is passed as the fourth cell in
                            ' every case, so the alternate value shows whichever status option is
                            ' chosen.
                            AppendGridRow(UiText.ApprovalStatusProperty(), UiText.DefaultText(), UiText.NoApprovalText(), settings.MetadataSettings.AlternateFolderContentApprovalStatus)
                        Case ContentApprovalStatusOptions.UseCustomColumn
                            AppendGridRow(UiText.ApprovalStatusProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FolderContentApprovalStatusColumnName, settings.MetadataSettings.AlternateFolderContentApprovalStatus)
                        Case Else
                            ' Specific statuses are shown by their enum member name with the token
                            ' replaced. Renaming an enum member changes the report text.
                            AppendGridRow(UiText.ApprovalStatusProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FolderContentApprovalStatus.ToString().Replace(UiText.ApprovalStatusToken(), UiText.ApprovalStatusReplacement()), settings.MetadataSettings.AlternateFolderContentApprovalStatus)
                    End Select

                    Select Case settings.MetadataSettings.FolderApproverCommentsOption
                        Case ApproverCommentOptions.None
                            ' None shows the empty-value text. Any option other than None and
                            ' UseCustomColumn is treated as a fixed comment in Case Else.
                            AppendGridRow(UiText.ApproverCommentProperty(), UiText.DefaultText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateFolderContentApprovalStatusComment)
                        Case ApproverCommentOptions.UseCustomColumn
                            AppendGridRow(UiText.ApproverCommentProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FolderContentApprovalStatusComment, settings.MetadataSettings.AlternateFolderContentApprovalStatusComment)
                        Case Else
                            ' A fixed comment passes through one text replacement before display;
                            ' the custom-column branch shows the column name unchanged.
                            folderComment = settings.MetadataSettings.FolderContentApprovalStatusComment.Replace(UiText.CommentSearchText(), UiText.CommentReplaceText())
                            ' String.Replace on a Nothing comment throws. The Catch then ends the
                            ' whole mapping section, and the file and column grids are not
                            ' written.
                            AppendGridRow(UiText.ApproverCommentProperty(), UiText.SpecificValueText(), folderComment, settings.MetadataSettings.AlternateFolderContentApprovalStatusComment)
                    End Select

                    ' The file grid repeats the folder grid's layout and adds SameAsFolder cases,
                    ' which show the inherit-from-folder text.
                    CloseSubDetails()
                    CloseSubHead()
                    CreateSubHead()
                    AppendSubTitle(UiText.FilePropertiesTitle())
                    CreateGridDetails()
                    ' sectionOpened is already True from the folder grid. Setting it again right
                    ' after the new grid opens keeps the Finally's close matched to the file
                    ' block.
                    sectionOpened = True
                    _buildSummary.AppendLine(UiText.RowStart())
                    _buildSummary.AppendLine(UiText.GridHeader1())
                    _buildSummary.AppendLine(UiText.GridHeader2())
                    _buildSummary.AppendLine(UiText.GridHeader3())
                    _buildSummary.AppendLine(UiText.GridHeader4())
                    _buildSummary.AppendLine(UiText.RowEnd())
                    _buildSummary.AppendLine("")

                    ' The file name rows follow the same four cases as the folder name rows; only
                    ' the source fields differ.
                    Select Case settings.MetadataSettings.FileNameOption
                        Case NameOptions.CustomColumn
                            AppendGridRow(UiText.NameProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FileName, settings.MetadataSettings.AlternateFileName)
                        Case NameOptions.SpecificValue
                            AppendGridRow(UiText.NameProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FileName, settings.MetadataSettings.AlternateFileName)
                        Case NameOptions.Expression
                            AppendGridRow(UiText.NameProperty(), UiText.ExpressionText(), settings.MetadataSettings.FileName, settings.MetadataSettings.AlternateFileName)
                        Case Else
                            AppendGridRow(UiText.NameProperty(), UiText.DefaultText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateFileName)
                    End Select

                    Select Case settings.MetadataSettings.FileCreatedDateOptions
                        Case SystemDateUpdateOptions.SpecificDate
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.SpecificDateText(), settings.MetadataSettings.FileCreatedDate, settings.MetadataSettings.AlternateFileCreatedDate)
                        Case SystemDateUpdateOptions.CustomColumn
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FileCreatedDate, settings.MetadataSettings.AlternateFileCreatedDate)
                        Case SystemDateUpdateOptions.FixedValue
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FileCreatedDate, settings.MetadataSettings.AlternateFileCreatedDate)
                        Case SystemDateUpdateOptions.SameAsFolder
                            ' SameAsFolder shows the inherit-from-folder label but still puts the
                            ' file's own stored date in the third cell.
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.InheritFromFolderText(), settings.MetadataSettings.FileCreatedDate, settings.MetadataSettings.AlternateFileCreatedDate)
                        Case Else
                            AppendGridRow(UiText.CreatedDateProperty(), UiText.DefaultText(), UiText.SourceDateText(), settings.MetadataSettings.AlternateFileCreatedDate)
                    End Select

                    Select Case settings.MetadataSettings.FileModifiedDateOptions
                        Case SystemDateUpdateOptions.SpecificDate
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.SpecificDateText(), settings.MetadataSettings.FileModifiedDate, settings.MetadataSettings.AlternateFileModifiedDate)
                        Case SystemDateUpdateOptions.CustomColumn
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FileModifiedDate, settings.MetadataSettings.AlternateFileModifiedDate)
                        Case SystemDateUpdateOptions.FixedValue
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FileModifiedDate, settings.MetadataSettings.AlternateFileModifiedDate)
                        Case SystemDateUpdateOptions.CurrentDate
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.CurrentValueText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateFileModifiedDate)
                        Case SystemDateUpdateOptions.SameAsFolder
                            ' Same rule for modified dates: the inherit label with the file's
                            ' stored modified date value.
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.InheritFromFolderText(), settings.MetadataSettings.FileModifiedDate, settings.MetadataSettings.AlternateFileModifiedDate)
                        Case Else
                            AppendGridRow(UiText.ModifiedDateProperty(), UiText.DefaultText(), UiText.SourceDateText(), settings.MetadataSettings.AlternateFileModifiedDate)
                    End Select

                    Select Case settings.MetadataSettings.FileCreatedByOptions
                        Case SystemUserUpdateOptions.SpecificUser
                            AppendGridRow(UiText.CreatedByProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FileCreatedBy, settings.MetadataSettings.AlternateFileCreatedBy)
                        Case SystemUserUpdateOptions.CustomColumn
                            AppendGridRow(UiText.CreatedByProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FileCreatedBy, settings.MetadataSettings.AlternateFileCreatedBy)
                        Case SystemUserUpdateOptions.MappedUser
                            AppendGridRow(UiText.CreatedByProperty(), UiText.MappedUserText(), settings.MetadataSettings.FileCreatedBy, settings.MetadataSettings.AlternateFileCreatedBy)
                        Case SystemUserUpdateOptions.SameAsFolder
                            ' SameAsFolder for created-by shows the file's own stored user value
                            ' under the inherit label.
                            AppendGridRow(UiText.CreatedByProperty(), UiText.InheritFromFolderText(), settings.MetadataSettings.FileCreatedBy, settings.MetadataSettings.AlternateFileCreatedBy)
                        Case Else
                            AppendGridRow(UiText.CreatedByProperty(), UiText.DefaultText(), UiText.SourceUserText(), settings.MetadataSettings.AlternateFileCreatedBy)
                    End Select

                    Select Case settings.MetadataSettings.FileModifiedByOptions
                        Case SystemUserUpdateOptions.SpecificUser
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FileModifiedBy, settings.MetadataSettings.AlternateFileModifiedBy)
                        Case SystemUserUpdateOptions.CustomColumn
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FileModifiedBy, settings.MetadataSettings.AlternateFileModifiedBy)
                        Case SystemUserUpdateOptions.MappedUser
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.MappedUserText(), settings.MetadataSettings.FileModifiedBy, settings.MetadataSettings.AlternateFileModifiedBy)
                        Case SystemUserUpdateOptions.CurrentUser
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.CurrentValueText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateFileModifiedBy)
                        Case SystemUserUpdateOptions.SameAsFolder
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.InheritFromFolderText(), settings.MetadataSettings.FileModifiedBy, settings.MetadataSettings.AlternateFileModifiedBy)
                        Case Else
                            AppendGridRow(UiText.ModifiedByProperty(), UiText.DefaultText(), UiText.SourceUserText(), settings.MetadataSettings.AlternateFileModifiedBy)
                    End Select

                    ' There is no Case Else, so a file content type option not listed writes no
                    ' row.
                    Select Case settings.MetadataSettings.FileContentTypeOption
                        Case ContentTypeOptions.Default
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.DefaultText(), UiText.DefaultContentTypeText(), settings.MetadataSettings.AlternateFileContentType)
                        Case ContentTypeOptions.SpecificContentType
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FileContentType, settings.MetadataSettings.AlternateFileContentType)
                        Case ContentTypeOptions.CustomColumn
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FileContentType, settings.MetadataSettings.AlternateFileContentType)
                        Case ContentTypeOptions.SameAsFolder
                            ' The file grid adds SameAsFolder here, which the folder content type
                            ' select does not have.
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.InheritFromFolderText(), settings.MetadataSettings.FileContentType, settings.MetadataSettings.AlternateFileContentType)
                        Case ContentTypeOptions.Expression
                            AppendGridRow(UiText.ContentTypeProperty(), UiText.ExpressionText(), settings.MetadataSettings.FileContentType, settings.MetadataSettings.AlternateFileContentType)
                    End Select

                    Select Case settings.MetadataSettings.FileContentApprovalStatus
                        Case ContentApprovalStatusOptions.None
                            ' Unlike the folder grid, None here is a case of its own. SameAsFolder
                            ' follows with the inherit label and the file's status column name.
                            AppendGridRow(UiText.ApprovalStatusProperty(), UiText.DefaultText(), UiText.NoApprovalText(), settings.MetadataSettings.AlternateFileContentApprovalStatus)
                        Case ContentApprovalStatusOptions.UseCustomColumn
                            AppendGridRow(UiText.ApprovalStatusProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FileContentApprovalStatusColumnName, settings.MetadataSettings.AlternateFileContentApprovalStatus)
                        Case ContentApprovalStatusOptions.SameAsFolder
                            AppendGridRow(UiText.ApprovalStatusProperty(), UiText.InheritFromFolderText(), settings.MetadataSettings.FileContentApprovalStatusColumnName, settings.MetadataSettings.AlternateFileContentApprovalStatus)
                        Case Else
                            AppendGridRow(UiText.ApprovalStatusProperty(), UiText.SpecificValueText(), settings.MetadataSettings.FileContentApprovalStatus.ToString().Replace(UiText.ApprovalStatusToken(), UiText.ApprovalStatusReplacement()), settings.MetadataSettings.AlternateFileContentApprovalStatus)
                    End Select

                    Select Case settings.MetadataSettings.FileApproverCommentsOption
                        Case ApproverCommentOptions.None
                            AppendGridRow(UiText.ApproverCommentProperty(), UiText.DefaultText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                        Case ApproverCommentOptions.UseCustomColumn
                            AppendGridRow(UiText.ApproverCommentProperty(), UiText.CustomColumnText(), settings.MetadataSettings.FileContentApprovalStatusComment, settings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                        Case Else
                            ' Same single replacement as the folder comment. A Nothing stored
                            ' comment throws here and ends the section before the column grid.
                            fileComment = settings.MetadataSettings.FileContentApprovalStatusComment.Replace(UiText.CommentSearchText(), UiText.CommentReplaceText())
                            AppendGridRow(UiText.ApproverCommentProperty(), UiText.SpecificValueText(), fileComment, settings.MetadataSettings.AlternateFileContentApprovalStatusComment)
                    End Select

                    ' Check-in comment rows exist only in the file grid. Expression shows the
                    ' stored comment unchanged, while Case Else applies the replacement used for
                    ' approver comments.
                    Select Case settings.MetadataSettings.CheckInCommentOption
                        Case CheckInCommentOptions.None
                            AppendGridRow(UiText.CheckInCommentProperty(), UiText.DefaultText(), UiText.EmptyValueText(), settings.MetadataSettings.AlternateCheckInComments)
                        Case CheckInCommentOptions.UseCustomColumn
                            AppendGridRow(UiText.CheckInCommentProperty(), UiText.CustomColumnText(), settings.MetadataSettings.CheckInComments, settings.MetadataSettings.AlternateCheckInComments)
                        Case CheckInCommentOptions.Expression
                            AppendGridRow(UiText.CheckInCommentProperty(), UiText.ExpressionText(), settings.MetadataSettings.CheckInComments, settings.MetadataSettings.AlternateCheckInComments)
                        Case Else
                            checkInComment = settings.MetadataSettings.CheckInComments.Replace(UiText.CommentSearchText(), UiText.CommentReplaceText())
                            AppendGridRow(UiText.CheckInCommentProperty(), UiText.SpecificValueText(), checkInComment, settings.MetadataSettings.AlternateCheckInComments)
                    End Select

                    ' The column grid appears only when the mapping has at least one column.
                    If settings.ColumnMapping.Columns.Count > 0 Then
                        ' The file grid is closed only when a column grid follows. With no columns
                        ' the file grid stays open, and the Finally closes it.
                        CloseSubDetails()
                        CloseSubHead()
                        CreateSubHead()
                        AppendSubTitle(UiText.ColumnsTitle())
                        CreateGridDetails()
                        sectionOpened = True
                        _buildSummary.AppendLine(UiText.RowStart())
                        _buildSummary.AppendLine(UiText.GridHeader1())
                        _buildSummary.AppendLine(UiText.GridHeader2())
                        _buildSummary.AppendLine(UiText.GridHeader3())
                        _buildSummary.AppendLine(UiText.GridHeader4())
                        _buildSummary.AppendLine(UiText.RowEnd())
                        _buildSummary.AppendLine("")
                        ' Example: a column with destination D, type T, an empty source and
                        ' default value V gives three cells: D, T and V.
                        For Each column As MappingColumns In settings.ColumnMapping.Columns
                            ' Columns are listed in collection order. An empty type or source
                            ' shortens the row, as described at AppendGridRow.
                            AppendGridRow(column.Destination, column.type, column.Source, column.DefaultValue)
                        Next
                    End If
                Catch ex As Exception
                    ' Any failure abandons the remaining rows and grids of this method only.
                    ' BuildAllSettings continues with the next section.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogMappingDetails(), ex.Message)
                Finally
                    If sectionOpened Then
                        CloseSubDetails()
                        CloseSubHead()
                    End If
                End Try
            End If
        End Sub

#End Region

#Region "Permissions Summary"

        Private Sub AppendDomainMapping(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            Dim settings As PermissionsMappingSettings
            ' Each permission mapping section appears only when its mapping name is set.
            If source.Permissions().DomainMappingName() <> String.Empty Then
                Try
                    ' The two Boolean arguments differ for domain, user and permission mappings;
                    ' keep each pair with the list read below.
                    settings = PermissionsMappingSettings.Read(source.Permissions().DomainMappingName(), False, True)
                    CreateSubHead()
                    AppendSubTitle(UiText.DomainMappingTitlePrefix() & source.Permissions().DomainMappingName())
                    CreateGridDetails()
                    ' sectionOpened is set only after the block opens. If Read throws, nothing has
                    ' been written and the Finally writes no closers, leaving only a log entry.
                    sectionOpened = True
                    _buildSummary.AppendLine(UiText.RowStart())
                    _buildSummary.AppendLine(UiText.DomainGridHeader1())
                    _buildSummary.AppendLine(UiText.DomainGridHeader2())
                    _buildSummary.AppendLine(UiText.RowEnd())
                    _buildSummary.AppendLine("")
                    ' DomainsList is listed in its stored order. An empty list still leaves the
                    ' title and the two-cell header row.
                    For Each domain As MappingDomains In settings.PermissionsMapping.DomainsList
                        ' Empty middle values give a two-cell row matching the two header cells.
                        AppendGridRow(domain.Source, "", "", domain.Destination)
                    Next
                Catch ex As Exception
                    ' The three permission mapping writers and the column mapping writer share
                    ' this log label.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogMappingDetails(), ex.Message)
                Finally
                    If sectionOpened Then
                        CloseSubDetails()
                        CloseSubHead()
                    End If
                End Try
            End If
        End Sub

        Private Sub AppendUserMapping(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            Dim settings As PermissionsMappingSettings
            ' A missing or empty user mapping name skips the section.
            If source.Permissions().UserMappingName() <> String.Empty Then
                Try
                    ' The flag pair for user mappings; the loop reads UsersList from the result.
                    settings = PermissionsMappingSettings.Read(source.Permissions().UserMappingName(), True, False)
                    CreateSubHead()
                    AppendSubTitle(UiText.UserMappingTitlePrefix() & source.Permissions().UserMappingName())
                    CreateGridDetails()
                    ' Set only after the block opens, so a failed Read writes no markup.
                    sectionOpened = True
                    _buildSummary.AppendLine(UiText.RowStart())
                    _buildSummary.AppendLine(UiText.UserGridHeader1())
                    _buildSummary.AppendLine(UiText.UserGridHeader2())
                    _buildSummary.AppendLine(UiText.RowEnd())
                    _buildSummary.AppendLine("")
                    ' Each user pair becomes a two-cell row, source then destination, in list
                    ' order.
                    For Each user As MappingUsers In settings.PermissionsMapping.UsersList
                        AppendGridRow(user.Source, "", "", user.Destination)
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogMappingDetails(), ex.Message)
                Finally
                    If sectionOpened Then
                        CloseSubDetails()
                        CloseSubHead()
                    End If
                End Try
            End If
        End Sub

        Private Sub AppendPermissionLevelMapping(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            Dim settings As PermissionsMappingSettings
            ' A missing or empty permission mapping name skips the section.
            If source.Permissions().PermissionMappingName() <> String.Empty Then
                Try
                    ' The flag pair for permission-level mappings; the loop reads PermissionsList
                    ' from the result.
                    settings = PermissionsMappingSettings.Read(source.Permissions().PermissionMappingName(), False, False)
                    CreateSubHead()
                    AppendSubTitle(UiText.PermissionMappingTitlePrefix() & source.Permissions().PermissionMappingName())
                    CreateGridDetails()
                    ' Set only after the block opens, so a failed Read writes no markup.
                    sectionOpened = True
                    _buildSummary.AppendLine(UiText.RowStart())
                    _buildSummary.AppendLine(UiText.PermissionGridHeader1())
                    _buildSummary.AppendLine(UiText.PermissionGridHeader2())
                    _buildSummary.AppendLine(UiText.RowEnd())
                    _buildSummary.AppendLine("")
                    ' Each permission pair becomes a two-cell row, source then destination, in
                    ' list order.
                    For Each permission As MappingPermissions In settings.PermissionsMapping.PermissionsList
                        AppendGridRow(permission.Source, "", "", permission.Destination)
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogMappingDetails(), ex.Message)
                Finally
                    If sectionOpened Then
                        CloseSubDetails()
                        CloseSubHead()
                    End If
                End Try
            End If
        End Sub

#End Region

#Region "Dates, Users, Content Types and Approval Status"

        Private Sub AppendDateSettings(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            ' The mapping file is read outside the Try. A failed read propagates out of the method
            ' instead of being logged here.
            Dim settings As MappingSettings = MappingSettings.Read(source.ColumnMapping().MappingName())
            Try
                ' The section appears only when at least one of the four import flags is set. `Or`
                ' evaluates all four.
                If settings.MetadataSettings.ImportFolderCreatedDate Or settings.MetadataSettings.ImportFolderModifiedDate Or settings.MetadataSettings.ImportFileCreatedDate Or settings.MetadataSettings.ImportFileModifiedDate Then
                    CreateSubHead()
                    AppendSubTitle(UiText.DatesTitle())
                    CreateSubDetails()
                    sectionOpened = True
                    ' The folder and file subheadings are key-only rows with an empty value.
                    If settings.MetadataSettings.ImportFolderCreatedDate Or settings.MetadataSettings.ImportFolderModifiedDate Then
                        AppendSubPoint(UiText.FolderSubheading(), "")
                    End If
                    ' Example: with only ImportFileCreatedDate set, the section opens with no
                    ' folder subheading. Both folder date rows show the no text, then come the
                    ' file subheading and the file created row, and the file modified row shows
                    ' the no text.
                    If settings.MetadataSettings.ImportFolderCreatedDate Then
                        ' Options without a Case here write no row for that date.
                        Select Case settings.MetadataSettings.FolderCreatedDateOptions
                            Case SystemDateUpdateOptions.SpecificDate
                                ' Only folder specific dates check for an empty value; file dates
                                ' quote whatever is stored.
                                If String.IsNullOrEmpty(settings.MetadataSettings.FolderCreatedDate) Then
                                    AppendSubPoint(UiText.CreatedDateLabel(), UiText.NoDateValueText())
                                Else
                                    AppendSubPoint(UiText.CreatedDateLabel(), UiText.SpecificValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderCreatedDate) & UiText.ValueSuffix())
                                End If
                            Case SystemDateUpdateOptions.CustomColumn
                                AppendSubPoint(UiText.CreatedDateLabel(), UiText.CustomColumnPrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderCreatedDate) & UiText.ValueSuffix())
                            Case SystemDateUpdateOptions.FixedValue
                                AppendSubPoint(UiText.CreatedDateLabel(), UiText.FixedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderCreatedDate) & UiText.ValueSuffix())
                        End Select
                    Else
                        ' Once any import flag has opened the section, a flag that is off still
                        ' gets its row, showing the no text.
                        AppendSubPoint(UiText.CreatedDateLabel(), UiText.NoText())
                    End If
                    If settings.MetadataSettings.ImportFolderModifiedDate Then
                        Select Case settings.MetadataSettings.FolderModifiedDateOptions
                            Case SystemDateUpdateOptions.SpecificDate
                                If String.IsNullOrEmpty(settings.MetadataSettings.FolderModifiedDate) Then
                                    AppendSubPoint(UiText.ModifiedDateLabel(), UiText.NoDateValueText())
                                Else
                                    AppendSubPoint(UiText.ModifiedDateLabel(), UiText.SpecificValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderModifiedDate) & UiText.ValueSuffix())
                                End If
                            Case SystemDateUpdateOptions.CustomColumn
                                AppendSubPoint(UiText.ModifiedDateLabel(), UiText.CustomColumnPrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderModifiedDate) & UiText.ValueSuffix())
                            ' The current-date option has no stored value, so only the
                            ' current-value text is shown.
                            Case SystemDateUpdateOptions.CurrentDate
                                AppendSubPoint(UiText.ModifiedDateLabel(), UiText.CurrentValue())
                            Case SystemDateUpdateOptions.FixedValue
                                AppendSubPoint(UiText.CreatedDateLabel(), UiText.FixedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderModifiedDate) & UiText.ValueSuffix())
                        End Select
                    Else
                        AppendSubPoint(UiText.ModifiedDateLabel(), UiText.NoText())
                    End If
                    ' The file subheading appears only when a file flag is set. Folder-only
                    ' imports end after the folder rows, except for the two file rows that show
                    ' the no text.
                    If settings.MetadataSettings.ImportFileCreatedDate Or settings.MetadataSettings.ImportFileModifiedDate Then
                        AppendSubPoint(UiText.FileSubheading(), "")
                    End If
                    If settings.MetadataSettings.ImportFileCreatedDate Then
                        Select Case settings.MetadataSettings.FileCreatedDateOptions
                            Case SystemDateUpdateOptions.SpecificDate
                                AppendSubPoint(UiText.CreatedDateLabel(), UiText.SpecificDatePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileCreatedDate) & UiText.ValueSuffix())
                            Case SystemDateUpdateOptions.CustomColumn
                                AppendSubPoint(UiText.CreatedDateLabel(), UiText.CustomColumnPrefix() & StringFormat.Quotes(settings.MetadataSettings.FileCreatedDate) & UiText.ValueSuffix())
                            Case SystemDateUpdateOptions.SameAsFolder
                                ' SameAsFolder writes the inherited prefix with the file's own
                                ' stored value, quoted like the other value rows.
                                AppendSubPoint(UiText.CreatedDateLabel(), UiText.InheritedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileCreatedDate) & UiText.ValueSuffix())
                            Case SystemDateUpdateOptions.FixedValue
                                AppendSubPoint(UiText.CreatedDateLabel(), UiText.FixedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileCreatedDate) & UiText.ValueSuffix())
                        End Select
                    Else
                        AppendSubPoint(UiText.CreatedDateLabel(), UiText.NoText())
                    End If
                    If settings.MetadataSettings.ImportFileModifiedDate Then
                        Select Case settings.MetadataSettings.FileModifiedDateOptions
                            Case SystemDateUpdateOptions.SpecificDate
                                AppendSubPoint(UiText.ModifiedDateLabel(), UiText.SpecificDatePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileModifiedDate) & UiText.ValueSuffix())
                            Case SystemDateUpdateOptions.CustomColumn
                                AppendSubPoint(UiText.ModifiedDateLabel(), UiText.CustomColumnPrefix() & StringFormat.Quotes(settings.MetadataSettings.FileModifiedDate) & UiText.ValueSuffix())
                            Case SystemDateUpdateOptions.SameAsFolder
                                AppendSubPoint(UiText.ModifiedDateLabel(), UiText.InheritedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileModifiedDate) & UiText.ValueSuffix())
                            Case SystemDateUpdateOptions.CurrentDate
                                AppendSubPoint(UiText.ModifiedDateLabel(), UiText.CurrentValue())
                            Case SystemDateUpdateOptions.FixedValue
                                AppendSubPoint(UiText.CreatedDateLabel(), UiText.FixedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileModifiedDate) & UiText.ValueSuffix())
                        End Select
                    Else
                        AppendSubPoint(UiText.ModifiedDateLabel(), UiText.NoText())
                    End If
                End If
            Catch ex As Exception
                ' The section opened above is closed in the Finally, so a failure in any Select
                ' still leaves balanced markup.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogDateSettings(), ex.Message)
            Finally
                If sectionOpened Then
                    CloseSubDetails()
                    CloseSubHead()
                End If
            End Try
        End Sub

        Private Sub AppendUserSettings(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            ' The mapping file is read outside the Try, so a failed read propagates out of the
            ' method.
            Dim settings As MappingSettings = MappingSettings.Read(source.ColumnMapping().MappingName())
            Try
                ' Same layout as the date section: nothing is written unless an import flag is
                ' set, and options without a Case write no row.
                If settings.MetadataSettings.ImportFolderCreatedBy Or settings.MetadataSettings.ImportFolderModifiedBy Or settings.MetadataSettings.ImportFileCreatedBy Or settings.MetadataSettings.ImportFileModifiedBy Then
                    CreateSubHead()
                    AppendSubTitle(UiText.UsersTitle())
                    CreateSubDetails()
                    sectionOpened = True
                    If settings.MetadataSettings.ImportFolderCreatedBy Or settings.MetadataSettings.ImportFolderModifiedBy Then
                        AppendSubPoint(UiText.FolderSubheading(), "")
                    End If
                    ' Example: with ImportFolderCreatedBy set and FolderCreatedByOptions
                    ' MappedUser, the row shows the mapped-user prefix, the quoted stored user,
                    ' then ValueSuffix.
                    If settings.MetadataSettings.ImportFolderCreatedBy Then
                        Select Case settings.MetadataSettings.FolderCreatedByOptions
                            Case SystemUserUpdateOptions.SpecificUser
                                AppendSubPoint(UiText.CreatedByLabel(), UiText.SpecificUserPrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderCreatedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.CustomColumn
                                AppendSubPoint(UiText.CreatedByLabel(), UiText.CustomColumnPrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderCreatedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.SameAsFolder
                                AppendSubPoint(UiText.CreatedByLabel(), UiText.InheritedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderCreatedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.MappedUser
                                AppendSubPoint(UiText.CreatedByLabel(), UiText.MappedUserPrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderCreatedBy) & UiText.ValueSuffix())
                        End Select
                    Else
                        ' Within an open section, a flag that is off writes its row with the no
                        ' text.
                        AppendSubPoint(UiText.CreatedByLabel(), UiText.NoText())
                    End If
                    If settings.MetadataSettings.ImportFolderModifiedBy Then
                        Select Case settings.MetadataSettings.FolderModifiedByOptions
                            Case SystemUserUpdateOptions.SpecificUser
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.SpecificModifierPrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderModifiedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.CustomColumn
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.CustomModifierColumnPrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderModifiedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.SameAsFolder
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.InheritedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderModifiedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.CurrentUser
                                ' The current-user option shows only the current-value text, with
                                ' no stored user.
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.CurrentValue())
                            Case SystemUserUpdateOptions.MappedUser
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.MappedUserPrefix() & StringFormat.Quotes(settings.MetadataSettings.FolderModifiedBy) & UiText.ValueSuffix())
                        End Select
                    Else
                        AppendSubPoint(UiText.ModifiedByLabel(), UiText.NoText())
                    End If
                    If settings.MetadataSettings.ImportFileCreatedBy Or settings.MetadataSettings.ImportFileModifiedBy Then
                        ' Written only when a file user flag is set, mirroring the folder
                        ' subheading above.
                        AppendSubPoint(UiText.FileSubheading(), "")
                    End If
                    If settings.MetadataSettings.ImportFileCreatedBy Then
                        Select Case settings.MetadataSettings.FileCreatedByOptions
                            Case SystemUserUpdateOptions.SpecificUser
                                AppendSubPoint(UiText.CreatedByLabel(), UiText.SpecificUserPrefix() & StringFormat.Quotes(settings.MetadataSettings.FileCreatedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.CustomColumn
                                AppendSubPoint(UiText.CreatedByLabel(), UiText.CustomColumnPrefix() & StringFormat.Quotes(settings.MetadataSettings.FileCreatedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.SameAsFolder
                                AppendSubPoint(UiText.CreatedByLabel(), UiText.InheritedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileCreatedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.MappedUser
                                AppendSubPoint(UiText.CreatedByLabel(), UiText.SpecificValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileCreatedBy) & UiText.ValueSuffix())
                        End Select
                    Else
                        AppendSubPoint(UiText.CreatedByLabel(), UiText.NoText())
                    End If
                    If settings.MetadataSettings.ImportFileModifiedBy Then
                        Select Case settings.MetadataSettings.FileModifiedByOptions
                            Case SystemUserUpdateOptions.SpecificUser
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.SpecificModifierPrefix() & StringFormat.Quotes(settings.MetadataSettings.FileModifiedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.CustomColumn
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.CustomColumnPrefix() & StringFormat.Quotes(settings.MetadataSettings.FileModifiedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.SameAsFolder
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.InheritedValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileModifiedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.MappedUser
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.SpecificValuePrefix() & StringFormat.Quotes(settings.MetadataSettings.FileModifiedBy) & UiText.ValueSuffix())
                            Case SystemUserUpdateOptions.CurrentUser
                                ' CurrentUser is the last case here; options without a case write
                                ' no modified-by row for the file.
                                AppendSubPoint(UiText.ModifiedByLabel(), UiText.CurrentValue())
                        End Select
                    Else
                        AppendSubPoint(UiText.ModifiedByLabel(), UiText.NoText())
                    End If
                End If
            Catch ex As Exception
                ' Any failure ends the section's remaining rows; the Finally closes it if it was
                ' opened.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogUserSettings(), ex.Message)
            Finally
                If sectionOpened Then
                    CloseSubDetails()
                    CloseSubHead()
                End If
            End Try
        End Sub

        Private Sub AppendContentTypeSettings(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            ' The mapping file is read outside the Try, so a failed read propagates out of the
            ' method.
            Dim settings As MappingSettings = MappingSettings.Read(source.ColumnMapping().MappingName())
            Try
                ' Shown when either the folder or the file content type is not the default. A
                ' default one is still listed beside the other.
                If Not (settings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.Default) Or Not (settings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.Default) Then
                    CreateSubHead()
                    AppendSubTitle(UiText.ContentTypeProperty())
                    CreateSubDetails()
                    sectionOpened = True
                    ' Folder options other than these three write no folder row; the separator and
                    ' file rows still follow.
                    Select Case settings.MetadataSettings.FolderContentTypeOption
                        Case ContentTypeOptions.Default
                            AppendSubPoint(UiText.FolderContentTypeLabel(), UiText.FolderDefaultContentType())
                        Case ContentTypeOptions.SpecificContentType
                            ' Specific and custom-column options each write two rows: the kind of
                            ' content type, then the stored name or column.
                            AppendSubPoint(UiText.FolderContentTypeLabel(), UiText.SpecificContentTypeText())
                            AppendSubPoint(UiText.FolderContentTypeNameLabel(), settings.MetadataSettings.FolderContentType)
                        Case ContentTypeOptions.CustomColumn
                            AppendSubPoint(UiText.FolderContentTypeLabel(), UiText.CustomContentTypeText())
                            AppendSubPoint(UiText.FolderContentTypeColumnLabel(), settings.MetadataSettings.FolderContentType)
                    End Select
                    ' A key-only separator row between the folder and file entries.
                    AppendSubPoint(UiText.SeparatorLabel(), "")
                    ' Neither this select nor the folder one has an Expression case, so an
                    ' expression option writes no row for that side.
                    Select Case settings.MetadataSettings.FileContentTypeOption
                        Case ContentTypeOptions.Default
                            AppendSubPoint(UiText.FileContentTypeLabel(), UiText.FileDefaultContentType())
                        Case ContentTypeOptions.SpecificContentType
                            AppendSubPoint(UiText.FileContentTypeLabel(), UiText.SpecificContentTypeText())
                            AppendSubPoint(UiText.FileContentTypeNameLabel(), settings.MetadataSettings.FileContentType)
                        Case ContentTypeOptions.CustomColumn
                            AppendSubPoint(UiText.FileContentTypeLabel(), UiText.CustomContentTypeText())
                            AppendSubPoint(UiText.FileContentTypeColumnLabel(), settings.MetadataSettings.FileContentType)
                        Case ContentTypeOptions.SameAsFolder
                            AppendSubPoint(UiText.FileContentTypeLabel(), UiText.InheritedContentTypeText())
                            AppendSubPoint(UiText.InheritedContentTypeNameLabel(), settings.MetadataSettings.FileContentType)
                    End Select
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogContentTypeSettings(), ex.Message)
            Finally
                If sectionOpened Then
                    CloseSubDetails()
                    CloseSubHead()
                End If
            End Try
        End Sub

        Private Sub AppendApprovalStatusSettings(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            ' The mapping file is read outside the Try, so a failed read propagates out of the
            ' method.
            Dim settings As MappingSettings = MappingSettings.Read(source.ColumnMapping().MappingName())
            Try
                ' Shown when either the folder or the file has an approval status other than None.
                If Not (settings.MetadataSettings.FolderContentApprovalStatus = ContentApprovalStatusOptions.None) Or Not (settings.MetadataSettings.FileContentApprovalStatus = ContentApprovalStatusOptions.None) Then
                    ' Example: folder SameAsFolder with file None still opens the section, because
                    ' SameAsFolder is not None. The folder row then shows the no-approval text and
                    ' the file row shows it too.
                    CreateSubHead()
                    AppendSubTitle(UiText.ApprovalStatusProperty())
                    CreateSubDetails()
                    sectionOpened = True
                    Select Case settings.MetadataSettings.FolderContentApprovalStatus
                        ' For folders, SameAsFolder is reported as no approval status, as in the
                        ' mapping grid.
                        Case ContentApprovalStatusOptions.None, ContentApprovalStatusOptions.SameAsFolder
                            AppendSubPoint(UiText.FolderApprovalLabel(), UiText.NoApprovalStatusText())
                        ' A custom column writes three rows: the custom text, the status column
                        ' name, and the stored comment under the comment-column label.
                        Case ContentApprovalStatusOptions.UseCustomColumn
                            AppendSubPoint(UiText.FolderApprovalLabel(), UiText.CustomApprovalText())
                            AppendSubPoint(UiText.FolderApprovalColumnLabel(), settings.MetadataSettings.FolderContentApprovalStatusColumnName)
                            AppendSubPoint(UiText.FolderApprovalCommentColumnLabel(), settings.MetadataSettings.FolderContentApprovalStatusComment)
                        Case Else
                            ' Other statuses are shown by their enum name with the token replaced,
                            ' followed by the stored comment.
                            AppendSubPoint(UiText.FolderApprovalLabel(), settings.MetadataSettings.FolderContentApprovalStatus.ToString().Replace(UiText.ApprovalStatusToken(), UiText.ApprovalStatusReplacement()))
                            AppendSubPoint(UiText.FolderApprovalCommentLabel(), settings.MetadataSettings.FolderContentApprovalStatusComment)
                    End Select
                    ' The separator is written between folder and file entries whatever the folder
                    ' case was.
                    AppendSubPoint(UiText.SeparatorLabel(), "")
                    ' For files, SameAsFolder has its own inherited rows with the column and
                    ' comment.
                    Select Case settings.MetadataSettings.FileContentApprovalStatus
                        Case ContentApprovalStatusOptions.None
                            AppendSubPoint(UiText.FileApprovalLabel(), UiText.NoApprovalStatusText())
                        Case ContentApprovalStatusOptions.UseCustomColumn
                            AppendSubPoint(UiText.FileApprovalLabel(), UiText.CustomApprovalText())
                            AppendSubPoint(UiText.FileApprovalColumnLabel(), settings.MetadataSettings.FileContentApprovalStatusColumnName)
                            AppendSubPoint(UiText.FileApprovalCommentColumnLabel(), settings.MetadataSettings.FileContentApprovalStatusComment)
                        Case ContentApprovalStatusOptions.SameAsFolder
                            AppendSubPoint(UiText.FileApprovalLabel(), UiText.InheritedApprovalText())
                            AppendSubPoint(UiText.InheritedApprovalColumnLabel(), settings.MetadataSettings.FileContentApprovalStatusColumnName)
                            AppendSubPoint(UiText.InheritedApprovalCommentLabel(), settings.MetadataSettings.FileContentApprovalStatusComment)
                        Case Else
                            AppendSubPoint(UiText.FileApprovalLabel(), settings.MetadataSettings.FileContentApprovalStatus.ToString().Replace(UiText.ApprovalStatusToken(), UiText.ApprovalStatusReplacement()))
                            AppendSubPoint(UiText.FileApprovalCommentLabel(), settings.MetadataSettings.FileContentApprovalStatusComment)
                    End Select
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogApprovalStatusSettings(), ex.Message)
            Finally
                If sectionOpened Then
                    CloseSubDetails()
                    CloseSubHead()
                End If
            End Try
        End Sub

#End Region

#Region "Target, Permissions and Existing Files"

        Private Sub AppendTargetSettings(ByVal source As ContentSource)
            ' Skipped for list and site tasks. `And` evaluates both casts.
            If Not (DirectCast(source, ConfigurationSource).TaskType() = UiText.ListTaskType()) And Not (DirectCast(source, ConfigurationSource).TaskType() = UiText.SiteTaskType()) Then
                Try
                    ' The opening calls are inside the Try, and the Finally appends both closers.
                    CreateSubHead()
                    AppendSubTitle(UiText.TargetSettingsTitle())
                    CreateSubDetails()
                    ' IIf evaluates both the yes and no texts before choosing, and CStr converts
                    ' the Object result back to String.
                    AppendSubPoint(UiText.ImportFoldersLabel(), CStr(IIf(source.FolderSettings().ImportFolders(), UiText.YesText(), UiText.NoText())))
                    ' Only the first true folder-handling flag is shown, checked in the order
                    ' merge, flatten, document sets, ignore.
                    If source.FolderSettings().MergeFolders() Then
                        AppendSubPoint(UiText.FolderHandlingLabel(), UiText.MergeFoldersText())
                    ElseIf source.FolderSettings().FlattenFolders() Then
                        AppendSubPoint(UiText.FolderHandlingLabel(), UiText.FlattenFoldersText())
                    ElseIf source.FolderSettings().CreateDocumentSets() Then
                        AppendSubPoint(UiText.FolderHandlingLabel(), UiText.DocumentSetsText())
                    ElseIf source.FolderSettings().IgnoreFolders() Then
                        AppendSubPoint(UiText.FolderHandlingLabel(), UiText.IgnoreFoldersText())
                    Else
                        AppendSubPoint(UiText.FolderHandlingLabel(), UiText.DefaultFolderHandlingText())
                    End If
                    ' The keep-structure row is written only for file tasks.
                    If DirectCast(source, ConfigurationSource).TaskType() = UiText.FileTaskType() Then
                        If source.FolderSettings().KeepFolderStructure() Then
                            AppendSubPoint(UiText.KeepStructureLabel(), UiText.YesText())
                        Else
                            AppendSubPoint(UiText.KeepStructureLabel(), UiText.NoText())
                        End If
                    End If
                Catch ex As Exception
                    ' A failure here drops the remaining rows but keeps those already written. The
                    ' Finally closes the section.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogTargetSettings(), ex.Message)
                Finally
                    CloseSubDetails()
                    CloseSubHead()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Always written. For list tasks it has a title and no rows.
        ''' </summary>
        Private Sub AppendNtfsPermissionSettings(ByVal source As ContentSource)
            Try
                CreateSubHead()
                AppendSubTitle(UiText.PermissionsTitle())
                CreateSubDetails()
                ' List tasks get the permissions title and an empty details block.
                If DirectCast(source, ConfigurationSource).TaskType() <> UiText.ListTaskType() Then
                    Dim mappingText As String
                    ' Options other than DoNotMap and MapPermissions match neither branch, so the
                    ' section gets no rows at all.
                    If source.Permissions().NtfsMappingOption() = Pelvera.DocKIT.NTFSMappingOptions.DoNotMap Then
                        mappingText = UiText.NoNtfsMappingText()
                        AppendSubPoint(UiText.NtfsMappingLabel(), mappingText)
                    ElseIf source.Permissions().NtfsMappingOption() = Pelvera.DocKIT.NTFSMappingOptions.MapPermissions Then
                        mappingText = UiText.NtfsMappingText()
                        AppendSubPoint(UiText.NtfsMappingLabel(), mappingText)
                        ' The share permissions row appears only when permissions are assigned to
                        ' a group.
                        If source.Permissions().AssignmentOption() = Pelvera.DocKIT.AssignmentOption.AssignToGroup Then
                            AppendSubPoint(UiText.AssignmentLabel(), UiText.AssignToGroupText())
                            ' Share permissions matter only for group assignment; direct
                            ' assignment writes just its own row.
                            If source.Permissions().SharePermissionsOption() = Pelvera.DocKIT.SharePermissionsOptions.IgnoreSharePermissions Then
                                AppendSubPoint(UiText.SharePermissionsLabel(), UiText.IgnoreSharePermissionsText())
                            Else
                                AppendSubPoint(UiText.SharePermissionsLabel(), UiText.ApplySharePermissionsText())
                            End If
                        Else
                            AppendSubPoint(UiText.AssignmentLabel(), UiText.AssignDirectlyText())
                        End If
                        ' The grant row is written for every MapPermissions task, after the
                        ' assignment rows.
                        AppendSubPoint(UiText.GrantPermissionsLabel(), CStr(IIf(source.Permissions().GrantPermissionsOption() = Pelvera.DocKIT.GrantPermissionsOption.Grant, UiText.YesText(), UiText.NoText())))
                        ' Any option other than Append or Replace is reported as keeping existing
                        ' permissions.
                        If source.Permissions().ExistingPermissionsOption() = Pelvera.DocKIT.PermissionsExistingOptions.Append Then
                            AppendSubPoint(UiText.ExistingPermissionsLabel(), UiText.AppendPermissionsText())
                        ElseIf source.Permissions().ExistingPermissionsOption() = Pelvera.DocKIT.PermissionsExistingOptions.Replace Then
                            AppendSubPoint(UiText.ExistingPermissionsLabel(), UiText.ReplacePermissionsText())
                        Else
                            AppendSubPoint(UiText.ExistingPermissionsLabel(), UiText.KeepPermissionsText())
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogPermissionSettings(), ex.Message)
            Finally
                ' Closers in the Finally keep the section balanced even when CreateSubDetails or a
                ' row fails.
                CloseSubDetails()
                CloseSubHead()
            End Try
        End Sub

        ''' <summary>
        ''' Always written. The title and rows differ between list tasks and other tasks.
        ''' </summary>
        Private Sub AppendExistingFileSettings(ByVal source As ContentSource)
            ' Starts as Nothing. For a list task that reaches the checked-out row below, the value
            ' cell gets Nothing, which concatenation writes as an empty string.
            Dim existingFileText As String = Nothing
            Dim existingItemsText As String
            Try
                CreateSubHead()
                ' Both the title choice and the row choice below test the same list task type, so
                ' the title always matches the rows.
                If DirectCast(source, ConfigurationSource).TaskType() = UiText.ListTaskType() Then
                    AppendSubTitle(UiText.FileOptionsListTitle())
                Else
                    AppendSubTitle(UiText.FileOptionsTitle())
                End If
                CreateSubDetails()
                ' Non-list tasks get the existing-file row here; list tasks get the existing-item
                ' row below instead.
                If DirectCast(source, ConfigurationSource).TaskType() <> UiText.ListTaskType() Then
                    ' ExistingFileOption() is read up to three times in this chain.
                    If source.FileSettings().ExistingFileOption() = FileSettingsEnums.ExistingFileSettingsOptions.Skip Then
                        existingFileText = UiText.SkipExistingText()
                    ElseIf source.FileSettings().ExistingFileOption() = FileSettingsEnums.ExistingFileSettingsOptions.Overwrite Then
                        existingFileText = UiText.OverwriteExistingText()
                    ElseIf source.FileSettings().ExistingFileOption() = FileSettingsEnums.ExistingFileSettingsOptions.Rename Then
                        existingFileText = UiText.RenameExistingText()
                        ' When both prefix and suffix are set, they go into one full format.
                        ' Otherwise each non-empty one is formatted in turn, and the suffix wraps
                        ' the text already built. `And` evaluates both sides, so Prefix() and
                        ' Suffix() are each read even when the first test fails.
                        If Not String.IsNullOrEmpty(source.FileSettings().Prefix()) And Not String.IsNullOrEmpty(source.FileSettings().Suffix()) Then
                            existingFileText = String.Format(UiText.RenameFormatFull(), existingFileText, UiText.PrefixText() & source.FileSettings().Prefix(), UiText.RenameSeparator(), UiText.SuffixWithPrefixText() & source.FileSettings().Suffix())
                        Else
                            ' Example: a prefix P with no suffix gives String.Format(RenameFormat,
                            ' rename text, PrefixText & P). A suffix S alone gives the same format
                            ' with SuffixText & S. If neither is set, the plain rename text stays.
                            If Not String.IsNullOrEmpty(source.FileSettings().Prefix()) Then
                                existingFileText = String.Format(UiText.RenameFormat(), existingFileText, UiText.PrefixText() & source.FileSettings().Prefix())
                            End If
                            If Not String.IsNullOrEmpty(source.FileSettings().Suffix()) Then
                                existingFileText = String.Format(UiText.RenameFormat(), existingFileText, UiText.SuffixText() & source.FileSettings().Suffix())
                            End If
                        End If
                    Else
                        ' Any option other than Skip, Overwrite or Rename, including
                        ' AddAsNewVersion, is shown as the new-version text.
                        existingFileText = UiText.NewVersionText()
                    End If
                    AppendSubPoint(UiText.ExistingFilesLabel(), existingFileText)
                End If
                If DirectCast(source, ConfigurationSource).TaskType() = UiText.ListTaskType() Then
                    ' List tasks report only whether existing list items are overwritten or kept.
                    If source.FileSettings().OverwriteListItems() Then
                        existingItemsText = UiText.OverwriteListItemsText()
                    Else
                        existingItemsText = UiText.KeepListItemsText()
                    End If
                    AppendSubPoint(UiText.ExistingItemsLabel(), existingItemsText)
                End If
                ' This checks only the existing-file option, so it runs for every task type, list
                ' tasks included. If none of the three checked-out options matches,
                ' existingFileText keeps whatever was assigned earlier. For a non-list task that
                ' is the new-version text; for a list task it is Nothing.
                If source.FileSettings().ExistingFileOption() = FileSettingsEnums.ExistingFileSettingsOptions.AddAsNewVersion Then
                    If source.FileSettings().CheckedOutUserOption() = FileSettingsEnums.CheckedOutUserOptions.DoNotImport Then
                        existingFileText = UiText.SkipCheckedOutText()
                    ElseIf source.FileSettings().CheckedOutUserOption() = FileSettingsEnums.CheckedOutUserOptions.OverrideCheckOut Then
                        existingFileText = UiText.OverrideCheckOutText()
                    ElseIf source.FileSettings().CheckedOutUserOption() = FileSettingsEnums.CheckedOutUserOptions.DiscardCheckOut Then
                        existingFileText = UiText.DiscardCheckOutText()
                    End If
                    ' The checked-out row is written whenever the existing-file option is
                    ' AddAsNewVersion, whether or not the checked-out option matched one of the
                    ' three cases.
                    AppendSubPoint(UiText.CheckedOutFilesLabel(), existingFileText)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogPermissionSettings(), ex.Message)
            Finally
                ' Closers in the Finally keep the section balanced whatever fails above.
                CloseSubDetails()
                CloseSubHead()
            End Try
        End Sub

#End Region

#Region "Mapping Files, Filters, Access and Move Settings"

        ''' <summary>
        ''' Always written for every task type. For each mapping file or filter that is not set, the
        ''' none text appears.
        ''' </summary>
        Private Sub AppendMappingFilesSummary(ByVal source As ContentSource)
            Try
                CreateSubHead()
                AppendSubTitle(UiText.MappingFilesTitle())
                ' The block opens before any setting is read, so a failure still leaves the title
                ' and the rows written so far.
                CreateSubDetails()
                ' The include-metadata row appears only when mapping is enabled; otherwise a
                ' single no-mapping row is written.
                If source.ColumnMapping().TargetAction() = Pelvera.DocKIT.Importing.Model.ColumnMappingOptions.Enabled Then
                    ' Enabled mapping with an empty name still shows the no-mapping text.
                    If source.ColumnMapping().MappingName() <> String.Empty Then
                        AppendSubPoint(UiText.ColumnMappingLabel(), source.ColumnMapping().MappingName())
                    Else
                        AppendSubPoint(UiText.ColumnMappingLabel(), UiText.NoMappingText())
                    End If
                    ' Any metadata option other than IncludeFolderMetadata shows the no text.
                    If source.ColumnMapping().MetadataOption() = Pelvera.DocKIT.Importing.Model.MetadataOptions.IncludeFolderMetadata Then
                        AppendSubPoint(UiText.IncludeMetadataLabel(), UiText.YesText())
                    Else
                        AppendSubPoint(UiText.IncludeMetadataLabel(), UiText.NoText())
                    End If
                Else
                    AppendSubPoint(UiText.ColumnMappingLabel(), UiText.NoMappingText())
                End If
                ' Each mapping and filter row compares with String.Empty, so a Nothing value also
                ' shows the none text.
                If source.Permissions().DomainMappingName() <> String.Empty Then
                    AppendSubPoint(UiText.DomainMappingLabel(), source.Permissions().DomainMappingName())
                Else
                    AppendSubPoint(UiText.DomainMappingLabel(), UiText.NoneText())
                End If
                If source.Permissions().UserMappingName() <> String.Empty Then
                    AppendSubPoint(UiText.UserMappingLabel(), source.Permissions().UserMappingName())
                Else
                    AppendSubPoint(UiText.UserMappingLabel(), UiText.NoneText())
                End If
                If source.Permissions().PermissionMappingName() <> String.Empty Then
                    AppendSubPoint(UiText.PermissionMappingLabel(), source.Permissions().PermissionMappingName())
                Else
                    AppendSubPoint(UiText.PermissionMappingLabel(), UiText.NoneText())
                End If
                If source.FolderSettings().FilterExpression() <> String.Empty Then
                    AppendSubPoint(UiText.FolderFilterLabel(), source.FolderSettings().FilterExpression())
                Else
                    AppendSubPoint(UiText.FolderFilterLabel(), UiText.NoneText())
                End If
                If source.FileSettings().FilterExpression() <> String.Empty Then
                    AppendSubPoint(UiText.FileFilterLabel(), source.FileSettings().FilterExpression())
                Else
                    AppendSubPoint(UiText.FileFilterLabel(), UiText.NoneText())
                End If
                ' A size limit of zero or less counts as unset and gets no row. A set limit is
                ' printed as stored, with the unit text appended.
                If source.FileSettings().MaximumFileSize() > 0 Then
                    ' CStr converts the stored limit to text before the unit is appended. For
                    ' example, a limit of 50 gives 50 followed by SizeUnitText.
                    AppendSubPoint(UiText.FileSizeLimitLabel(), CStr(source.FileSettings().MaximumFileSize()) & UiText.SizeUnitText())
                End If
                If source.FolderSettings().MaximumFolderSize() > 0 Then
                    AppendSubPoint(UiText.FolderLimitLabel(), CStr(source.FolderSettings().MaximumFolderSize()) & UiText.SizeUnitText())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogMappingFiles(), ex.Message)
            Finally
                CloseSubDetails()
                ' Closers in the Finally keep the section balanced whatever fails above.
                CloseSubHead()
            End Try
        End Sub

        Private Sub AppendFilterSettings(ByVal source As ContentSource)
            ' Written only when a filter expression or a positive size limit exists. `Or`
            ' evaluates every term.
            If Not (source.FileSettings().FilterExpression() = String.Empty) Or Not (source.FolderSettings().FilterExpression() = String.Empty) Or source.FileSettings().MaximumFileSize() > 0 Or source.FolderSettings().MaximumFolderSize() > 0 Then
                Try
                    ' The opening calls are inside the Try, and the Finally appends both closers.
                    CreateSubHead()
                    AppendSubTitle(UiText.FiltersTitle())
                    CreateSubDetails()
                    ' File filter comes before folder filter here, which is the reverse of the
                    ' order in AppendMappingFilesSummary.
                    If source.FileSettings().FilterExpression() <> String.Empty Then
                        AppendSubPoint(UiText.FileFilterSummaryLabel(), source.FileSettings().FilterExpression())
                    End If
                    If source.FolderSettings().FilterExpression() <> String.Empty Then
                        AppendSubPoint(UiText.FolderFilterSummaryLabel(), source.FolderSettings().FilterExpression())
                    End If
                    If source.FileSettings().MaximumFileSize() > 0 Then
                        ' Example: with only a folder limit of 10, the section opens with the
                        ' single folder-limit row.
                        AppendSubPoint(UiText.FileSizeLimitLabel(), CStr(source.FileSettings().MaximumFileSize()) & UiText.SizeUnitText())
                    End If
                    If source.FolderSettings().MaximumFolderSize() > 0 Then
                        AppendSubPoint(UiText.FolderLimitLabel(), CStr(source.FolderSettings().MaximumFolderSize()) & UiText.SizeUnitText())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogMappingFiles(), ex.Message)
                Finally
                    CloseSubDetails()
                    CloseSubHead()
                End Try
            End If
        End Sub

        Private Sub AppendAccessSettings(ByVal source As ContentSource)
            Dim folderAccess As AccessRecord
            Dim fileAccess As AccessSet
            Dim fileNames As StringBuilder
            Dim folderNames As StringBuilder
            Dim sectionOpened As Boolean = False
            Try
                ' If either access set is enabled, each set is considered for its own section; if
                ' neither is, a single disabled section is written.
                If source.AccessSettings().IsEnabled() OrElse source.AccessRecords().IsEnabled() Then
                    ' A set with no names contributes nothing, even if it is enabled.
                    If source.AccessSettings() IsNot Nothing Then
                        fileAccess = source.AccessSettings()
                        ' A set gets its own section only when it has at least one name. Its rows
                        ' appear only when that set itself is enabled, so a named but disabled set
                        ' shows a title with no rows.
                        If fileAccess.Entries().Names().Count > 0 Then
                            CreateSubHead()
                            AppendSubTitle(UiText.AccessSettingsTitle())
                            CreateSubDetails()
                            sectionOpened = True
                            If fileAccess.IsEnabled() Then
                                AppendSubPoint(UiText.StatusLabel(), UiText.EnabledText())
                                ' A new builder per set, so names from one set never mix with the
                                ' other.
                                fileNames = New StringBuilder()
                                For Each name As String In fileAccess.Entries().Names()
                                    ' Each name is formatted on its own and concatenated into one
                                    ' value cell.
                                    fileNames.AppendFormat(UiText.AccessNameFormat(), name)
                                Next
                                ' Example: two names give two pieces, each formatted with
                                ' AccessNameFormat and joined with nothing in between, in one
                                ' value cell.
                                AppendSubPoint(UiText.AccessNamesLabel(), fileNames.ToString())
                                ' MatchAll is read from source.AccessSettings() again rather than
                                ' from fileAccess.
                                If source.AccessSettings().MatchAll() Then
                                    AppendSubPoint(UiText.AccessMatchLabel(), UiText.MatchAllText())
                                Else
                                    AppendSubPoint(UiText.AccessMatchLabel(), UiText.MatchAnyText())
                                End If
                            End If
                        End If
                    End If
                    ' Example: settings enabled with no names, and records disabled with names,
                    ' give only the records section, with its title and no rows.
                    If source.AccessRecords() IsNot Nothing Then
                        folderAccess = source.AccessRecords()
                        If folderAccess.Entries().Names().Count > 0 Then
                            ' Closing the first section before opening the second keeps one block
                            ' open at a time, which the Finally then closes.
                            If sectionOpened Then
                                CloseSubDetails()
                                CloseSubHead()
                            End If
                            CreateSubHead()
                            AppendSubTitle(UiText.AccessRecordsTitle())
                            CreateSubDetails()
                            sectionOpened = True
                            If folderAccess.IsEnabled() Then
                                AppendSubPoint(UiText.StatusLabel(), UiText.EnabledText())
                                folderNames = New StringBuilder()
                                For Each name As String In folderAccess.Entries().Names()
                                    folderNames.AppendFormat(UiText.AccessNameFormat(), name)
                                Next
                                AppendSubPoint(UiText.AccessRecordNamesLabel(), folderNames.ToString())
                                If source.AccessRecords().MatchAll() Then
                                    AppendSubPoint(UiText.AccessMatchLabel(), UiText.MatchAllText())
                                Else
                                    AppendSubPoint(UiText.AccessMatchLabel(), UiText.MatchAnyText())
                                End If
                            End If
                        End If
                    End If
                Else
                    CreateSubHead()
                    AppendSubTitle(UiText.AccessDisabledTitle())
                    CreateSubDetails()
                    sectionOpened = True
                    ' Written only when neither set is enabled; the enabled branches write no
                    ' disabled row.
                    AppendSubPoint(UiText.StatusLabel(), UiText.DisabledText())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogAccessSettings(), ex.Message)
            Finally
                ' sectionOpened stays False when both sets have no names, so nothing is closed
                ' that was not opened.
                If sectionOpened Then
                    CloseSubDetails()
                    CloseSubHead()
                End If
            End Try
        End Sub

        Private Sub AppendMoveSettings(ByVal source As ContentSource)
            Dim sectionOpened As Boolean = False
            Try
                ' `AndAlso` means MoveSettings() is not read for list tasks. The section appears
                ' only for a move option other than DoNotMove.
                If DirectCast(source, ConfigurationSource).TaskType() <> UiText.ListTaskType() AndAlso source.MoveSettings().MoveOption() <> FileMoveConstants.MoveOptions.DoNotMove Then
                    CreateSubHead()
                    AppendSubTitle(UiText.MoveSettingsTitle())
                    CreateSubDetails()
                    sectionOpened = True
                    ' A move option other than these three writes no option row but still shows
                    ' the destination and the two flags.
                    If source.MoveSettings().MoveOption() = FileMoveConstants.MoveOptions.Archive Then
                        AppendSubPoint(UiText.MoveOptionLabel(), UiText.ArchiveText())
                    ElseIf source.MoveSettings().MoveOption() = FileMoveConstants.MoveOptions.DeleteSource Then
                        AppendSubPoint(UiText.MoveOptionLabel(), UiText.DeleteSourceText())
                    ElseIf source.MoveSettings().MoveOption() = FileMoveConstants.MoveOptions.MoveToFolder Then
                        AppendSubPoint(UiText.MoveOptionLabel(), UiText.MoveText())
                    End If
                    ' Destination() is converted with ToString. If it returns Nothing, the call
                    ' throws, the Catch logs, and the Finally closes the section after the option
                    ' row.
                    AppendSubPoint(UiText.MoveDestinationLabel(), source.MoveSettings().Destination().ToString())
                    ' Both flags are always shown once the section opens, as yes or no rows.
                    If source.MoveSettings().KeepFolderStructure() Then
                        AppendSubPoint(UiText.KeepStructureMoveLabel(), UiText.YesText())
                    Else
                        AppendSubPoint(UiText.KeepStructureMoveLabel(), UiText.NoText())
                    End If
                    If source.MoveSettings().OverwriteExisting() Then
                        AppendSubPoint(UiText.OverwriteMoveLabel(), UiText.YesText())
                    Else
                        AppendSubPoint(UiText.OverwriteMoveLabel(), UiText.NoText())
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogMoveSettings(), ex.Message)
            Finally
                If sectionOpened Then
                    CloseSubDetails()
                    CloseSubHead()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Uses the same title as the list-task file options section.
        ''' </summary>
        Private Sub AppendDocumentStatusSettings(ByVal source As ContentSource)
            Dim comment As String = String.Empty
            Try
                CreateSubHead()
                ' The section opens with no type or status guard, so it is written whenever the
                ' method runs.
                AppendSubTitle(UiText.FileOptionsListTitle())
                CreateSubDetails()
                ' Statuses other than CheckIn and Publish write no status row.
                Select Case source.FileSettings().DocumentStatus()
                    Case FileSettingsEnums.DocumentStatusOptions.CheckIn
                        AppendSubPoint(UiText.DocumentStatusLabel(), UiText.CheckInText())
                    Case FileSettingsEnums.DocumentStatusOptions.Publish
                        AppendSubPoint(UiText.DocumentStatusLabel(), UiText.PublishText())
                End Select
                ' Nothing and empty comments both fall to the no-comment text.
                comment = source.FileSettings().CheckInComment()
                If Not String.IsNullOrEmpty(comment) Then
                    ' The two replacements run in order, so the second acts on the output of the
                    ' first.
                    comment = comment.Replace(UiText.CommentSearchText(), UiText.CommentReplaceText())
                    comment = comment.Replace(UiText.CommentSearchText2(), UiText.CommentReplaceText2())
                    ' The comment is shown only after both replacements.
                    AppendSubPoint(UiText.CheckInCommentLabel(), comment)
                Else
                    AppendSubPoint(UiText.CheckInCommentLabel(), UiText.NoCommentText())
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogDocumentStatus(), ex.Message)
            Finally
                CloseSubDetails()
                CloseSubHead()
            End Try
        End Sub

        Private Sub AppendSiteNotes(ByVal source As ContentSource)
            ' Site tasks only. The notes are written as raw lines inside the details block rather
            ' than as key/value rows.
            If DirectCast(source, ConfigurationSource).TaskType() = UiText.SiteTaskType() Then
                Try
                    CreateSubHead()
                    AppendSubTitle(UiText.SiteNotesTitle())
                    CreateSubDetails()
                    ' No source values are read here, so for a site task only the markup helpers
                    ' and UiText can fail.
                    _buildSummary.AppendLine(UiText.SiteNote1())
                    _buildSummary.AppendLine(UiText.SiteNote2())
                    _buildSummary.AppendLine(UiText.SiteNote3())
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.LogSourceSection(), UiText.LogSourceFile(), ex.Message)
                Finally
                    CloseSubDetails()
                    ' The closers run in the Finally, so the notes section stays balanced.
                    CloseSubHead()
                End Try
            End If
        End Sub

#End Region

    End Class
End Namespace
