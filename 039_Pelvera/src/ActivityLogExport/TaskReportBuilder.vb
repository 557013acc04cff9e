' Builds a report of one task's saved settings as text in a StringBuilder and shows it in a
' WebBrowser control. BuildReport runs a fixed order of steps. It creates the builder and writes a
' fixed header. It then loads the task's TaskSettings and writes one section per option group,
' closes the document, assigns it to DocumentText and drops the builder. Every section uses the
' same bracket: BeginSection, AppendSectionTitle, BeginTable or BeginMappingTable, then rows, then
' EndTable and EndSection, with the closing pair usually in a Finally. Which sections appear
' depends on the task-type string and on option values in TaskSettings, and most section writers
' catch and log their own errors so one failing group does not stop the rest.
Imports System.Text
Imports Pelvera.XPlica.Exporting.Model
Imports Model = Pelvera.XPlica.Exporting.Model


Namespace ActivityLogExport

    ''' <summary>
    ''' Holds the inputs for one report run and the builder that every private writer shares. The
    ''' writers append to mReport directly, so none of them may run before InitializeReport or after
    ''' RenderReport.
    ''' </summary>
    Public Class TaskReportBuilder
        ''' <summary>
        ''' Passed with the type and path to the TaskSettings loader in AppendTaskDetails. The name
        ''' row in the report comes from GetTaskName on the loaded settings, not from this field.
        ''' </summary>
        Private mTaskName As String
        ''' <summary>
        ''' Filled from the constructor's ctrModel argument. Besides feeding the loader, it picks
        ''' the bulk branch in AppendTaskDetails' Select Case, which compares this stored string and
        ''' not the loaded settings' GetTaskType().
        ''' </summary>
        Private mTaskType As String
        ''' <summary>
        ''' The control that receives the finished text. RenderReport assigns it to this control's
        ''' DocumentText.
        ''' </summary>
        Private mReportBrowser As WebBrowser
        ''' <summary>
        ''' Third loader argument, read only in AppendTaskDetails.
        ''' </summary>
        Private mTaskPath As String
        Private mIsEnabled As Boolean
        ''' <summary>
        ''' Backing field for ConnectionSummary. It is reset to empty at the start of each
        ''' AppendTaskDetails run.
        ''' </summary>
        Private mConnectionSummary As String

        ''' <summary>
        ''' Shared builder for the whole report. It exists only from InitializeReport until
        ''' RenderReport sets it to Nothing, so any append outside that window fails on a null
        ''' reference.
        ''' </summary>
        Private mReport As StringBuilder

        ''' <summary>
        ''' Only stores its arguments; nothing is loaded or written until BuildReport runs. The
        ''' ctrModel argument becomes the task type, and wbReport must be a live control by the time
        ''' RenderReport runs.
        ''' </summary>
        Public Sub New(ByVal sTaskName As String, ByVal ctrModel As String, ByVal wbReport As WebBrowser, ByVal sTaskPath As String)
            Me.mTaskName = sTaskName
            Me.mTaskType = ctrModel
            Me.mReportBrowser = wbReport
            Me.mTaskPath = sTaskPath
        End Sub

        ''' <summary>
        ''' Entry point. The steps must run in this order: the builder has to exist before any
        ''' append, the header must come before the body, and RenderReport both writes the closing
        ''' line and releases the builder. If InitializeReport returns False, nothing is written and
        ''' the browser keeps its previous content.
        ''' </summary>
        Public Sub BuildReport()

            If InitializeReport() Then
                AppendHtmlHeader()
                AppendTaskDetails()
                ' Runs even when AppendTaskDetails stopped early, because that method swallows its
                ' own exceptions. The browser then shows whatever sections were written before the
                ' failure.
                RenderReport()
            End If

        End Sub

        ''' <summary>
        ''' A plain stored flag; BuildReport does not read it.
        ''' </summary>
        Public Property IsEnabled As Boolean
            Get
                Return Me.mIsEnabled
            End Get
            Set(ByVal value As Boolean)
                Me.mIsEnabled = value
            End Set
        End Property

        ''' <summary>
        ''' Set as a side effect of BuildReport. It is empty before the first run, and empty again
        ''' if loading the task or building the summary string fails.
        ''' </summary>
        Public Property ConnectionSummary As String
            Get
                Return mConnectionSummary
            End Get
            Set(ByVal value As String)
                mConnectionSummary = value
            End Set
        End Property

        ''' <summary>
        ''' Creates a fresh builder for this run and reports success. On failure it logs and returns
        ''' False, which makes BuildReport skip every later step, including RenderReport.
        ''' </summary>
        Private Function InitializeReport() As Boolean
            Dim functionReturnValue As Boolean = False

            Try
                mReport = New StringBuilder()
                functionReturnValue = True
            Catch oEX As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.jow(), ExportWizard.Strings2.hwx(), oEX.Message)
            End Try

            Return functionReturnValue
        End Function

        ''' <summary>
        ''' Writes fourteen fixed Strings2 lines, in this order, ahead of every section. None of
        ''' them depend on the task.
        ''' </summary>
        Private Sub AppendHtmlHeader()
            mReport.AppendLine(ExportWizard.Strings2.hwl())
            mReport.AppendLine(ExportWizard.Strings2.hwm())
            mReport.AppendLine(ExportWizard.Strings2.hwn())
            mReport.AppendLine(ExportWizard.Strings2.µª())
            mReport.AppendLine(ExportWizard.Strings2.hwo())
            mReport.AppendLine(ExportWizard.Strings2.hwp())
            mReport.AppendLine(ExportWizard.Strings2.hwq())
            mReport.AppendLine(ExportWizard.Strings2.hwr())
            mReport.AppendLine(ExportWizard.Strings2.hws())
            mReport.AppendLine(ExportWizard.Strings2.hwt())
            mReport.AppendLine(ExportWizard.Strings2.hwu())
            mReport.AppendLine(ExportWizard.Strings2.µµ())
            mReport.AppendLine(ExportWizard.Strings2.hwv())
            mReport.AppendLine(ExportWizard.Strings2.hww())
        End Sub

        ''' <summary>
        ''' Loads the task settings and writes every section for the task, choosing which ones by
        ''' task type. The inner Try isolates the load: on failure it logs, writes an error line
        ''' holding the exception message into the report, and leaves varTask as Nothing so no
        ''' section is written. The outer Try catches anything a section writer lets escape; the
        ''' remaining sections and the closing hwk() line are then skipped.
        ''' </summary>
        Private Sub AppendTaskDetails()
            Dim varTask As TaskSettings = Nothing

            Try
                ' Opening line for the task body, paired with the hwk() line written after the
                ' last section.
                mReport.AppendLine(ExportWizard.Strings2.hwh())


                Try
                    ' Cleared first so that a failed load does not leave the summary from an
                    ' earlier run.
                    ConnectionSummary = String.Empty
                    ' Loads the settings from the three values stored by the constructor. An
                    ' exception here jumps to the Catch before pelveraConnectString runs.
                    varTask = TaskSettings.__n7c6805c69d6f2747d1d935f8(mTaskName, mTaskType, mTaskPath)
                    ' pelveraConnectString returns an empty string when it fails, so
                    ' ConnectionSummary is empty if either this step or the load fails.
                    ConnectionSummary = pelveraConnectString(varTask)
                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.jow(), ExportWizard.Strings2.hwi(), ex.Message)
                    ' The exception message goes between hwj() and hlg() in the report itself, so
                    ' the load failure shows on the page as well as in the log.
                    mReport.AppendLine(ExportWizard.Strings2.hwj() & ex.Message & ExportWizard.Strings2.hlg())
                End Try

                ' Sections are written only after a successful load. Task type, site details and
                ' batch options come first for every task type, and each of these decides
                ' internally whether it applies.
                If Not varTask Is Nothing Then
                    AppendTaskType(varTask)
                    AppendSiteDetails(varTask)
                    AppendBatchOptions(varTask)

                    ' A GetTaskType() containing dql() marks the bulk family. Such tasks get a
                    ' credentials section here, and the same test on the next If sends them to the
                    ' Select Case below instead of the regular list.
                    If varTask.GetTaskType().Contains(ExportWizard.Strings2.dql()) Then
                        AppendBulkSiteCredentials(varTask)
                    End If

                    ' Regular tasks get their sections in this fixed order, which is the order
                    ' they appear on the page. Each writer closes its own section before
                    ' returning, so reordering these calls reorders the report without breaking
                    ' its structure.
                    If Not varTask.GetTaskType().Contains(ExportWizard.Strings2.dql()) Then
                        AppendSiteStructureInfo(varTask)

                        AppendWebPageOptions(varTask)
                        AppendVersionOptions(varTask)
                        AppendMetadataFileOptions(varTask)
                        AppendViewExportOptions(varTask)
                        AppendColumnExportOptions(varTask)
                        AppendTemplateNames(varTask)
                        AppendUserMapping(varTask)
                        AppendDomainMapping(varTask)
                        AppendPermissionMapping(varTask)
                        AppendColumnMapping(varTask)
                        AppendReferenceColumns(varTask)
                        AppendColumnCreationOptions(varTask)
                        AppendListTemplateMapping(varTask)
                        AppendPermissionOptions(varTask)

                        ' Folder options apply only to the exact ªΕ() task type, tested with
                        ' equality rather than Contains.
                        If varTask.GetTaskType() = ExportWizard.Strings2.ªΕ() Then
                            AppendFolderOptions(varTask)
                        End If

                        AppendFileOptions(varTask)
                        AppendItemOptions(varTask)
                        AppendMigrationRules(varTask)
                    Else

                        ' Picks bulk sections by the constructor's mTaskType, not by
                        ' varTask.GetTaskType(). Example within this Select: for ftm() with
                        ' Contents_Only, only the general-settings section is written. For a type
                        ' matching neither case with Contents_Only, general settings and then
                        ' security options are written.
                        Select Case mTaskType
                            Case ExportWizard.Strings2.ftn()
                                ' AppendVersionOptions sees a type containing dql() here, so it
                                ' writes the bulk version rows rather than the file version rows.
                                AppendVersionOptions(varTask)

                                AppendBulkUserOptions(varTask)

                            Case ExportWizard.Strings2.ftm()
                                AppendBulkGeneralSettings(varTask)

                                ' Contents_Only suppresses the version, overwrite and user
                                ' sections for ftm() tasks; any other option value writes all
                                ' three.
                                If varTask.BulkGeneralSettings.option <> Model.BulkGeneralSettings.IncludeDescendants.Contents_Only Then
                                    AppendVersionOptions(varTask)

                                    AppendBulkOverwriteOptions(varTask)

                                    AppendBulkUserOptions(varTask)

                                End If
                            Case Else
                                AppendBulkGeneralSettings(varTask)

                                ' Uses the same Contents_Only test as the ftm() case, but the
                                ' security section is written on both paths; only its position
                                ' among the sections differs.
                                If varTask.BulkGeneralSettings.option <> Model.BulkGeneralSettings.IncludeDescendants.Contents_Only Then
                                    AppendVersionOptions(varTask)

                                    AppendBulkUserOptions(varTask)

                                    AppendBulkSecurityOptions(varTask)

                                    AppendBulkWebPartOptions(varTask)

                                Else
                                    AppendBulkSecurityOptions(varTask)
                                End If
                        End Select
                    End If
                End If

                ' Closes the body opened by hwh(). It is skipped if a section writer throws past
                ' its own handler.
                mReport.AppendLine(ExportWizard.Strings2.hwk())

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.jow(), ExportWizard.Strings2.hwi(), ex.Message)
            Finally
                varTask = Nothing
            End Try

        End Sub

        ''' <summary>
        ''' Appends the closing line, hands the whole text to the browser, then empties and releases
        ''' the builder. After this a new BuildReport call is needed, because InitializeReport is
        ''' what recreates mReport.
        ''' </summary>
        Private Sub RenderReport()
            mReport.AppendLine(ExportWizard.Strings2.hwg())
            ' Assigning DocumentText replaces whatever the control showed before, and the browser
            ' renders the string as its document.
            mReportBrowser.DocumentText = mReport.ToString()
            ' Clears the contents before dropping the reference. The next run starts from the new
            ' builder made in InitializeReport.
            mReport.Remove(0, mReport.Length)
            mReport = Nothing
        End Sub

        ''' <summary>
        ''' Opens a section. Every caller pairs it with EndSection, usually in a Finally so the pair
        ''' survives an exception.
        ''' </summary>
        Private Sub BeginSection()
            mReport.AppendLine(ExportWizard.Strings2.hwf())
        End Sub

        Private Sub EndSection()
            mReport.AppendLine(ExportWizard.Strings2.hwe())

        End Sub

        ''' <summary>
        ''' Writes a three-line title block, placing the given text between hwb() and hwc(). The
        ''' text is inserted as is, without the Replace passes that AppendRow applies.
        ''' AppendColumnMapping calls this twice in one section to stack two titles.
        ''' </summary>
        Private Sub AppendSectionTitle(ByVal sTaskType As String)
            mReport.AppendLine(ExportWizard.Strings2.hwa())
            mReport.AppendLine(ExportWizard.Strings2.hwb() & sTaskType & ExportWizard.Strings2.hwc())
            mReport.AppendLine(ExportWizard.Strings2.hwd())
        End Sub

        ''' <summary>
        ''' Opens a settings table. Mapping sections use BeginMappingTable instead, and both kinds
        ''' are closed by EndTable.
        ''' </summary>
        Private Sub BeginTable()
            mReport.AppendLine(ExportWizard.Strings2.hvz())
        End Sub

        ''' <summary>
        ''' Writes one label/value row. The label is inserted untouched; the value gets two Replace
        ''' passes unless bSkipHTMLTagProcess is True, which callers set when the value already
        ''' carries Strings2 wrappers, as in the batch-file and metadata-file rows. One of three
        ''' cell wrappers is chosen: bColspanBroken wins first, then a label equal to hah(),
        ''' otherwise the plain hvs()/hvt() pair.
        ''' </summary>
        Private Sub AppendRow(ByVal sSourceItem As String, ByVal sDestinationItem As String, Optional ByVal bColspanBroken As Boolean = False, Optional ByVal bSkipHTMLTagProcess As Boolean = False)
            mReport.AppendLine(ExportWizard.Strings2.hqd())

            mReport.AppendLine(ExportWizard.Strings2.hvu() & sSourceItem & ExportWizard.Strings2.hvv())
            ' With the flag False, a Nothing value throws on Replace. The caller's Try then logs
            ' the error and closes the section.
            If Not bSkipHTMLTagProcess Then
                ' Every occurrence of euh() becomes hmy(), then every eui() becomes hmz(); the
                ' second pass runs on the output of the first.
                sDestinationItem = sDestinationItem.Replace(ExportWizard.Strings2.euh(), ExportWizard.Strings2.hmy())
                sDestinationItem = sDestinationItem.Replace(ExportWizard.Strings2.eui(), ExportWizard.Strings2.hmz())
            End If

            ' Example: AppendRow(label, value, True) uses hvw()/hvx() even when the label equals
            ' hah().
            If bColspanBroken Then
                mReport.AppendLine(ExportWizard.Strings2.hvw() & sDestinationItem & ExportWizard.Strings2.hvx())
            ElseIf sSourceItem = ExportWizard.Strings2.hah() Then
                mReport.AppendLine(ExportWizard.Strings2.hvy() & sDestinationItem & ExportWizard.Strings2.hvx())
            Else
                mReport.AppendLine(ExportWizard.Strings2.hvs() & sDestinationItem & ExportWizard.Strings2.hvt())
            End If

            mReport.AppendLine(ExportWizard.Strings2.hrf())
            mReport.AppendLine("")
        End Sub

        ''' <summary>
        ''' Writes one row with a variable number of cells. sOption is always written, even when
        ''' empty; each of the other three is written only when it is neither Nothing nor empty, so
        ''' a row has from one to four cells. Example: the user-mapping caller passes (source, "",
        ''' "", destination) and gets a two-cell row. Unlike AppendRow, no Replace passes are
        ''' applied to any value.
        ''' </summary>
        Private Sub AppendCells(ByVal sOption As String, ByVal sSourceItem As String, ByVal sAlternateSourceItem As String, ByVal sDestinationItem As String)

            mReport.AppendLine(ExportWizard.Strings2.hqd())

            mReport.AppendLine(ExportWizard.Strings2.hvs() & sOption & ExportWizard.Strings2.hvt())

            If Not String.IsNullOrEmpty(sSourceItem) Then
                mReport.AppendLine(ExportWizard.Strings2.hvs() & sSourceItem & ExportWizard.Strings2.hvt())
            End If

            If Not String.IsNullOrEmpty(sAlternateSourceItem) Then
                mReport.AppendLine(ExportWizard.Strings2.hvs() & sAlternateSourceItem & ExportWizard.Strings2.hvt())
            End If

            If Not String.IsNullOrEmpty(sDestinationItem) Then
                mReport.AppendLine(ExportWizard.Strings2.hvs() & sDestinationItem & ExportWizard.Strings2.hvt())
            End If
            mReport.AppendLine(ExportWizard.Strings2.hrf())

            mReport.AppendLine("")
        End Sub
        ''' <summary>
        ''' Builds its row exactly as AppendCells does, with the same skipping of empty cells. It is
        ''' the row writer used by the column-creation section.
        ''' </summary>
        Private Sub AppendColumnOptionCells(ByVal sOption As String, ByVal sSourceItem As String, ByVal sAlternateSourceItem As String, ByVal sDestinationItem As String)

            mReport.AppendLine(ExportWizard.Strings2.hqd())

            mReport.AppendLine(ExportWizard.Strings2.hvs() & sOption & ExportWizard.Strings2.hvt())

            If Not String.IsNullOrEmpty(sSourceItem) Then
                mReport.AppendLine(ExportWizard.Strings2.hvs() & sSourceItem & ExportWizard.Strings2.hvt())
            End If

            If Not String.IsNullOrEmpty(sAlternateSourceItem) Then
                mReport.AppendLine(ExportWizard.Strings2.hvs() & sAlternateSourceItem & ExportWizard.Strings2.hvt())
            End If

            If Not String.IsNullOrEmpty(sDestinationItem) Then
                mReport.AppendLine(ExportWizard.Strings2.hvs() & sDestinationItem & ExportWizard.Strings2.hvt())
            End If

            mReport.AppendLine(ExportWizard.Strings2.hrf())

            mReport.AppendLine("")

        End Sub

        ''' <summary>
        ''' Closes either table kind. The mapping sections call it only when hasRule shows that a
        ''' table was opened.
        ''' </summary>
        Private Sub EndTable()
            mReport.AppendLine(ExportWizard.Strings2.hvr())
        End Sub

        ''' <summary>
        ''' Opens the table used by the mapping sections. Their callers write the header row by hand
        ''' right after this.
        ''' </summary>
        Private Sub BeginMappingTable()
            mReport.AppendLine(ExportWizard.Strings2.hvq())
        End Sub

        ''' <summary>
        ''' Writes separate source and destination sections, each with a URL row and a credential
        ''' row, only for tasks whose type equals eia(). The two blocks have their own Try, so a
        ''' failure while reading the source site still lets the destination section be written, and
        ''' each Finally closes the section its block opened.
        ''' </summary>
        Private Sub AppendSiteDetails(ByVal varTask As TaskSettings)
            If varTask.GetTaskType() = ExportWizard.Strings2.eia() Then

                Try
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hvm())
                    BeginTable()

                    ' Both site sections use the same dzv() label and hvn() credential label; only
                    ' the title and the SiteDetails object differ.
                    AppendRow(ExportWizard.Strings2.dzv(), varTask.SourceSite.URL)

                    AppendCredentialRow(ExportWizard.Strings2.hvn(), varTask.SourceSite, varTask)

                Catch ex As Exception
                    ' Passes the section title hvm() as an extra log argument, which sets this
                    ' entry apart from the destination block's hvp().
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hvo(), ExportWizard.Strings2.hvm(), ex.Message)
                Finally
                    ' Runs whether or not the rows succeeded, so the source section is closed
                    ' before the destination block starts.
                    EndTable()
                    EndSection()
                End Try


                Try
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hvp())
                    BeginTable()

                    AppendRow(ExportWizard.Strings2.dzv(), varTask.DestinationSite.URL)

                    AppendCredentialRow(ExportWizard.Strings2.hvn(), varTask.DestinationSite, varTask)

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hvo(), ExportWizard.Strings2.hvp(), ex.Message)
                Finally
                    EndTable()
                    EndSection()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Produces the same two sections as AppendSiteDetails, with identical checks, rows and
        ''' logging.
        ''' </summary>
        Private Sub AppendSiteDetailsSection(ByVal varTask As TaskSettings)
            If varTask.GetTaskType() = ExportWizard.Strings2.eia() Then
                Try
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hvm())
                    BeginTable()
                    AppendRow(ExportWizard.Strings2.dzv(), varTask.SourceSite.URL)
                    AppendCredentialRow(ExportWizard.Strings2.hvn(), varTask.SourceSite, varTask)
                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hvo(), ExportWizard.Strings2.hvm(), ex.Message)
                Finally
                    EndTable()
                    EndSection()
                End Try

                Try
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hvp())
                    BeginTable()
                    AppendRow(ExportWizard.Strings2.dzv(), varTask.DestinationSite.URL)
                    AppendCredentialRow(ExportWizard.Strings2.hvn(), varTask.DestinationSite, varTask)
                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hvo(), ExportWizard.Strings2.hvp(), ex.Message)
                Finally
                    EndTable()
                    EndSection()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Applies to the ªΕ() type and to bulk types containing dql(), and writes nothing when
        ''' BatchFileName is empty. The VB &lt;&gt; comparison treats Nothing as empty, so a missing
        ''' name also skips the section. The table is closed after the Try rather than in a Finally;
        ''' that close still always runs, because the Catch does not rethrow.
        ''' </summary>
        Private Sub AppendBatchOptions(ByVal varTask As TaskSettings)

            If varTask.GetTaskType() = ExportWizard.Strings2.ªΕ() Or varTask.GetTaskType().Contains(ExportWizard.Strings2.dql()) Then

                Dim strbatchfile As String = varTask.BatchOptions.BatchFileName

                If strbatchfile <> String.Empty Then
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hvd())
                    BeginTable()
                    Try

                        ' The batch-file name is wrapped in hvf() and htd() with the skip flag
                        ' True, so the Replace passes do not touch the wrappers or the name.
                        AppendRow(ExportWizard.Strings2.hve(), ExportWizard.Strings2.hvf() & strbatchfile & ExportWizard.Strings2.htd(), False, True)

                        ' ªΕ() tasks show source and destination credentials here. Bulk tasks
                        ' instead list the storage path and the server names and ports.
                        If varTask.GetTaskType() = ExportWizard.Strings2.ªΕ() Then
                            AppendCredentialRow(ExportWizard.Strings2.hos(), varTask.SourceSite, varTask)
                            AppendCredentialRow(ExportWizard.Strings2.hot(), varTask.DestinationSite, varTask)
                        End If

                        If varTask.GetTaskType().Contains(ExportWizard.Strings2.dql()) Then
                            ' These five values go through the Replace passes because the flag is
                            ' False. A Nothing value stops the remaining rows, and the Catch logs
                            ' the error.
                            AppendRow(ExportWizard.Strings2.hvg(), varTask.BatchOptions.StoragePath, False, False)
                            AppendRow(ExportWizard.Strings2.hvh(), varTask.BatchOptions.SourceServerName, False, False)
                            AppendRow(ExportWizard.Strings2.hvi(), varTask.BatchOptions.SourcePortAddress, False, False)
                            AppendRow(ExportWizard.Strings2.hvj(), varTask.BatchOptions.DestinationServerName, False, False)
                            AppendRow(ExportWizard.Strings2.hvk(), varTask.BatchOptions.DestinationPortAddress, False, False)
                        End If
                    Catch ex As Exception
                        Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hvl(), ex.Message)

                    End Try

                    EndTable()
                    EndSection()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Skipped entirely when column export is None. For All it writes one mode row; for
        ''' Selected it writes a mode row plus a row listing the trimmed names. The override row is
        ''' written for every value other than None, including values that neither Case matches.
        ''' </summary>
        Private Sub AppendColumnExportOptions(ByVal varTask As TaskSettings)

            If varTask.Metadata.ExportSharePointColumns <> Model.ExportSharePointColumnsOptions.None Then
                BeginSection()

                AppendSectionTitle(ExportWizard.Strings2.gdw())
                BeginTable()
                Try
                    Select Case varTask.Metadata.ExportSharePointColumns
                        Case Model.ExportSharePointColumnsOptions.AllSharePointColumns
                            AppendRow(ExportWizard.Strings2.hav(), ExportWizard.Strings2.hux())

                        Case Model.ExportSharePointColumnsOptions.SelectedSharePointColumns
                            AppendRow(ExportWizard.Strings2.hav(), ExportWizard.Strings2.huy())

                            ' Each non-blank name is trimmed, formatted with hut() and appended;
                            ' the Remove below then trims the start of the joined text. Example:
                            ' the names " A ", "" and "B" give hut() formatted with A followed by
                            ' hut() formatted with B, and the blank entry adds nothing.
                            Dim columns As New StringBuilder()
                            For Each column As String In varTask.Metadata.Columns
                                If Not column.Trim() = String.Empty Then
                                    columns.AppendFormat(ExportWizard.Strings2.hut(), column.Trim())
                                End If
                            Next
                            ' Drops the first two characters of the joined list. With no non-blank
                            ' column names the builder is empty and the column row is left out.
                            If columns.Length > 0 Then
                                columns.Remove(0, 2)
                                AppendRow(ExportWizard.Strings2.huz(), columns.ToString())
                            End If

                    End Select
                    ' IIf evaluates both strings and picks hvb() when OverrideSharePointColumns is
                    ' True, hvc() otherwise.
                    AppendRow(ExportWizard.Strings2.hva(), IIf(varTask.Metadata.OverrideSharePointColumns, ExportWizard.Strings2.hvb(), ExportWizard.Strings2.hvc()))

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.htj(), ex.Message)
                Finally
                    EndTable()
                    EndSection()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Mirrors AppendColumnExportOptions for views. It is skipped when the option is None;
        ''' otherwise it writes a mode row, the joined view names for Selected, and then one row for
        ''' how existing views are handled.
        ''' </summary>
        Private Sub AppendViewExportOptions(ByVal varTask As TaskSettings)

            If varTask.Metadata.ExportSharePointViews <> Model.ExportSharePointViewsOptions.None Then

                BeginSection()

                AppendSectionTitle(ExportWizard.Strings2.gmb())
                BeginTable()
                Try

                    Select Case varTask.Metadata.ExportSharePointViews
                        Case Model.ExportSharePointViewsOptions.AllSharePointViews
                            AppendRow(ExportWizard.Strings2.hbb(), ExportWizard.Strings2.gls())

                        Case Model.ExportSharePointViewsOptions.SelectedSharePointViews
                            AppendRow(ExportWizard.Strings2.hbb(), ExportWizard.Strings2.glo())

                            Dim views As New StringBuilder()
                            For Each view As String In varTask.Metadata.Views
                                If Not view.Trim() = String.Empty Then
                                    views.AppendFormat(ExportWizard.Strings2.hut(), view.Trim())
                                End If
                            Next
                            ' Same rule as for columns: with no non-blank view names, the view
                            ' row is left out.
                            If views.Length > 0 Then
                                views.Remove(0, 2)
                                AppendRow(ExportWizard.Strings2.huu(), views.ToString())
                            End If

                    End Select

                    ' Only SkipIfExists maps to huv(); every other viewOption value gets huw().
                    Dim bsViewOption As Boolean = varTask.Metadata.viewOption = Model.MetadataSettings.ExistingViewSettingsOptions.SkipIfExists
                    AppendRow(ExportWizard.Strings2.glu(), IIf(bsViewOption = True, ExportWizard.Strings2.huv(), ExportWizard.Strings2.huw()))

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hus(), ex.Message)
                Finally
                    EndTable()
                    EndSection()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Always writes the section. Migrate_permissions adds up to two sub-rows, each only when
        ''' its own flag also equals Migrate_permissions. Skip_all_permissions writes a single row,
        ''' and any other option leaves the table empty.
        ''' </summary>
        Private Sub AppendPermissionOptions(ByVal varTask As TaskSettings)
            BeginSection()

            AppendSectionTitle(ExportWizard.Strings2.gis())
            BeginTable()
            Try

                Select Case varTask.PermissionSettings.option

                    Case Model.SPPermissionSettings.PermissionOption.Migrate_permissions
                        AppendRow(ExportWizard.Strings2.gis(), ExportWizard.Strings2.gim())

                        ' The user-and-group flag reuses the PermissionOption type. Its update
                        ' mode maps updateByDefault to ghp(), UpdateIfAvailable to ghn(), and
                        ' every other value to ghr().
                        If varTask.PermissionSettings.migrateUserAndUserGroups = Model.SPPermissionSettings.PermissionOption.Migrate_permissions Then
                            If varTask.PermissionSettings.migrateUserAndUserGroupsIfAvailable = Model.SPPermissionSettings.updateObjectsOption.updateByDefault Then
                                AppendRow(ExportWizard.Strings2.huq(), ExportWizard.Strings2.ghp())
                            ElseIf varTask.PermissionSettings.migrateUserAndUserGroupsIfAvailable = Model.SPPermissionSettings.updateObjectsOption.UpdateIfAvailable Then
                                AppendRow(ExportWizard.Strings2.huq(), ExportWizard.Strings2.ghn())
                            Else
                                AppendRow(ExportWizard.Strings2.huq(), ExportWizard.Strings2.ghr())
                            End If
                        End If

                        ' Same three-way mapping for roles, under the hur() label.
                        If varTask.PermissionSettings.migrateRoles = Model.SPPermissionSettings.PermissionOption.Migrate_permissions Then
                            If varTask.PermissionSettings.migrateRolesIfAvailable = Model.SPPermissionSettings.updateObjectsOption.updateByDefault Then
                                AppendRow(ExportWizard.Strings2.hur(), ExportWizard.Strings2.ghp())
                            ElseIf varTask.PermissionSettings.migrateRolesIfAvailable = Model.SPPermissionSettings.updateObjectsOption.UpdateIfAvailable Then
                                AppendRow(ExportWizard.Strings2.hur(), ExportWizard.Strings2.ghn())
                            Else
                                AppendRow(ExportWizard.Strings2.hur(), ExportWizard.Strings2.ghr())
                            End If

                        End If

                    Case Model.SPPermissionSettings.PermissionOption.Skip_all_permissions
                        AppendRow(ExportWizard.Strings2.gis(), ExportWizard.Strings2.gik())

                End Select

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hus(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try

        End Sub

        ''' <summary>
        ''' Writes one section covering master page, home page, theme, alerts, web parts and
        ''' workflows, in that order. The first three are two-way choices: only Overwrite gets the
        ''' first text, and every other value gets the second.
        ''' </summary>
        Private Sub AppendWebPageOptions(ByVal varTask As TaskSettings)

            BeginSection()

            AppendSectionTitle(ExportWizard.Strings2.ªЫ())
            BeginTable()
            Try

                If varTask.WebPageOption.MasterPageOption = Model.WebPageOptions.MasterPageOptions.Overwrite Then
                    AppendRow(ExportWizard.Strings2.htk(), ExportWizard.Strings2.htl())
                Else
                    AppendRow(ExportWizard.Strings2.htk(), ExportWizard.Strings2.htm())
                End If

                If varTask.WebPageOption.HomePageOption = Model.WebPageOptions.HomePageOptions.Overwrite Then
                    AppendRow(ExportWizard.Strings2.htn(), ExportWizard.Strings2.hto())
                Else
                    AppendRow(ExportWizard.Strings2.htn(), ExportWizard.Strings2.htp())
                End If

                If varTask.WebPageOption.ThemeOption = Model.WebPageOptions.ThemeOptions.Overwrite Then
                    AppendRow(ExportWizard.Strings2.htq(), ExportWizard.Strings2.htr())
                Else
                    AppendRow(ExportWizard.Strings2.htq(), ExportWizard.Strings2.hts())
                End If


                ' The conflict row appears only when all alerts are exported. Any value other than
                ' the two named conflict choices falls to ªЋ().
                If varTask.SharePointContentOptions.AlertOption = Model.SPContentOptions.AlertOptions.ExportAllAlerts Then
                    AppendRow(ExportWizard.Strings2.ªЧ(), ExportWizard.Strings2.htt())

                    If varTask.SharePointContentOptions.ExistingAlerts = Model.SPContentOptions.AlertsConflict.OverwriteAlerts Then
                        AppendRow(ExportWizard.Strings2.htu(), ExportWizard.Strings2.ªЎ())
                    ElseIf varTask.SharePointContentOptions.ExistingAlerts = Model.SPContentOptions.AlertsConflict.SkipConflictingAlerts Then
                        AppendRow(ExportWizard.Strings2.htu(), ExportWizard.Strings2.htv())
                    Else
                        AppendRow(ExportWizard.Strings2.htu(), ExportWizard.Strings2.ªЋ())
                    End If
                Else
                    AppendRow(ExportWizard.Strings2.ªЧ(), ExportWizard.Strings2.htw())
                End If

                ' When web parts migrate, one row lists the chosen part kinds and another states
                ' how existing parts are handled. Otherwise a single huh() row is written.
                If varTask.Webparts.option = Model.WebParts.WebpartOptions.Migrate Then
                    AppendRow(ExportWizard.Strings2.htx(), ExportWizard.Strings2.hov())


                    ' Each part kind set to Migrate appends its fixed text, and the first two
                    ' characters of the joined result are removed before the row is written.
                    ' Example: with only landingPage and pageWebparts set, the builder holds hty()
                    ' then hub(), and the row shows that text minus its first two characters. With
                    ' no kind set, the row is left out.
                    Dim sbWebPart As New StringBuilder()
                    If varTask.Webparts.landingPage = Model.WebParts.WebpartOptions.Migrate Then
                        sbWebPart.Append(ExportWizard.Strings2.hty())
                    End If
                    If varTask.Webparts.listViewWebparts = Model.WebParts.WebpartOptions.Migrate Then
                        sbWebPart.Append(ExportWizard.Strings2.htz())
                    End If
                    If varTask.Webparts.formWebparts = Model.WebParts.WebpartOptions.Migrate Then
                        sbWebPart.Append(ExportWizard.Strings2.hua())
                    End If
                    If varTask.Webparts.pageWebparts = Model.WebParts.WebpartOptions.Migrate Then
                        sbWebPart.Append(ExportWizard.Strings2.hub())
                    End If

                    If Not String.IsNullOrEmpty(sbWebPart.ToString()) Then
                        sbWebPart.Remove(0, 2)
                        AppendRow(ExportWizard.Strings2.huc(), sbWebPart.ToString())
                    End If

                    ' Overwrite and Skip have their own texts; Case Else gives hug() to every
                    ' other action.
                    Select Case varTask.Webparts.webPartAction
                        Case Model.WebParts.ExistingWebpartSettings.Overwrite_existing_webparts
                            AppendRow(ExportWizard.Strings2.hud(), ExportWizard.Strings2.hue())

                        Case Model.WebParts.ExistingWebpartSettings.Skip_existing_webparts
                            AppendRow(ExportWizard.Strings2.hud(), ExportWizard.Strings2.huf())

                        Case Else
                            AppendRow(ExportWizard.Strings2.hud(), ExportWizard.Strings2.hug())

                    End Select

                Else
                    AppendRow(ExportWizard.Strings2.htx(), ExportWizard.Strings2.huh())
                End If

                ' Migrate writes a type row and a conflict row, and Skip writes one row. Any other
                ' WorkflowOption writes no workflow rows.
                If varTask.SharePointContentOptions.WorkflowOption = Model.SPContentOptions.WorkflowSettings.Migrate Then

                    AppendRow(ExportWizard.Strings2.hui(), ExportWizard.Strings2.jpz())

                    ' Only the three named workflow types get a type row. Any other value leaves
                    ' that row out, while the conflict row still follows.
                    If varTask.SharePointContentOptions.WorkflowType = Model.SPContentOptions.WorkflowTypes.Migrate_All_Workflows Then
                        AppendRow(ExportWizard.Strings2.huj(), ExportWizard.Strings2.huk())
                    ElseIf varTask.SharePointContentOptions.WorkflowType = Model.SPContentOptions.WorkflowTypes.Migrate_All_Custom_Workflows Then
                        AppendRow(ExportWizard.Strings2.huj(), ExportWizard.Strings2.hul())
                    ElseIf varTask.SharePointContentOptions.WorkflowType = Model.SPContentOptions.WorkflowTypes.Migrate_All_SharePoint_Default_Workflows Then
                        AppendRow(ExportWizard.Strings2.huj(), ExportWizard.Strings2.hum())
                    End If
                    ' Only OverwriteWorkflows gets ªЖ(); all other values get ªИ().
                    If varTask.SharePointContentOptions.ExistingWorkflows = Model.SPContentOptions.WorkflowsConflict.OverwriteWorkflows Then
                        AppendRow(ExportWizard.Strings2.hun(), ExportWizard.Strings2.ªЖ())
                    Else
                        AppendRow(ExportWizard.Strings2.hun(), ExportWizard.Strings2.ªИ())
                    End If


                ElseIf varTask.SharePointContentOptions.WorkflowOption = Model.SPContentOptions.WorkflowSettings.Skip Then
                    AppendRow(ExportWizard.Strings2.hui(), ExportWizard.Strings2.huo())
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hup(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try

        End Sub



        ''' <summary>
        ''' Reads the metadata file name before the Try, so a failure there leaves the method before
        ''' any section is opened. An empty or Nothing name skips the file rows, but the fill-in row
        ''' below is still written.
        ''' </summary>
        Private Sub AppendMetadataFileOptions(ByVal varTask As TaskSettings)
            Dim sItem As String = varTask.Lookup.MetadataFile

            BeginSection()
            AppendSectionTitle(ExportWizard.Strings2.htb())
            BeginTable()

            Try
                If sItem <> String.Empty Then
                    ' The name is wrapped in htc() and htd() with the skip flag True, so the
                    ' Replace passes leave it unchanged.
                    AppendRow(ExportWizard.Strings2.djy(), ExportWizard.Strings2.htc() & sItem & ExportWizard.Strings2.htd(), False, True)

                    ' Both are case-insensitive suffix tests: the first uses the current culture
                    ' because its culture argument is Nothing, and the second uses the invariant
                    ' culture. A match on either adds the sheet row.
                    If sItem.EndsWith(ExportWizard.Strings2.exu(), True, Nothing) OrElse sItem.EndsWith(ExportWizard.Strings2.exv(), True, System.Globalization.CultureInfo.InvariantCulture) Then
                        AppendRow(ExportWizard.Strings2.jpy(), varTask.Lookup.MetadataSheet)
                    End If

                    AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hte())

                    ' Or evaluates both comparisons. The conditions row appears only for
                    ' ExistingTasks or SavedQueryResult.
                    If varTask.Lookup.MetadataOption = Model.MetadataOptions.ExistingTasks Or _
                            varTask.Lookup.MetadataOption = Model.MetadataOptions.SavedQueryResult Then

                        Dim sbConditions As New StringBuilder()


                        AppendRow(ExportWizard.Strings2.htf(), sbConditions.ToString())
                    End If
                End If

                ' Each of the three fill-in modes has its own row; any other FillInFieldAppendType
                ' value writes no row.
                If varTask.Metadata.FillInFieldAppendType = Model.FillInFieldAppendType.DoNotAppendValue Then
                    AppendRow(ExportWizard.Strings2.htg(), ExportWizard.Strings2.hth())

                ElseIf varTask.Metadata.FillInFieldAppendType = Model.FillInFieldAppendType.PrependValue Then
                    AppendRow(ExportWizard.Strings2.htg(), ExportWizard.Strings2.hti())

                ElseIf varTask.Metadata.FillInFieldAppendType = Model.FillInFieldAppendType.AppendValue Then
                    AppendRow(ExportWizard.Strings2.htg(), ExportWizard.Strings2.gdq())

                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.htj(), ex.Message)
            End Try

            ' These close outside the Try. The Catch swallows errors, so they always run once the
            ' section is open.
            EndTable()
            EndSection()
        End Sub

        ''' <summary>
        ''' Loads the column-mapping template, then writes folder and file content-type rows. Each
        ''' option writes a mode row, and every option except Skip also adds a row with the content
        ''' type name.
        ''' </summary>
        Private Sub AppendContentTypeOptions(ByVal varTask As TaskSettings)
            Try
                Dim columnOptions As Pelvera.XPlica.MappingSettings = Pelvera.XPlica.MappingSettings.__n7c6805c69d6f2747d1d935f8(varTask.Lookup.ColumnMappingTemplate)

                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.eok())
                BeginTable()

                ' Skip writes one row; each of the other three writes the mode row and a name row.
                ' An option value outside these four writes nothing.
                Select Case columnOptions.MetadataSettings.FolderContentTypeOption
                    Case Pelvera.XPlica.ContentTypeOptions.Skip
                        AppendRow(ExportWizard.Strings2.hss(), ExportWizard.Strings2.hst())

                    Case Pelvera.XPlica.ContentTypeOptions.UseSelectedColumns
                        AppendRow(ExportWizard.Strings2.hss(), ExportWizard.Strings2.hse())
                        AppendRow(ExportWizard.Strings2.hsu(), columnOptions.MetadataSettings.FolderContentType)

                    Case Pelvera.XPlica.ContentTypeOptions.UseExistingValue
                        AppendRow(ExportWizard.Strings2.hss(), ExportWizard.Strings2.hsv())
                        AppendRow(ExportWizard.Strings2.hsu(), columnOptions.MetadataSettings.FolderContentType)

                    Case Pelvera.XPlica.ContentTypeOptions.CustomContentType
                        AppendRow(ExportWizard.Strings2.hss(), ExportWizard.Strings2.hsw())
                        AppendRow(ExportWizard.Strings2.hsu(), columnOptions.MetadataSettings.FolderContentType)
                End Select

                ' Same pattern for files, with the hsx() and hsz() labels and hsy() for Skip.
                Select Case columnOptions.MetadataSettings.FileContentTypeOption
                    Case Pelvera.XPlica.ContentTypeOptions.Skip
                        AppendRow(ExportWizard.Strings2.hsx(), ExportWizard.Strings2.hsy())

                    Case Pelvera.XPlica.ContentTypeOptions.UseSelectedColumns
                        AppendRow(ExportWizard.Strings2.hsx(), ExportWizard.Strings2.hse())
                        AppendRow(ExportWizard.Strings2.hsz(), columnOptions.MetadataSettings.FileContentType)

                    Case Pelvera.XPlica.ContentTypeOptions.UseExistingValue
                        AppendRow(ExportWizard.Strings2.hsx(), ExportWizard.Strings2.hsv())
                        AppendRow(ExportWizard.Strings2.hsz(), columnOptions.MetadataSettings.FileContentType)

                    Case Pelvera.XPlica.ContentTypeOptions.CustomContentType
                        AppendRow(ExportWizard.Strings2.hsx(), ExportWizard.Strings2.hsw())
                        AppendRow(ExportWizard.Strings2.hsz(), columnOptions.MetadataSettings.FileContentType)
                End Select

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hta(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Writes three rows: whether a root folder is created, which import scope applies, and
        ''' whether missing folders are created.
        ''' </summary>
        Private Sub AppendFolderOptions(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.hsi())
                BeginTable()

                ' IIf picks dts() when the flag is True and dtu() when it is False; the last row
                ' uses the same pair.
                AppendRow(ExportWizard.Strings2.hsj(), IIf(varTask.FolderOptions.CreateRootFolder, ExportWizard.Strings2.dts(), ExportWizard.Strings2.dtu()))

                ' The first True flag wins, in this order: no content, structure only, top level
                ' only, with structure. If none is True, the hsp() text is used. Example: with
                ' ImportTopLevelOnly and ImportWithFolderStructure both True, the row shows hsn().
                If varTask.FolderOptions.DoNotImportAnyContent = True Then
                    AppendRow(ExportWizard.Strings2.hsk(), ExportWizard.Strings2.hsl())
                ElseIf varTask.FolderOptions.ImportFolderStructureOnly = True Then
                    AppendRow(ExportWizard.Strings2.hsk(), ExportWizard.Strings2.hsm())
                ElseIf varTask.FolderOptions.ImportTopLevelOnly = True Then
                    AppendRow(ExportWizard.Strings2.hsk(), ExportWizard.Strings2.hsn())
                ElseIf varTask.FolderOptions.ImportWithFolderStructure = True Then
                    AppendRow(ExportWizard.Strings2.hsk(), ExportWizard.Strings2.hso())
                Else
                    AppendRow(ExportWizard.Strings2.hsk(), ExportWizard.Strings2.hsp())
                End If

                AppendRow(ExportWizard.Strings2.hsq(), IIf(varTask.FolderOptions.CreateUnavailableFolders, ExportWizard.Strings2.dts(), ExportWizard.Strings2.dtu()))
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hsr(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the existing-file rule, a checked-out-file rule for two of the rules, and the
        ''' check-in comment settings. The local sFileCheckOutOption holds the text of whichever row
        ''' is being built.
        ''' </summary>
        Private Sub AppendFileOptions(ByVal varTask As TaskSettings)

            Dim sFileCheckOutOption As String = ""
            Dim sCheckInCommentsDefaultToken As String = ""

            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.hrt())
                BeginTable()

                ' UpdateAsNewVersion has no branch of its own here and falls to hry(); the If
                ' below still matches it.
                If varTask.FileOptions.Option = Model.FileOptions.ExistingFileSettingsOptions.ReplaceAllFileVersions Then
                    sFileCheckOutOption = ExportWizard.Strings2.hru()
                ElseIf varTask.FileOptions.Option = Model.FileOptions.ExistingFileSettingsOptions.SkipIfExists Then
                    sFileCheckOutOption = ExportWizard.Strings2.hrv()
                ElseIf varTask.FileOptions.Option = Model.FileOptions.ExistingFileSettingsOptions.MergeVersions Then
                    sFileCheckOutOption = ExportWizard.Strings2.hrw()
                ElseIf varTask.FileOptions.Option = Model.FileOptions.ExistingFileSettingsOptions.RenameWithPrependAppendText Then
                    ' PrependText and AppendText are passed to String.Format as arguments 0 and 1
                    ' of hrx().
                    sFileCheckOutOption = String.Format(ExportWizard.Strings2.hrx(), varTask.FileOptions.PrependText, varTask.FileOptions.AppendText)
                Else
                    sFileCheckOutOption = ExportWizard.Strings2.hry()
                End If

                AppendRow(ExportWizard.Strings2.gor(), sFileCheckOutOption)

                ' Only UpdateAsNewVersion and MergeVersions add the checked-out row; Or evaluates
                ' both comparisons.
                If varTask.FileOptions.Option = Model.FileOptions.ExistingFileSettingsOptions.UpdateAsNewVersion Or _
                        varTask.FileOptions.Option = Model.FileOptions.ExistingFileSettingsOptions.MergeVersions Then

                    If varTask.FileOptions.UserCheckedOutAction = Model.FileOptions.CheckedOutUserOptions.SkipCheckedOutFiles Then
                        sFileCheckOutOption = ExportWizard.Strings2.gpj()
                    ElseIf varTask.FileOptions.UserCheckedOutAction = Model.FileOptions.CheckedOutUserOptions.ForceCheckOutAndUpdateFiles Then
                        sFileCheckOutOption = ExportWizard.Strings2.gpl()
                    ElseIf varTask.FileOptions.UserCheckedOutAction = Model.FileOptions.CheckedOutUserOptions.ExportFilesAsNewVersions Then
                        sFileCheckOutOption = ExportWizard.Strings2.gpg()
                    End If

                    AppendRow(ExportWizard.Strings2.hrz(), sFileCheckOutOption)
                End If


                ' Handles four comment modes. DefaultComments adds the comment text as a second
                ' row, and SkipActionIfNoCheckInComments adds a default-token row.
                ' CommentsFromFile and SkipComments each write one row, and any other value writes
                ' none.
                If varTask.FileOptions.CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.CommentsFromFile Then
                    AppendRow(ExportWizard.Strings2.hsa(), ExportWizard.Strings2.hsb())
                ElseIf varTask.FileOptions.CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.DefaultComments Then
                    AppendRow(ExportWizard.Strings2.hsa(), ExportWizard.Strings2.hsc())
                    AppendRow(ExportWizard.Strings2.hsd(), varTask.FileOptions.CheckInComments)
                ElseIf varTask.FileOptions.CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.SkipComments Then
                    AppendRow(ExportWizard.Strings2.hsa(), ExportWizard.Strings2.hmx())
                ElseIf varTask.FileOptions.CheckInCommentOption = Pelvera.XPlica.CheckInCommentOptions.SkipActionIfNoCheckInComments Then
                    AppendRow(ExportWizard.Strings2.hsa(), ExportWizard.Strings2.hse())
                    sCheckInCommentsDefaultToken = varTask.FileOptions.CheckInComments
                    ' An empty or Nothing token shows hsg(). Otherwise the token's euh() and eui()
                    ' occurrences are replaced before the row is written.
                    If Not String.IsNullOrEmpty(sCheckInCommentsDefaultToken) Then
                        sCheckInCommentsDefaultToken = sCheckInCommentsDefaultToken.Replace(ExportWizard.Strings2.euh(), ExportWizard.Strings2.hmy())
                        sCheckInCommentsDefaultToken = sCheckInCommentsDefaultToken.Replace(ExportWizard.Strings2.eui(), ExportWizard.Strings2.hmz())
                        AppendRow(ExportWizard.Strings2.hsf(), sCheckInCommentsDefaultToken)
                    Else
                        AppendRow(ExportWizard.Strings2.hsf(), ExportWizard.Strings2.hsg())
                    End If
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hsh(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Writes six template rows, each showing the stored name or fyq() when the name is empty.
        ''' The VB &lt;&gt; comparison treats Nothing as empty, so a Nothing name also gets fyq().
        ''' </summary>
        Private Sub AppendTemplateNames(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.fzp())
                BeginTable()

                If varTask.Lookup.UserTemplateName <> String.Empty Then
                    AppendRow(ExportWizard.Strings2.hrn(), varTask.Lookup.UserTemplateName)
                Else
                    AppendRow(ExportWizard.Strings2.hrn(), ExportWizard.Strings2.fyq())
                End If

                If varTask.Lookup.DomainTemplateName <> String.Empty Then
                    AppendRow(ExportWizard.Strings2.hro(), varTask.Lookup.DomainTemplateName)
                Else
                    AppendRow(ExportWizard.Strings2.hro(), ExportWizard.Strings2.fyq())
                End If

                If varTask.Lookup.ColumnMappingTemplate <> String.Empty Then
                    AppendRow(ExportWizard.Strings2.hrp(), varTask.Lookup.ColumnMappingTemplate)
                Else
                    AppendRow(ExportWizard.Strings2.hrp(), ExportWizard.Strings2.fyq())
                End If

                ' The reference template is the only name here read from ItemOptions rather than
                ' Lookup.
                If varTask.ItemOptions.ReferenceTemplateName <> String.Empty Then
                    AppendRow(ExportWizard.Strings2.dik(), varTask.ItemOptions.ReferenceTemplateName)
                Else
                    AppendRow(ExportWizard.Strings2.hrq(), ExportWizard.Strings2.fyq())
                End If

                If varTask.Lookup.ColumnCreationOptionTemplateName <> String.Empty Then
                    AppendRow(ExportWizard.Strings2.dcs(), varTask.Lookup.ColumnCreationOptionTemplateName)
                Else
                    AppendRow(ExportWizard.Strings2.dcs(), ExportWizard.Strings2.fyq())
                End If
                If varTask.Lookup.PermissionMappingTemplate <> String.Empty Then
                    AppendRow(ExportWizard.Strings2.hrr(), varTask.Lookup.PermissionMappingTemplate)
                Else
                    AppendRow(ExportWizard.Strings2.hrr(), ExportWizard.Strings2.fyq())
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hrs(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the user-mapping section only when a user template is named. Loading comes before
        ''' BeginSection, and hasRule turns True only after the table is opened. A failed load
        ''' therefore writes nothing, and the Finally closes nothing.
        ''' </summary>
        Private Sub AppendUserMapping(ByVal varTask As TaskSettings)

            Dim hasRule As Boolean = False
            If varTask.Lookup.UserTemplateName <> String.Empty Then

                Try
                    ' The three Boolean arguments differ per caller: (True, False, False) here,
                    ' (False, True, False) for domains and (False, False, True) for permissions.
                    Dim userMapping As Pelvera.XPlica.UserMappingSettings = Pelvera.XPlica.UserMappingSettings.__n7c6805c69d6f2747d1d935f8(varTask.Lookup.UserTemplateName, True, False, False)

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hrk() & varTask.Lookup.UserTemplateName)
                    BeginMappingTable()
                    hasRule = True

                    ' The header row is written by hand: hqd() opens it, two heading lines follow,
                    ' and hrf() closes it.
                    mReport.AppendLine(ExportWizard.Strings2.hqd())
                    mReport.AppendLine(ExportWizard.Strings2.hrl())
                    mReport.AppendLine(ExportWizard.Strings2.hrm())
                    mReport.AppendLine(ExportWizard.Strings2.hrf())
                    mReport.AppendLine("")


                    ' Each entry gives a two-cell row, because AppendCells drops the empty middle
                    ' cells. An empty Source still gets its cell, while an empty Destination is
                    ' dropped.
                    For Each user As Pelvera.XPlica.MappingUsers In userMapping.PermissionsMapping.UsersList
                        AppendCells(user.Source, "", "", user.Destination)

                    Next

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hrb(), ex.Message)
                Finally

                    If hasRule Then
                        EndTable()
                        EndSection()
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Same structure as AppendUserMapping, reading DomainsList from a template loaded with the
        ''' domain flag set.
        ''' </summary>
        Private Sub AppendDomainMapping(ByVal varTask As TaskSettings)

            Dim hasRule As Boolean = False
            If varTask.Lookup.DomainTemplateName <> String.Empty Then

                Try
                    Dim domainMapping As Pelvera.XPlica.UserMappingSettings = Pelvera.XPlica.UserMappingSettings.__n7c6805c69d6f2747d1d935f8(varTask.Lookup.DomainTemplateName, False, True, False)

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hrh() & varTask.Lookup.DomainTemplateName)
                    BeginMappingTable()
                    hasRule = True

                    mReport.AppendLine(ExportWizard.Strings2.hqd())
                    mReport.AppendLine(ExportWizard.Strings2.hri())
                    mReport.AppendLine(ExportWizard.Strings2.hrj())
                    mReport.AppendLine(ExportWizard.Strings2.hrf())
                    mReport.AppendLine("")

                    For Each domain As Pelvera.XPlica.MappingDomains In domainMapping.PermissionsMapping.DomainsList
                        AppendCells(domain.Source, "", "", domain.Destination)
                    Next

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hrb(), ex.Message)
                Finally
                    If hasRule Then
                        EndTable()
                        EndSection()
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Same structure again, reading PermissionsList and logging with its own text hrg().
        ''' </summary>
        Private Sub AppendPermissionMapping(ByVal varTask As TaskSettings)
            Dim hasRule As Boolean = False
            If varTask.Lookup.PermissionMappingTemplate <> String.Empty Then

                Try
                    Dim permissionMapping As Pelvera.XPlica.UserMappingSettings = Pelvera.XPlica.UserMappingSettings.__n7c6805c69d6f2747d1d935f8(varTask.Lookup.PermissionMappingTemplate, False, False, True)

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hrc() & varTask.Lookup.PermissionMappingTemplate)
                    BeginMappingTable()
                    hasRule = True
                    mReport.AppendLine(ExportWizard.Strings2.hqd())
                    mReport.AppendLine(ExportWizard.Strings2.hrd())
                    mReport.AppendLine(ExportWizard.Strings2.hre())
                    mReport.AppendLine(ExportWizard.Strings2.hrf())
                    mReport.AppendLine("")
                    For Each permission As Pelvera.XPlica.MappingPermissions In permissionMapping.PermissionsMapping.PermissionsList
                        AppendCells(permission.Source, "", "", permission.Destination)
                    Next
                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hrg(), ex.Message)
                Finally
                    If hasRule Then
                        EndTable()
                        EndSection()
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Writes up to three mapping sections from one loaded template: folder system fields, file
        ''' system fields, and, when the template has columns, the column list. Each switch to a new
        ''' section closes the previous table and section inline and sets hasRule again. The Finally
        ''' then closes only the section that is open when the method ends or fails.
        ''' </summary>
        Private Sub AppendColumnMapping(ByVal varTask As TaskSettings)

            Dim hasRule As Boolean = False
            If varTask.Lookup.ColumnMappingTemplate <> String.Empty Then

                Try
                    Dim columnMapping As Pelvera.XPlica.MappingSettings = Pelvera.XPlica.MappingSettings.__n7c6805c69d6f2747d1d935f8(varTask.Lookup.ColumnMappingTemplate)

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hqo() & varTask.Lookup.ColumnMappingTemplate)
                    ' A second title block in the same section, placed under the template-name
                    ' title.
                    AppendSectionTitle(ExportWizard.Strings2.dcx())
                    BeginMappingTable()
                    hasRule = True

                    mReport.AppendLine(ExportWizard.Strings2.hqd())
                    mReport.AppendLine(ExportWizard.Strings2.hqp())
                    mReport.AppendLine(ExportWizard.Strings2.hqq())
                    mReport.AppendLine(ExportWizard.Strings2.hqr())
                    mReport.AppendLine(ExportWizard.Strings2.hqs())
                    mReport.AppendLine("")

                    ' Each Select writes a row of field label, mode text, value and alternate
                    ' value. AppendCells drops empty value cells, so rows can differ in length.
                    ' Example: DefaultName with an empty FolderName and a set AlternateFolderName
                    ' gives three cells: eev(), enh() and the alternate name. A value outside the
                    ' listed cases writes no row for that field.
                    Select Case columnMapping.MetadataSettings.FolderNameOption
                        Case Pelvera.XPlica.NameOptions.DefaultName
                            AppendCells(ExportWizard.Strings2.eev(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FolderName, columnMapping.MetadataSettings.AlternateFolderName)
                        Case Pelvera.XPlica.NameOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.eev(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FolderName, columnMapping.MetadataSettings.AlternateFolderName)
                        Case Pelvera.XPlica.NameOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.eev(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FolderName, columnMapping.MetadataSettings.AlternateFolderName)
                    End Select


                    Select Case columnMapping.MetadataSettings.FolderCreatedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CustomDate
                            AppendCells(ExportWizard.Strings2.eoh(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FolderCreatedDate, columnMapping.MetadataSettings.AlternateFolderCreatedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.eoh(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FolderCreatedDate, columnMapping.MetadataSettings.AlternateFolderCreatedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.eoh(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FolderCreatedDate, columnMapping.MetadataSettings.AlternateFolderCreatedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.SetToDefaultDate
                            ' For the default date, the value cell holds the fixed hqt() text
                            ' rather than a stored date; the alternate value still comes from the
                            ' settings.
                            AppendCells(ExportWizard.Strings2.eoh(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.hqt(), columnMapping.MetadataSettings.AlternateFolderCreatedDate)
                    End Select

                    Select Case columnMapping.MetadataSettings.FolderModifiedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CustomDate
                            AppendCells(ExportWizard.Strings2.eoi(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FolderModifiedDate, columnMapping.MetadataSettings.AlternateFolderModifiedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.eoi(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FolderModifiedDate, columnMapping.MetadataSettings.AlternateFolderModifiedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.eoi(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FolderModifiedDate, columnMapping.MetadataSettings.AlternateFolderModifiedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.SetToDefaultDate
                            AppendCells(ExportWizard.Strings2.eoi(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.hqt(), columnMapping.MetadataSettings.AlternateFolderModifiedDate)
                    End Select

                    Select Case columnMapping.MetadataSettings.FolderCreatedByOptions
                        Case Pelvera.XPlica.SystemUserUpdateOptions.CustomUser
                            AppendCells(ExportWizard.Strings2.ekc(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FolderCreatedBy, columnMapping.MetadataSettings.AlternateFolderCreatedBy)

                        Case Pelvera.XPlica.SystemUserUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.ekc(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FolderCreatedBy, columnMapping.MetadataSettings.AlternateFolderCreatedBy)

                        Case Pelvera.XPlica.SystemUserUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.ekc(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FolderCreatedBy, columnMapping.MetadataSettings.AlternateFolderCreatedBy)

                        Case Pelvera.XPlica.SystemUserUpdateOptions.Skip
                            ' Skip puts the fixed fdq() text in the value cell.
                            AppendCells(ExportWizard.Strings2.ekc(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.fdq(), columnMapping.MetadataSettings.AlternateFolderCreatedBy)
                    End Select


                    Select Case columnMapping.MetadataSettings.FolderModifiedByOptions
                        Case Pelvera.XPlica.SystemUserUpdateOptions.CustomUser
                            AppendCells(ExportWizard.Strings2.ekf(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FolderModifiedBy, columnMapping.MetadataSettings.AlternateFolderModifiedBy)

                        Case Pelvera.XPlica.SystemUserUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.ekf(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FolderModifiedBy, columnMapping.MetadataSettings.AlternateFolderModifiedBy)

                        Case Pelvera.XPlica.SystemUserUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.ekf(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FolderModifiedBy, columnMapping.MetadataSettings.AlternateFolderModifiedBy)
                        Case Pelvera.XPlica.SystemUserUpdateOptions.Skip
                            AppendCells(ExportWizard.Strings2.ekf(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.fdq(), columnMapping.MetadataSettings.AlternateFolderModifiedBy)
                    End Select


                    Select Case columnMapping.MetadataSettings.FolderContentTypeOption
                        Case Pelvera.XPlica.ContentTypeOptions.CustomContentType
                            AppendCells(ExportWizard.Strings2.eok(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FolderContentType, columnMapping.MetadataSettings.AlternateFolderContentType)

                        Case Pelvera.XPlica.ContentTypeOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.eok(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FolderContentType, columnMapping.MetadataSettings.AlternateFolderContentType)

                        Case Pelvera.XPlica.ContentTypeOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.eok(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FolderContentType, columnMapping.MetadataSettings.AlternateFolderContentType)

                        Case Pelvera.XPlica.ContentTypeOptions.Skip
                            ' Skip for folders uses hqu() as the value text; the file section uses
                            ' hqx() instead.
                            AppendCells(ExportWizard.Strings2.eok(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.hqu(), columnMapping.MetadataSettings.AlternateFolderContentType)
                    End Select


                    ' The folder table is complete. It is closed here and the file table opened,
                    ' so the two sit in separate sections.
                    EndTable()
                    EndSection()
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hqv())
                    BeginMappingTable()
                    hasRule = True

                    mReport.AppendLine(ExportWizard.Strings2.hqd())
                    mReport.AppendLine(ExportWizard.Strings2.hqp())
                    ' The file header row differs from the folder one only in its third line,
                    ' hqw() instead of hqq().
                    mReport.AppendLine(ExportWizard.Strings2.hqw())
                    mReport.AppendLine(ExportWizard.Strings2.hqr())
                    mReport.AppendLine(ExportWizard.Strings2.hqs())
                    mReport.AppendLine("")

                    Select Case columnMapping.MetadataSettings.FileNameOption
                        Case Pelvera.XPlica.NameOptions.DefaultName
                            ' File names use the same NameOptions mapping as folder names:
                            ' DefaultName shows enh() and UseExistingValue shows djy().
                            AppendCells(ExportWizard.Strings2.eev(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FileName, columnMapping.MetadataSettings.AlternateFileName)
                        Case Pelvera.XPlica.NameOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.eev(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FileName, columnMapping.MetadataSettings.AlternateFileName)
                        Case Pelvera.XPlica.NameOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.eev(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FileName, columnMapping.MetadataSettings.AlternateFileName)

                    End Select

                    Select Case columnMapping.MetadataSettings.FileCreatedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CustomDate
                            AppendCells(ExportWizard.Strings2.eoh(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FileCreatedDate, columnMapping.MetadataSettings.AlternateFileCreatedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.eoh(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FileCreatedDate, columnMapping.MetadataSettings.AlternateFileCreatedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.eoh(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FileCreatedDate, columnMapping.MetadataSettings.AlternateFileCreatedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.SetToDefaultDate
                            AppendCells(ExportWizard.Strings2.eoh(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.hqt(), columnMapping.MetadataSettings.AlternateFileCreatedDate)
                    End Select

                    Select Case columnMapping.MetadataSettings.FileModifiedDateOptions
                        Case Pelvera.XPlica.SystemDateUpdateOptions.CustomDate
                            AppendCells(ExportWizard.Strings2.eoi(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FileModifiedDate, columnMapping.MetadataSettings.AlternateFileModifiedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.eoi(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FileModifiedDate, columnMapping.MetadataSettings.AlternateFileModifiedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.eoi(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FileModifiedDate, columnMapping.MetadataSettings.AlternateFileModifiedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.SetToDefaultDate
                            AppendCells(ExportWizard.Strings2.eoi(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.hqt(), columnMapping.MetadataSettings.AlternateFileModifiedDate)
                    End Select

                    Select Case columnMapping.MetadataSettings.FileCreatedByOptions
                        Case Pelvera.XPlica.SystemUserUpdateOptions.CustomUser
                            AppendCells(ExportWizard.Strings2.ekc(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FileCreatedBy, columnMapping.MetadataSettings.AlternateFileCreatedBy)
                        Case Pelvera.XPlica.SystemUserUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.ekc(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FileCreatedBy, columnMapping.MetadataSettings.AlternateFileCreatedBy)
                        Case Pelvera.XPlica.SystemUserUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.ekc(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FileCreatedBy, columnMapping.MetadataSettings.AlternateFileCreatedBy)
                        Case Pelvera.XPlica.SystemUserUpdateOptions.Skip
                            AppendCells(ExportWizard.Strings2.ekc(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.fdq(), columnMapping.MetadataSettings.AlternateFileCreatedBy)
                    End Select

                    Select Case columnMapping.MetadataSettings.FileModifiedByOptions
                        Case Pelvera.XPlica.SystemUserUpdateOptions.CustomUser
                            AppendCells(ExportWizard.Strings2.ekf(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FileModifiedBy, columnMapping.MetadataSettings.AlternateFileModifiedBy)
                        Case Pelvera.XPlica.SystemUserUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.ekf(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FileModifiedBy, columnMapping.MetadataSettings.AlternateFileModifiedBy)
                        Case Pelvera.XPlica.SystemUserUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.ekf(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FileModifiedBy, columnMapping.MetadataSettings.AlternateFileModifiedBy)
                        Case Pelvera.XPlica.SystemUserUpdateOptions.Skip
                            AppendCells(ExportWizard.Strings2.ekf(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.fdq(), columnMapping.MetadataSettings.AlternateFileModifiedBy)
                    End Select

                    Select Case columnMapping.MetadataSettings.FileContentTypeOption
                        Case Pelvera.XPlica.ContentTypeOptions.CustomContentType
                            AppendCells(ExportWizard.Strings2.eok(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.FileContentType, columnMapping.MetadataSettings.AlternateFileContentType)
                        Case Pelvera.XPlica.ContentTypeOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.eok(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.FileContentType, columnMapping.MetadataSettings.AlternateFileContentType)
                        Case Pelvera.XPlica.ContentTypeOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.eok(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.FileContentType, columnMapping.MetadataSettings.AlternateFileContentType)
                        Case Pelvera.XPlica.ContentTypeOptions.Skip
                            AppendCells(ExportWizard.Strings2.eok(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.hqx(), columnMapping.MetadataSettings.AlternateFileContentType)
                    End Select

                    ' For the check-in comment row, CommentsFromFile shows the fixed fdt() text.
                    ' SkipActionIfNoCheckInComments shows the comments with euh() replaced by
                    ' hmy(), and AppendCells applies no further replacement.
                    Select Case columnMapping.MetadataSettings.CheckInCommentOption
                        Case Pelvera.XPlica.CheckInCommentOptions.DefaultComments
                            AppendCells(ExportWizard.Strings2.eof(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.CheckInComments, columnMapping.MetadataSettings.AlternateCheckInComments)
                        Case Pelvera.XPlica.CheckInCommentOptions.SkipComments
                            AppendCells(ExportWizard.Strings2.eof(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.CheckInComments, columnMapping.MetadataSettings.AlternateCheckInComments)
                        Case Pelvera.XPlica.CheckInCommentOptions.CommentsFromFile
                            AppendCells(ExportWizard.Strings2.eof(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.fdt(), columnMapping.MetadataSettings.AlternateCheckInComments)
                        Case Pelvera.XPlica.CheckInCommentOptions.SkipActionIfNoCheckInComments
                            Dim extentedCommentsString As String = columnMapping.MetadataSettings.CheckInComments.Replace(ExportWizard.Strings2.euh(), ExportWizard.Strings2.hmy())
                            AppendCells(ExportWizard.Strings2.eof(), ExportWizard.Strings2.eng(), extentedCommentsString, columnMapping.MetadataSettings.AlternateCheckInComments)
                    End Select

                    ' Case Else covers SetToDefaultDate and any other value, putting the fdt()
                    ' text in the value cell.
                    Select Case columnMapping.MetadataSettings.DiscussionBoardLastUpdatedDateOptions

                        Case Pelvera.XPlica.SystemDateUpdateOptions.CustomDate
                            AppendCells(ExportWizard.Strings2.fdo(), ExportWizard.Strings2.djy(), columnMapping.MetadataSettings.DiscussionBoardLastUpdatedDate, columnMapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseExistingValue
                            AppendCells(ExportWizard.Strings2.fdo(), ExportWizard.Strings2.enh(), columnMapping.MetadataSettings.DiscussionBoardLastUpdatedDate, columnMapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
                        Case Pelvera.XPlica.SystemDateUpdateOptions.UseSelectedColumns
                            AppendCells(ExportWizard.Strings2.fdo(), ExportWizard.Strings2.eng(), columnMapping.MetadataSettings.DiscussionBoardLastUpdatedDate, columnMapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
                        Case Else
                            AppendCells(ExportWizard.Strings2.fdo(), ExportWizard.Strings2.emz(), ExportWizard.Strings2.fdt(), columnMapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
                    End Select


                    ' With an empty column list, the file section stays the last one, and the
                    ' Finally closes it.
                    If columnMapping.ColumnMapping.columns.Count > 0 Then
                        EndTable()
                        EndSection()
                        BeginSection()
                        AppendSectionTitle(ExportWizard.Strings2.dcz())
                        BeginMappingTable()
                        hasRule = True

                        mReport.AppendLine(ExportWizard.Strings2.hqd())
                        mReport.AppendLine(ExportWizard.Strings2.hqy())
                        mReport.AppendLine(ExportWizard.Strings2.hqw())
                        mReport.AppendLine(ExportWizard.Strings2.hqz())
                        mReport.AppendLine("")

                        For Each column As Pelvera.XPlica.MappingColumns In columnMapping.ColumnMapping.columns
                            ' The arguments put the destination first, then the type, then the
                            ' source. The empty fourth cell is dropped, giving three cells per
                            ' column.
                            AppendCells(column.Destination, column.type, column.Source, "")
                        Next
                    End If

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hra(), ExportWizard.Strings2.hrb(), ex.Message)
                Finally
                    If hasRule Then
                        EndTable()
                        EndSection()
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Writes the reference-column section when a reference template is named. The section
        ''' opens before the rows are fetched, and each returned row becomes a line built from its
        ''' dih() and dik() columns.
        ''' </summary>
        Private Sub AppendReferenceColumns(ByVal varTask As TaskSettings)
            Dim hasRule As Boolean = False
            Dim listRuleSettings As New AppHost.DataSourceHelper()

            Try
                If varTask.ItemOptions.ReferenceTemplateName <> String.Empty Then
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hqc() & varTask.ItemOptions.ReferenceTemplateName)
                    BeginMappingTable()
                    hasRule = True

                    mReport.AppendLine(ExportWizard.Strings2.hqd())
                    mReport.AppendLine(ExportWizard.Strings2.hqm())
                    mReport.AppendLine(ExportWizard.Strings2.hqn())
                    mReport.AppendLine("")
                    ' The rows are fetched after the section and header row are written. If this
                    ' throws, the section keeps only its header, the Catch logs the error, and
                    ' the Finally still closes the section. A Nothing
                    ' or empty result also leaves just the header.
                    Dim rowsSections() As DataRow = listRuleSettings.GetMappings(varTask.ItemOptions.ReferenceTemplateName)

                    If rowsSections IsNot Nothing AndAlso rowsSections.Length > 0 Then
                        For Each section As DataRow In rowsSections
                            ' ToString on a DBNull value returns an empty string, so a null dik()
                            ' column drops the second cell and leaves a one-cell row.
                            AppendCells(section(ExportWizard.Strings2.dih()).ToString(), section(ExportWizard.Strings2.dik()).ToString(), "", "")
                        Next
                    End If
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hrb(), ex.Message)
            Finally

                If hasRule Then
                    EndTable()
                    EndSection()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Writes the column-creation section when a template is named. Each column becomes a row
        ''' whose third and fourth cells depend on sourceType.
        ''' </summary>
        Private Sub AppendColumnCreationOptions(ByVal varTask As TaskSettings)

            Dim columncreationoptionManager As Pelvera.XPlica.ColumnCreationOptionsmanager
            Dim hasRule As Boolean = False

            Try
                If varTask.Lookup.ColumnCreationOptionTemplateName <> String.Empty Then


                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hqg() & varTask.Lookup.ColumnCreationOptionTemplateName)
                    BeginMappingTable()
                    hasRule = True

                    mReport.AppendLine(ExportWizard.Strings2.hqd())
                    mReport.AppendLine(ExportWizard.Strings2.hqh())
                    mReport.AppendLine(ExportWizard.Strings2.hqi())
                    mReport.AppendLine(ExportWizard.Strings2.hqj())
                    mReport.AppendLine(ExportWizard.Strings2.hqk())

                    mReport.AppendLine("")
                    ' Loaded after the header row is written. A failed load leaves a header-only
                    ' section, which the Finally closes, and the Catch logs the error.
                    columncreationoptionManager = Pelvera.XPlica.ColumnCreationOptionsmanager.__n7c6805c69d6f2747d1d935f8(varTask.Lookup.ColumnCreationOptionTemplateName)
                    For Each column As Pelvera.XPlica.ColumnOptions In columncreationoptionManager.columnOption.columns
                        ' When sourceType equals fic(), sourceType itself is the third cell, and
                        ' the fourth joins the lookup list and value with hql(). When it equals
                        ' fil(), the third cell is fif() and the fourth is store name, group and
                        ' value joined with hql(). Example: store S, group G and value V give S &
                        ' hql() & G & hql() & V. Any other type gets fij() as the third cell and
                        ' just the value as the fourth.
                        If column.sourceType = ExportWizard.Strings2.fic() Then
                            AppendColumnOptionCells(column.SourceListUrl, column.sourceColumn, column.sourceType, column.TargetLookupList & ExportWizard.Strings2.hql() & column.TargetValue)
                        ElseIf column.sourceType = ExportWizard.Strings2.fil() Then
                            AppendColumnOptionCells(column.SourceListUrl, column.sourceColumn, ExportWizard.Strings2.fif(), column.TargetTermStoreName & ExportWizard.Strings2.hql() & column.TargetTermGroup & ExportWizard.Strings2.hql() & column.TargetValue)
                        Else
                            AppendColumnOptionCells(column.SourceListUrl, column.sourceColumn, ExportWizard.Strings2.fij(), column.TargetValue)
                        End If

                    Next

                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hrb(), ex.Message)
            Finally

                If hasRule Then
                    EndTable()
                    EndSection()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Writes the list-template section when a list creation template is named, with one row
        ''' per mapped pair. Its title prefix hqc() is the same one the reference-column section
        ''' uses.
        ''' </summary>
        Private Sub AppendListTemplateMapping(ByVal varTask As TaskSettings)

            Dim hasRule As Boolean = False
            Dim Templatemanager As Pelvera.XPlica.ListTemplateOptionsManager
            Dim listTemplateSource As New AppHost.DataSourceHelper()

            Try
                If varTask.Lookup.ListCreationOptionTemplateName <> String.Empty Then

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hqc() & varTask.Lookup.ListCreationOptionTemplateName)
                    BeginMappingTable()
                    hasRule = True

                    mReport.AppendLine(ExportWizard.Strings2.hqd())
                    mReport.AppendLine(ExportWizard.Strings2.hqe())
                    mReport.AppendLine(ExportWizard.Strings2.hqf())
                    ' Loaded after the header lines and before the blank line. A failed load
                    ' leaves a header-only section, which the Finally closes.
                    Templatemanager = Pelvera.XPlica.ListTemplateOptionsManager.__n7c6805c69d6f2747d1d935f8(varTask.Lookup.ListCreationOptionTemplateName)
                    mReport.AppendLine("")
                    ' Each pair gives a two-cell row: the source template, then the target
                    ' template.
                    For Each LT As Pelvera.XPlica.TemplatePair In Templatemanager.Templates.MappedTemplates

                        AppendCells(LT.SourceListTemplate, LT.TargetListTemplate, "", "")
                    Next

                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hrb(), ex.Message)
            Finally

                If hasRule Then
                    EndTable()
                    EndSection()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Writes one row for Approved or MajorVersion. Any other status leaves the table empty,
        ''' but the section is still written and closed.
        ''' </summary>
        Private Sub AppendDocumentStatus(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.hpx())
                BeginTable()

                Select Case varTask.FileOptions.DocumentStatus
                    Case Model.FileOptions.DocumentStatusOptions.Approved
                        AppendRow(ExportWizard.Strings2.hpy(), ExportWizard.Strings2.hpz())

                    Case Model.FileOptions.DocumentStatusOptions.MajorVersion
                        AppendRow(ExportWizard.Strings2.hpy(), ExportWizard.Strings2.hqa())

                End Select

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hqb(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Maps four versioning choices to a row under the hnd() label; any other value yields an
        ''' empty table.
        ''' </summary>
        Private Sub AppendDocumentVersioning(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.gqh())
                BeginTable()

                Select Case varTask.FileOptions.DocumentVersioning
                    Case Model.FileOptions.DocumentVersioningOptions.ReplaceAllVersions
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.gpj())

                    Case Model.FileOptions.DocumentVersioningOptions.DoNotOverwriteVersions
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hpt())

                    Case Model.FileOptions.DocumentVersioningOptions.ExportAsMajorVersion
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hpu())

                    Case Model.FileOptions.DocumentVersioningOptions.ExportAsMinorVersion
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hpv())

                End Select

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hpw(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' The row depends on the task family. Non-bulk types read FileOptions.VersionType, and
        ''' bulk types containing dql() read BulkExportVersion. In either family, an unmatched value
        ''' leaves the section without a row.
        ''' </summary>
        Private Sub AppendVersionOptions(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.ªю())
                BeginTable()

                If Not varTask.GetTaskType().Contains(ExportWizard.Strings2.dql()) Then

                    Select Case varTask.FileOptions.VersionType
                        Case Model.FileOptions.ExportVersionType.ExportAllAvailableVersion
                            AppendRow(ExportWizard.Strings2.hok(), ExportWizard.Strings2.hpk())

                        Case Model.FileOptions.ExportVersionType.VersionRange
                            ' The start and end of the range go to String.Format as arguments 0
                            ' and 1. Example: 2 and 5 give String.Format(hpl(), 2, 5).
                            AppendRow(ExportWizard.Strings2.hok(), String.Format(ExportWizard.Strings2.hpl(), varTask.FileOptions.VersionStartRange, varTask.FileOptions.VersionEndRange))

                        Case Model.FileOptions.ExportVersionType.ExportNVersions
                            ' Both N-version modes pass VersionNRange as argument 0 to their own
                            ' format string.
                            AppendRow(ExportWizard.Strings2.hok(), String.Format(ExportWizard.Strings2.hpm(), varTask.FileOptions.VersionNRange))

                        Case Model.FileOptions.ExportVersionType.ExportLastNMajorVersions
                            AppendRow(ExportWizard.Strings2.hok(), String.Format(ExportWizard.Strings2.hpn(), varTask.FileOptions.VersionNRange))

                        Case Model.FileOptions.ExportVersionType.CurrentVersion
                            AppendRow(ExportWizard.Strings2.hok(), ExportWizard.Strings2.hpo())
                    End Select
                Else

                    ' The bulk modes write fixed texts only; no counts or ranges are shown for
                    ' them.
                    Select Case varTask.BulkExportVersion.option
                        Case Model.BulkExportVersionOption.BulkExportVersion.export_last_nMajor_versions
                            AppendRow(ExportWizard.Strings2.hok(), ExportWizard.Strings2.hpp())

                        Case Model.BulkExportVersionOption.BulkExportVersion.export_nversions
                            AppendRow(ExportWizard.Strings2.hok(), ExportWizard.Strings2.hpq())

                        Case Model.BulkExportVersionOption.BulkExportVersion.export_all_available_versions
                            AppendRow(ExportWizard.Strings2.hok(), ExportWizard.Strings2.gwa())

                        Case Model.BulkExportVersionOption.BulkExportVersion.current_version
                            AppendRow(ExportWizard.Strings2.hok(), ExportWizard.Strings2.hpr())

                    End Select
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hps(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Three security modes, each writing one row under the hpg() label; other values give an
        ''' empty table.
        ''' </summary>
        Private Sub AppendBulkSecurityOptions(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.hpf())
                BeginTable()

                Select Case varTask.BulkExportSecurity.option
                    Case Model.BulkExportSecurityOption.BulkSecurity.UseParentsFolderSecurity
                        AppendRow(ExportWizard.Strings2.hpg(), ExportWizard.Strings2.hph())

                    Case Model.BulkExportSecurityOption.BulkSecurity.UseParentsItemSecurity
                        AppendRow(ExportWizard.Strings2.hpg(), ExportWizard.Strings2.hpi())

                    Case Model.BulkExportSecurityOption.BulkSecurity.UseUniquePermissionSettings
                        AppendRow(ExportWizard.Strings2.hpg(), ExportWizard.Strings2.hpj())

                End Select

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hpe(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the type row and the task name row. The inner Try logs any failure, and the outer
        ''' Finally closes the section, so the close runs even if the logging call itself throws.
        ''' </summary>
        Private Sub AppendTaskType(ByVal varTask As TaskSettings)
            Try
                Try
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.ddz())
                    BeginTable()
                    Dim strTaskType As String = varTask.GetTaskType()

                    ' Six known types each map to their own text. An unknown type writes no type
                    ' row, but the name row below still appears.
                    If strTaskType = ExportWizard.Strings2.eia() Then
                        AppendRow(ExportWizard.Strings2.hoy(), ExportWizard.Strings2.hoz())

                    ElseIf strTaskType = ExportWizard.Strings2.ªΕ() Then
                        AppendRow(ExportWizard.Strings2.hoy(), ExportWizard.Strings2.hpa())

                    ElseIf strTaskType = ExportWizard.Strings2.gvc() Then
                        AppendRow(ExportWizard.Strings2.hoy(), ExportWizard.Strings2.ү())

                    ElseIf strTaskType = ExportWizard.Strings2.gvd() Then
                        AppendRow(ExportWizard.Strings2.hoy(), ExportWizard.Strings2.ªΡ())

                    ElseIf strTaskType = ExportWizard.Strings2.ftm() Then
                        AppendRow(ExportWizard.Strings2.hoy(), ExportWizard.Strings2.hpb())

                    ElseIf strTaskType = ExportWizard.Strings2.ftn() Then
                        AppendRow(ExportWizard.Strings2.hoy(), ExportWizard.Strings2.hpc())
                    End If

                    ' The name comes from the loaded settings, not from mTaskName.
                    AppendRow(ExportWizard.Strings2.hpd(), varTask.GetTaskName())

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hpe(), ex.Message)
                End Try
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Writes the web-part section unless GetTaskType() equals ftn() or ftm(). Or evaluates
        ''' both Equals calls.
        ''' </summary>
        Private Sub AppendBulkWebPartOptions(ByVal varTask As TaskSettings)
            Try
                If Not (varTask.GetTaskType().Equals(ExportWizard.Strings2.ftn()) Or varTask.GetTaskType().Equals(ExportWizard.Strings2.ftm())) Then
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hbi())

                    BeginTable()

                    Select Case varTask.BulkWebParts.option
                        Case Model.BulkWebParts.WebPartOption.SkipMigrateWebParts
                            AppendRow(ExportWizard.Strings2.hov(), ExportWizard.Strings2.how())

                        Case Model.BulkWebParts.WebPartOption.MigrateWebParts
                            AppendRow(ExportWizard.Strings2.hov(), ExportWizard.Strings2.hox())

                    End Select
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hou(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Puts the source and destination credential rows in one section, used for bulk task
        ''' types.
        ''' </summary>
        Private Sub AppendBulkSiteCredentials(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.hor())
                BeginTable()
                AppendCredentialRow(ExportWizard.Strings2.hos(), varTask.SourceSite, varTask)
                AppendCredentialRow(ExportWizard.Strings2.hot(), varTask.DestinationSite, varTask)


            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hou(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Three user-info choices, each writing one row under hon(); other values leave the table
        ''' empty.
        ''' </summary>
        Private Sub AppendBulkUserOptions(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.hom())
                BeginTable()
                Select Case varTask.BulkImportUserOptions.option
                    Case Model.BulkImportUserInfoOptions.UserInfoOptions.MigrateNewUsers_UpdateExistingUsers

                        AppendRow(ExportWizard.Strings2.hon(), ExportWizard.Strings2.hoo())

                    Case Model.BulkImportUserInfoOptions.UserInfoOptions.UpdateExistingUsers
                        AppendRow(ExportWizard.Strings2.hon(), ExportWizard.Strings2.gui())

                    Case Model.BulkImportUserInfoOptions.UserInfoOptions.MigrateNewUsers

                        AppendRow(ExportWizard.Strings2.hon(), ExportWizard.Strings2.hop())

                End Select
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hoq(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Three overwrite choices. OverwriteVersion writes under hoj(), and the other two write
        ''' under hok().
        ''' </summary>
        Private Sub AppendBulkOverwriteOptions(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.hoi())
                BeginTable()
                Select Case varTask.BulkImportOverwrite.option
                    Case Model.BulkImportOverwrite.BulkImportVersion.OverwriteVersion

                        AppendRow(ExportWizard.Strings2.hoj(), ExportWizard.Strings2.gtw())
                    Case Model.BulkImportOverwrite.BulkImportVersion.DoNotOverwriteVersion
                        AppendRow(ExportWizard.Strings2.hok(), ExportWizard.Strings2.glz())

                    Case Model.BulkImportOverwrite.BulkImportVersion.MergeVersion
                        AppendRow(ExportWizard.Strings2.hok(), ExportWizard.Strings2.glx())

                End Select
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hol(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' Writes one row for the descendants option. The same option then steers the caller's
        ''' Contents_Only checks.
        ''' </summary>
        Private Sub AppendBulkGeneralSettings(ByVal varTask As TaskSettings)
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.gvx())
                BeginTable()

                Select Case varTask.BulkGeneralSettings.option
                    Case Model.BulkGeneralSettings.IncludeDescendants.IncludeDescendents
                        AppendRow(ExportWizard.Strings2.hoe(), ExportWizard.Strings2.guy())

                    Case Model.BulkGeneralSettings.IncludeDescendants.Contents_Only
                        AppendRow(ExportWizard.Strings2.hoe(), ExportWizard.Strings2.hof())

                    Case Model.BulkGeneralSettings.IncludeDescendants.MigrateTopFolderOnly
                        AppendRow(ExportWizard.Strings2.hoe(), ExportWizard.Strings2.hog())

                End Select

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hoh(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try
        End Sub

        ''' <summary>
        ''' For eia() tasks only, writes three fixed Strings2 lines inside the table. No task value
        ''' other than the type is read.
        ''' </summary>
        Private Sub AppendSiteStructureInfo(ByVal varTask As TaskSettings)
            If varTask.GetTaskType() = ExportWizard.Strings2.eia() Then

                Try
                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.fff())
                    BeginTable()

                    mReport.AppendLine(ExportWizard.Strings2.hoa())
                    mReport.AppendLine(ExportWizard.Strings2.hob())
                    mReport.AppendLine(ExportWizard.Strings2.hoc())

                Catch ex As Exception
                    Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hod(), ex.Message)
                Finally
                    EndTable()
                    EndSection()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Writes the web, list, folder and item rule sections in that order. Each one checks its
        ''' own settings object and has its own error handling, so a failure in one does not stop
        ''' the next.
        ''' </summary>
        Private Sub AppendMigrationRules(ByVal varTask As TaskSettings)
            AppendWebRules(varTask)
            AppendListRules(varTask)
            AppendFolderRules(varTask)
            AppendItemRules(varTask)
        End Sub

        ''' <summary>
        ''' Writes the web rule section when WebRuleSettings exists. Conditions are listed only when
        ''' ApplyMigrationCondition is True and at least one rule exists; otherwise a single hny()
        ''' row is written. The Finally repeats the Nothing test, so it closes only a section that
        ''' was opened.
        ''' </summary>
        Private Sub AppendWebRules(ByVal varTask As TaskSettings)
            Try
                If Not varTask.WebRuleSettings Is Nothing Then
                    Dim webRuleSettings As Model.WebRuleSettings = varTask.WebRuleSettings

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hnv())
                    BeginTable()


                    ' And evaluates both sides, so WebMetadataRules.Count is read even when
                    ' ApplyMigrationCondition is False.
                    If webRuleSettings.ApplyMigrationCondition And varTask.WebMetadataRules.Count > 0 Then
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hnn())
                        Dim sbRules As New StringBuilder()

                        For Each metadataRule As Model.MigrationRules In varTask.WebMetadataRules
                            ' Each rule's DisplayRule is formatted with hnf() and appended, with
                            ' no trimming of the start as in the column and view lists. Example:
                            ' three rules give three formatted pieces in list order.
                            sbRules.AppendFormat(ExportWizard.Strings2.hnf(), metadataRule.DisplayRule)
                        Next

                        AppendRow(ExportWizard.Strings2.hng(), sbRules.ToString())

                        ' Picks hnw() or hnx() under the hnh() label, depending on
                        ' MigrateIfRuleSatisfied.
                        If webRuleSettings.MigrateIfRuleSatisfied Then
                            AppendRow(ExportWizard.Strings2.hnh(), ExportWizard.Strings2.hnw())
                        Else
                            AppendRow(ExportWizard.Strings2.hnh(), ExportWizard.Strings2.hnx())
                        End If
                    Else
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hny())

                    End If
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hnz(), ex.Message)
            Finally
                If Not varTask.WebRuleSettings Is Nothing Then
                    EndTable()
                    EndSection()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Same structure as AppendWebRules for lists, with hns()/hnt() for the two outcomes and
        ''' hnu() when no conditions apply.
        ''' </summary>
        Private Sub AppendListRules(ByVal varTask As TaskSettings)

            Try
                If Not varTask.ListRuleSettings Is Nothing Then
                    Dim listRuleSettings As Model.ListRuleSettings = varTask.ListRuleSettings

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hnr())
                    BeginTable()


                    If listRuleSettings.ApplyMigrationCondition And varTask.ListMetadataRules.Count > 0 Then
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hnn())
                        Dim sbRules As New StringBuilder()

                        For Each metadataRule As Model.MigrationRules In varTask.ListMetadataRules
                            sbRules.AppendFormat(ExportWizard.Strings2.hnf(), metadataRule.DisplayRule)
                        Next

                        AppendRow(ExportWizard.Strings2.hng(), sbRules.ToString())

                        If listRuleSettings.MigrateIfRuleSatisfied Then
                            AppendRow(ExportWizard.Strings2.hnh(), ExportWizard.Strings2.hns())
                        Else
                            AppendRow(ExportWizard.Strings2.hnh(), ExportWizard.Strings2.hnt())
                        End If
                    Else
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hnu())
                    End If
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hnl(), ex.Message)
            Finally
                If Not varTask.ListRuleSettings Is Nothing Then
                    EndTable()
                    EndSection()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Same structure for folders, with hno()/hnp() and hnq().
        ''' </summary>
        Private Sub AppendFolderRules(ByVal varTask As TaskSettings)
            Try
                If Not varTask.FolderRuleSettings Is Nothing Then
                    Dim folderRuleSettings As Model.FolderRuleSettings = varTask.FolderRuleSettings

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hnm())
                    BeginTable()

                    If folderRuleSettings.ApplyMigrationCondition And varTask.FolderMetadataRules.Count > 0 Then
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hnn())
                        Dim sbRules As New StringBuilder()

                        For Each metadataRule As Model.MigrationRules In varTask.FolderMetadataRules
                            sbRules.AppendFormat(ExportWizard.Strings2.hnf(), metadataRule.DisplayRule)
                        Next

                        AppendRow(ExportWizard.Strings2.hng(), sbRules.ToString())

                        If folderRuleSettings.MigrateIfRuleSatisfied Then
                            AppendRow(ExportWizard.Strings2.hnh(), ExportWizard.Strings2.hno())
                        Else
                            AppendRow(ExportWizard.Strings2.hnh(), ExportWizard.Strings2.hnp())
                        End If
                    Else
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hnq())
                    End If
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hnl(), ex.Message)
            Finally
                If Not varTask.FolderRuleSettings Is Nothing Then
                    EndTable()
                    EndSection()
                End If
            End Try


        End Sub

        ''' <summary>
        ''' Same structure for items, except that the applied-conditions row uses hne() where the
        ''' others use hnn().
        ''' </summary>
        Private Sub AppendItemRules(ByVal varTask As TaskSettings)
            Try
                If Not varTask.ItemRuleSettings Is Nothing Then
                    Dim itemRuleSettings As Model.ItemRuleSettings = varTask.ItemRuleSettings

                    BeginSection()
                    AppendSectionTitle(ExportWizard.Strings2.hnc())
                    BeginTable()

                    If itemRuleSettings.ApplyMigrationCondition And varTask.ItemMetadataRules.Count > 0 Then
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hne())
                        Dim sbRules As New StringBuilder()

                        For Each metadataRule As Model.MigrationRules In varTask.ItemMetadataRules
                            sbRules.AppendFormat(ExportWizard.Strings2.hnf(), metadataRule.DisplayRule)
                        Next

                        AppendRow(ExportWizard.Strings2.hng(), sbRules.ToString())

                        If itemRuleSettings.MigrateIfRuleSatisfied Then
                            AppendRow(ExportWizard.Strings2.hnh(), ExportWizard.Strings2.hni())
                        Else
                            AppendRow(ExportWizard.Strings2.hnh(), ExportWizard.Strings2.hnj())
                        End If

                    Else
                        AppendRow(ExportWizard.Strings2.hnd(), ExportWizard.Strings2.hnk())
                    End If
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hnl(), ex.Message)
            Finally
                If Not varTask.ItemRuleSettings Is Nothing Then
                    EndTable()
                    EndSection()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Writes the item action, its existing-item rule and the reference-template rows, then one
        ''' attachment row. The existing-item and reference rows appear only for UseExistingWebItem.
        ''' </summary>
        Private Sub AppendItemOptions(ByVal varTask As TaskSettings)

            Dim strItemAction As String = ""
            Try
                BeginSection()
                AppendSectionTitle(ExportWizard.Strings2.gog())
                BeginTable()

                If varTask.ItemOptions.ItemAction = Model.ItemActionOptions.UseExistingWebItem Then
                    AppendRow(ExportWizard.Strings2.hmm(), ExportWizard.Strings2.fsj())

                    ' MergeItems gives hmn(), OverwriteItems gives hmo(), and every other value
                    ' gives hmp().
                    If varTask.ItemOptions.Option = Model.ItemOptions.ExistingItemSettingsOptions.MergeItems Then
                        strItemAction = ExportWizard.Strings2.hmn()
                    ElseIf varTask.ItemOptions.Option = Model.ItemOptions.ExistingItemSettingsOptions.OverwriteItems Then
                        strItemAction = ExportWizard.Strings2.hmo()
                    Else
                        strItemAction = ExportWizard.Strings2.hmp()
                    End If

                    AppendRow(ExportWizard.Strings2.hmq(), strItemAction)
                    ' The reference template name is shown only when ReferenceColumnOption is
                    ' Use_Template.
                    If varTask.ItemOptions.ReferenceColumnOption = Model.ReferenceColumnOption.Use_Template Then
                        AppendRow(ExportWizard.Strings2.hmr(), ExportWizard.Strings2.hms())
                        AppendRow(ExportWizard.Strings2.hmt(), varTask.ItemOptions.ReferenceTemplateName)
                    End If
                Else
                    AppendRow(ExportWizard.Strings2.hmm(), ExportWizard.Strings2.hmu())

                End If


                ' Migrate and Skip have fixed texts. Any other attachment option shows
                ' AlternateFileNameTag after replacing euh() with hmy() and eui() with hmz().
                If varTask.AttachmentSettings.AttachmentOption = Model.MigrateAttachmentOptions.MigrateAttachments Then
                    AppendRow(ExportWizard.Strings2.hmv(), ExportWizard.Strings2.hmw())
                ElseIf varTask.AttachmentSettings.AttachmentOption = Model.MigrateAttachmentOptions.SkipAttachments Then
                    AppendRow(ExportWizard.Strings2.hmv(), ExportWizard.Strings2.hmx())
                Else
                    Dim altDName As String = varTask.ItemOptions.AlternateFileNameTag
                    altDName = altDName.Replace(ExportWizard.Strings2.euh(), ExportWizard.Strings2.hmy())
                    altDName = altDName.Replace(ExportWizard.Strings2.eui(), ExportWizard.Strings2.hmz())
                    AppendRow(ExportWizard.Strings2.hna(), altDName)
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hnb(), ex.Message)
            Finally
                EndTable()
                EndSection()
            End Try

        End Sub

        ''' <summary>
        ''' Builds a summary with one part for the source site followed by one for the destination.
        ''' Each part is a prefix, the site's UserContextName and hmg(), and SaveCredential picks
        ''' the prefix: jpx() or hmh() for the source, hmi() or hmj() for the destination. Example:
        ''' with the source saved and the destination not, the result is jpx() &amp; source name
        ''' &amp; hmg() &amp; hmj() &amp; destination name &amp; hmg(). Any exception discards the
        ''' partial text and returns an empty string.
        ''' </summary>
        Private Function pelveraConnectString(ByVal varTask As TaskSettings) As String
            Dim strReturn As String = String.Empty

            Try

                If varTask.SourceSite.SaveCredential Then
                    strReturn += ExportWizard.Strings2.jpx() & varTask.SourceSite.UserContextName & ExportWizard.Strings2.hmg()

                Else
                    strReturn += ExportWizard.Strings2.hmh() & varTask.SourceSite.UserContextName & ExportWizard.Strings2.hmg()

                End If

                If varTask.DestinationSite.SaveCredential Then
                    strReturn += ExportWizard.Strings2.hmi() & varTask.DestinationSite.UserContextName & ExportWizard.Strings2.hmg()

                Else
                    strReturn += ExportWizard.Strings2.hmj() & varTask.DestinationSite.UserContextName & ExportWizard.Strings2.hmg()

                End If

            Catch ex As Exception
                strReturn = String.Empty
                Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.hmk(), ExportWizard.Strings2.hml(), ex.Message)

            End Try

            Return strReturn
        End Function

        ''' <summary>
        ''' Writes one credential row for the given site under the sitem label. For scheduled tasks,
        ''' Office365 sites show hmb(), saved credentials show the quoted user context name, and any
        ''' other site shows the schedule's UserName between hme() and hmf(). For unscheduled tasks
        ''' the row shows fsi(), unless credentials are saved, in which case it shows the quoted
        ''' name.
        ''' </summary>
        Private Function AppendCredentialRow(ByVal sitem As String, ByVal siteDetails As SiteDetails, ByVal varTask As TaskSettings) As String

            If varTask.ScheduleSettings.EnableSchedule Then

                If siteDetails.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Office365 Then
                    ' With the skip flag True, the hmb() text reaches the report without the
                    ' Replace passes.
                    AppendRow(sitem, ExportWizard.Strings2.hmb(), False, True)

                Else

                    If siteDetails.SaveCredential Then
                        ' The user context name goes through
                        ' CsvFormatter.Quotes before being wrapped in hmc()
                        ' and hmd(). The skip flag is False, so AppendRow's Replace calls then run
                        ' over the whole wrapped string.
                        AppendRow(sitem, ExportWizard.Strings2.hmc() & RemotingHelpers.CsvFormatter.Quotes(siteDetails.UserContextName) & ExportWizard.Strings2.hmd())

                    ElseIf siteDetails.UseCurrentlyLoggedOnUser Then
                        ' Both remaining branches write the schedule user name, whatever
                        ' UseCurrentlyLoggedOnUser holds.
                        AppendRow(sitem, ExportWizard.Strings2.hme() & varTask.ScheduleSettings.UserName & ExportWizard.Strings2.hmf())

                    Else
                        AppendRow(sitem, ExportWizard.Strings2.hme() & varTask.ScheduleSettings.UserName & ExportWizard.Strings2.hmf())

                    End If

                End If

            Else

                ' Without a schedule, Office365 sites and unsaved credentials both give the fixed
                ' fsi() text; only saved credentials show a name.
                If siteDetails.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Office365 Then
                    AppendRow(sitem, ExportWizard.Strings2.fsi())

                ElseIf siteDetails.SaveCredential Then
                    AppendRow(sitem, ExportWizard.Strings2.hmc() & RemotingHelpers.CsvFormatter.Quotes(siteDetails.UserContextName) & ExportWizard.Strings2.hmd())

                ElseIf varTask.SourceSite.UseCurrentlyLoggedOnUser Then
                    AppendRow(sitem, ExportWizard.Strings2.fsi())

                Else
                    AppendRow(sitem, ExportWizard.Strings2.fsi())

                End If

            End If

        End Function

    End Class
End Namespace
