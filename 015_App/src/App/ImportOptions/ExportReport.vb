' Renders the saved settings of one export task as an HTML report and shows it in a WebBrowser
' control, and can also save it to disk. Export creates the shared StringBuilder, appends the page
' header markup, loads the task and appends one collapsible table section per settings group. It
' then appends the footer, hands the markup to the browser and discards the builder. Every Write
' helper appends to that single builder, so they only work between ValidateHTML and
' WriteFooterInBrowser. Each section has the same shape: table start, collapsible header, body
' start, label/value rows, then body end and table end.
Imports System.Text
Imports App.Strings
Imports Pelvera.SPListX

Namespace App.ImportOptions
''' <summary>
''' Callers pass the title, breadcrumb and list name that LoadTask uses to find the task, plus the
''' browser that shows the result. When IsHtmlSetting is True, FileName must be set before Export,
''' because the body is written to that path during the same run.
''' </summary>
Public Class ExportReport

    Private m_FileName As String = String.Empty
    ''' <summary>
    ''' Selects the output mode. True also writes the report to m_FileName and leaves out the
    ''' selected search results section; False only fills the browser.
    ''' </summary>
    Private m_IsHtmlSetting As Boolean = False
    Private m_Title As String
    Private m_BreadCrumb As String
    ''' <summary>
    ''' Receives the finished markup: WriteFooterInBrowser assigns the whole document to its
    ''' DocumentText in one step.
    ''' </summary>
    Private m_WebBrowser As System.Windows.Forms.WebBrowser
    Private m_ListName As String
    Private m_CancelLoad As Boolean
    ''' <summary>
    ''' Filled during WriteTargetSettingsHtml from the loaded task's credentials, so it holds the
    ''' value from the most recent Export. It is reset to empty before each load.
    ''' </summary>
    Private m_TaskAccountName As String
    ''' <summary>
    ''' Builds the whole report. ValidateHTML creates it and WriteFooterInBrowser sets it to
    ''' Nothing, so it exists only for one Export call, and every Write helper assumes it is not
    ''' Nothing.
    ''' </summary>
    Private m_Sb As StringBuilder

#Region "Get Targetsettings Details"
    ''' <summary>
    ''' Only stores the arguments; nothing is loaded until Export, so the browser and the names must
    ''' still be valid when Export runs.
    ''' </summary>
    Public Sub New(ByVal pTitle As String, ByVal pBreadCrumb As String, ByVal pControlname As System.Windows.Forms.WebBrowser, ByVal pListName As String, Optional ByVal IsHtmlSetting As Boolean = False)
        m_Title = pTitle
        m_BreadCrumb = pBreadCrumb
        m_WebBrowser = pControlname
        m_ListName = pListName
        m_IsHtmlSetting = IsHtmlSetting
    End Sub
    ''' <summary>
    ''' Runs the report in a fixed order: header, settings body, footer. If the builder cannot be
    ''' created, nothing is appended and the browser is left untouched. WriteTargetSettingsHtml
    ''' catches errors from the body itself, so the footer and the browser update still happen after
    ''' a failed section.
    ''' </summary>
    Public Sub Export()
        If ValidateHTML() Then
            WriteHeadersOfTargetSettingsHtml()
            WriteTargetSettingsHtml()
            WriteFooterInBrowser()
        End If
    End Sub
    Public Property CancelLoad() As Boolean
        Get
            Return m_CancelLoad
        End Get
        Set(ByVal value As Boolean)
            m_CancelLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Export overwrites this during the body step, so a value set beforehand does not survive an
    ''' Export call.
    ''' </summary>
    Public Property TaskAccountName() As String
        Get
            Return m_TaskAccountName
        End Get
        Set(ByVal value As String)
            m_TaskAccountName = value
        End Set
    End Property
    ''' <summary>
    ''' Path used only in HTML-setting mode. File.WriteAllText replaces any existing file at that
    ''' path. An empty or invalid path makes it throw, which WriteTargetSettingsHtml catches and
    ''' logs, so the browser still receives the report.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal value As String)
            m_FileName = value
        End Set
    End Property
    ''' <summary>
    ''' Prepares a fresh StringBuilder, and the returned flag tells Export whether writing may
    ''' start. A failure is logged and yields False, so Export appends nothing.
    ''' </summary>
    Private Function ValidateHTML() As Boolean
        Dim value As Boolean = False

        Try
            m_Sb = New StringBuilder()
            value = True
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.DecodeAt77782Len16(), StringTable.DecodeAt58082Len26(), ex.Message)
        End Try
        Return value
    End Function
    ''' <summary>
    ''' Appends the fixed opening markup of the page, one table string per line. None of it depends
    ''' on the task, so it is written before the task is loaded.
    ''' </summary>
    Private Sub WriteHeadersOfTargetSettingsHtml()
        m_Sb.AppendLine(StringTable.DecodeAt57670Len12())
        m_Sb.AppendLine(StringTable.DecodeAt57188Len12())
        m_Sb.AppendLine(StringTable.DecodeAt56856Len14())
        m_Sb.AppendLine(StringTable.DecodeAt56608Len82())
        m_Sb.AppendLine(StringTable.DecodeAt54862Len104())
        m_Sb.AppendLine(StringTable.DecodeAt53232Len54())
        m_Sb.AppendLine(StringTable.DecodeAt52548Len82())
        m_Sb.AppendLine(StringTable.DecodeAt51378Len218())
        m_Sb.AppendLine(StringTable.DecodeAt47676Len62())
        m_Sb.AppendLine(StringTable.DecodeAt46526Len36())
        m_Sb.AppendLine(StringTable.DecodeAt45660Len38())
        m_Sb.AppendLine(StringTable.DecodeAt45152Len40())
        m_Sb.AppendLine(StringTable.DecodeAt44730Len16())
        m_Sb.AppendLine(StringTable.DecodeAt44540Len14())
    End Sub
    ''' <summary>
    ''' Emits the clickable heading of a section, with pTitle placed between two fixed markup
    ''' fragments. pTitle goes in as given, without the replacements WriteGridRow applies to values.
    ''' </summary>
    Private Sub WriteCollapsibleHeader(ByVal pTitle As String)
        m_Sb.AppendLine(StringTable.DecodeAt42538Len134())
        m_Sb.AppendLine(StringTable.DecodeAt40262Len130() & pTitle & StringTable.DecodeAt38294Len36())
        m_Sb.AppendLine(StringTable.DecodeAt27080Len16())
    End Sub
    ''' <summary>
    ''' Opens a section table. Each caller pairs it with WriteTableEndTag, usually from a Finally
    ''' block so the markup stays balanced when a row throws.
    ''' </summary>
    Private Sub WriteTableStartTag()
        m_Sb.AppendLine(StringTable.DecodeAt40380Len6())
    End Sub
    ''' <summary>
    ''' Loads the task and writes its sections in report order. The section list depends on the task
    ''' type. List tasks get the source-site block and other types get the site block. Search tasks
    ''' add the search rule and search site blocks. A search task gets only the metadata options
    ''' block, where other types also get the column block first. Any exception that escapes a
    ''' section lands in the outer handler, which skips the remaining sections, the closing markup
    ''' and the file write.
    ''' </summary>
    Private Sub WriteTargetSettingsHtml()
        Dim task As Exporting.Model.TaskSettings = Nothing
        Try
            ' Opening wrapper for the body. Its counterpart is appended after all sections and
            ' before the optional file write.
            m_Sb.AppendLine(StringTable.DecodeAt44378Len12())
            Try
                ' Cleared first so that a failed load does not leave the account name from an
                ' earlier export.
                m_TaskAccountName = String.Empty
                ' If LoadTask throws, task stays Nothing, and only the error row below plus the
                ' closing wrapper reach the report.
                task = Exporting.Model.TaskSettings.LoadTask(m_Title, m_BreadCrumb, m_ListName)
                ' GetUserCredentials handles its own errors and returns an empty string on
                ' failure, so a problem reading credentials does not skip the sections.
                m_TaskAccountName = GetUserCredentials(task)
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.DecodeAt77782Len16(), StringTable.DecodeAt5840Len12(), ex.Message)
                ' The exception message is placed in the report itself, between two fixed
                ' fragments, so the reader sees why the settings are missing.
                m_Sb.AppendLine(StringTable.DecodeAt44294Len60() & ex.Message & StringTable.DecodeAt37282Len26())
            End Try
            If task IsNot Nothing Then
                WriteSourceSiteSettings(task)
                WriteSiteSettings(task)
                If task.TaskType() = StringTable.SearchTaskType() Then
                    WriteSearchRulesSourceSiteSettings(task)
                End If
                ' VB's Or evaluates both operands, so SearchOptions.SearchBy is read for every
                ' task type. The batch block is written for the task type named by that table
                ' string, or for any task whose search mode is Batch.
                If task.TaskType() = StringTable.DecodeAt118202Len8() Or task.SearchOptions.SearchBy = Exporting.Model.SearchOptions.SearchOptionsType.Batch Then
                    WriteBatchTaskSettings(task)
                End If
                If task.TaskType() = StringTable.SearchTaskType() Then
                    WriteSearchSiteSettings(task)
                End If
                ' Written for every loaded task, between the search blocks and the metadata
                ' blocks.
                WriteResultFileConfigSettings(task)
                ' Search tasks skip the export column block; every other type gets it immediately
                ' before the metadata options block.
                If task.TaskType() = StringTable.SearchTaskType() Then
                    WriteExportMetadataOptions(task)
                Else
                    WriteExportColumnSettings(task)
                    WriteExportMetadataOptions(task)
                End If
                WriteVersionConfiguration(task)
                WriteTargetSettings(task)
                WriteDescriptiveRuleSettings(task)
                WriteTargetFilesSettings(task)
                WriteFolderStructureSettings(task)
                WriteTargetSiteSettings(task)
                WriteMetadataFileSettings(task)
                WriteMetadataSelectionSettings(task)
                ' The selected search results block is left out in HTML-setting mode, so the saved
                ' file and the browser-only report differ by that section.
                If Not m_IsHtmlSetting Then
                    WriteSelectedSearchResults(task)
                End If
            End If
            m_Sb.AppendLine(StringTable.DecodeAt43512Len14())
            ' The file receives the builder's contents at this point. That text does not yet
            ' include the footer text that WriteFooterInBrowser appends afterwards.
            If m_IsHtmlSetting Then
                System.IO.File.WriteAllText(m_FileName, m_Sb.ToString())
            End If
        Catch ex As Exception
            ' Catches anything a section did not handle itself. Export still goes on to the footer
            ' and the browser update afterwards.
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.DecodeAt77782Len16(), StringTable.DecodeAt5840Len12(), ex.Message)
        Finally
            task = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Appends one two-cell row: a label cell and a value cell. Unless doesnotReplaceValue is True,
    ''' two fixed substrings in pValue are swapped for replacement strings before insertion; the
    ''' OnlineFedAuth rows pass True. IsRow selects a different value-cell wrapper. Otherwise the
    ''' batch file label gets its own wrapper. A Nothing pValue throws at the first Replace, and the
    ''' exception reaches the calling section's handler.
    ''' </summary>
    Private Overloads Sub WriteGridRow(ByVal pLabel As String, ByVal pValue As String, Optional ByVal IsRow As Boolean = False, Optional ByVal doesnotReplaceValue As Boolean = False)
        m_Sb.AppendLine(StringTable.TableRowStart())
        m_Sb.AppendLine(StringTable.DecodeAt53442Len60() & pLabel & StringTable.DecodeAt33034Len18())
        If Not doesnotReplaceValue Then
            pValue = pValue.Replace(StringTable.DecodeAt40Len2(), StringTable.DecodeAt32930Len8())
            pValue = pValue.Replace(StringTable.DecodeAt62Len2(), StringTable.DecodeAt71232Len8())
        End If
        If IsRow Then
            m_Sb.AppendLine(StringTable.DecodeAt32522Len74() & pValue & StringTable.DecodeAt31278Len18())
        Else
            ' This label is the one WriteBatchTaskSettings uses for the file name, so only that
            ' row gets this value wrapper. It ends with the same closing fragment as the IsRow
            ' case.
            If pLabel = StringTable.DecodeAt31020Len42() Then
                m_Sb.AppendLine(StringTable.DecodeAt30200Len56() & pValue & StringTable.DecodeAt31278Len18())
            Else
                m_Sb.AppendLine(StringTable.DecodeAt28528Len12() & pValue & StringTable.DecodeAt27934Len10())
            End If
        End If
        m_Sb.AppendLine(StringTable.TableRowEnd())
        m_Sb.AppendLine("")
    End Sub
    ''' <summary>
    ''' Opens the section body. The matching WriteTBodyEndTag is emitted by the same helpers that
    ''' emit WriteTableEndTag, just before it.
    ''' </summary>
    Private Sub WriteTBodyStartTag()
        m_Sb.AppendLine(StringTable.DecodeAt37328Len180())
    End Sub
    Private Sub WriteTBodyEndTag()
        m_Sb.AppendLine(StringTable.DecodeAt27078Len18())
    End Sub
    ''' <summary>
    ''' Permission section. It appears only when the task both creates a metadata file and has
    ''' permissions enabled. isExportText records whether the opening tags were written, so the
    ''' Finally block closes only what was opened. When permission export is off, a single row says
    ''' so. Otherwise there is one row per permission scope, followed by format, inherited-column
    ''' and membership-file rows.
    ''' </summary>
    Private Sub WriteTargetSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Dim isExportText As Boolean = False
        Try
            ' And evaluates both flags, so both Metadata and PermissionOptions are read even when
            ' the first flag is False.
            If pTask.Metadata.CreateMetadataFile And pTask.PermissionOptions.IsPermission Then
                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.DecodeAt64906Len36())
                WriteTBodyStartTag()
                isExportText = True
                If pTask.PermissionOptions.DonotExportPermission Then
                    WriteGridRow(StringTable.DecodeAt26416Len26(), StringTable.DecodeAt25734Len50())
                Else
                    WriteGridRow(StringTable.DecodeAt26416Len26(), StringTable.DecodeAt5150Len36())
                    ' IIf evaluates both branch strings and returns Object, which reaches
                    ' WriteGridRow's String parameter through implicit conversion. The first
                    ' string is shown when the flag is set and UncheckedMark when it is clear;
                    ' every flag row in this class follows that pattern.
                    WriteGridRow(StringTable.DecodeAt24056Len44(), IIf(pTask.PermissionOptions.ExportSitePermissions, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    WriteGridRow(StringTable.DecodeAt23360Len44(), IIf(pTask.PermissionOptions.ExportListPermissions, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    WriteGridRow(StringTable.DecodeAt22728Len54(), IIf(pTask.PermissionOptions.ExportItemPermissions, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    ' RoleUserFormat wins when both format flags are set. When neither is set, no
                    ' format row is written.
                    If pTask.PermissionOptions.RoleUserFormat Then
                        WriteGridRow(StringTable.DecodeAt21876Len34(), StringTable.DecodeAt21402Len36())
                    ElseIf pTask.PermissionOptions.UserRoleFormat Then
                        WriteGridRow(StringTable.DecodeAt21876Len34(), StringTable.DecodeAt20850Len36())
                    End If
                    ' The row is written in either branch, with its mark taken from
                    ' CreateInheritedColumn.
                    If pTask.PermissionOptions.CreateInheritedColumn Then
                        WriteGridRow(StringTable.DecodeAt8652Len50(), IIf(pTask.PermissionOptions.CreateInheritedColumn, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    Else
                        WriteGridRow(StringTable.DecodeAt8652Len50(), IIf(pTask.PermissionOptions.CreateInheritedColumn, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    End If
                    If pTask.PermissionOptions.CreateMembersipFile Then
                        WriteGridRow(StringTable.DecodeAt19734Len96(), IIf(pTask.PermissionOptions.CreateMembersipFile, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                        ' Declared as Object and passed to WriteGridRow's String parameter. With
                        ' UseListPathForMetadata the row shows a fixed text; otherwise it shows
                        ' the configured export path, with the value replacements applied.
                        Dim MetadatfilePath As Object
                        If pTask.Metadata.UseListPathForMetadata Then
                            MetadatfilePath = StringTable.DecodeAt36846Len184()
                        Else
                            MetadatfilePath = pTask.Metadata.MetadataFileExportPath
                        End If
                        WriteGridRow(StringTable.DecodeAt14940Len88(), MetadatfilePath)
                    Else
                        WriteGridRow(StringTable.DecodeAt19734Len96(), IIf(pTask.PermissionOptions.CreateMembersipFile, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    End If
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt13128Len46(), ex.Message)
        Finally
            ' Closing tags are emitted only when the opening ones were, which keeps tables
            ' balanced when the section is skipped.
            If isExportText Then
                WriteTBodyEndTag()
                WriteTableEndTag()
            End If

        End Try
    End Sub
    Private Sub WriteTableEndTag()
        m_Sb.AppendLine(StringTable.DecodeAt33034Len8())
    End Sub
    ''' <summary>
    ''' Physical-file section, shown only when ExportPhysicalFile is set. With packaging on,
    ''' document-set packaging takes precedence over file-version packaging; if neither is set, the
    ''' section has a heading but no rows. With packaging off, a single fixed row is written.
    ''' </summary>
    Private Sub WriteTargetFilesSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Dim isExportText As Boolean = False
        Try
            If pTask.FileOptions.ExportPhysicalFile Then
                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.DecodeAt12454Len52())
                WriteTBodyStartTag()
                isExportText = True
                If pTask.CompressionSettings.EnablePackaging Then
                    If pTask.CompressionSettings.EnableDocumentSetPackaging Then
                        WriteGridRow(StringTable.DecodeAt11854Len62(), StringTable.DecodeAt10600Len26())
                    ElseIf pTask.CompressionSettings.EnableFileVersionPackaging Then
                        WriteGridRow(StringTable.DecodeAt11854Len62(), StringTable.DecodeAt10262Len50())
                    End If
                Else
                    WriteGridRow(StringTable.DecodeAt9442Len36(), StringTable.DecodeAt27592Len66())
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt44746Len44(), ex.Message)
        Finally
            If isExportText Then
                WriteTBodyEndTag()
                WriteTableEndTag()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Source-site section, for list tasks only; WriteSiteSettings covers every other task type, so
    ''' exactly one of the two appears. The URL row comes first, then one authentication row. For
    ''' scheduled tasks, OnlineFedAuth shows the federated text, saved credentials show the domain
    ''' and user taken from DomainUserName, and any other case shows the schedule's user name. For
    ''' unscheduled tasks, the logged-on-user text is shown unless credentials are saved and the
    ''' provider is not OnlineFedAuth.
    ''' </summary>
    Private Sub WriteSourceSiteSettings(ByVal pTask As Exporting.Model.TaskSettings)
        If pTask.TaskType() = StringTable.ListTaskType() Then
            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.DecodeAt25448Len26())
            WriteTBodyStartTag()

            Try
                ' A Nothing URL throws inside WriteGridRow. The catch below logs it, and the
                ' closing tags after the Try are still written.
                WriteGridRow(StringTable.DecodeAt3306Len6(), pTask.SourceSite.URL)

                If pTask.ScheduleSettings.EnableSchedule Then
                    If pTask.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.OnlineFedAuth Then
                        ' Passing True keeps this text out of the value replacements. Exit Try
                        ' skips the later checks and continues to the closing tags after the Try.
                        WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.OnlineFedAuthText(), False, True)
                        Exit Try
                    End If
                    If pTask.SourceSite.SaveCredentials Then
                        ' Only the domain and user returned by
                        ' ExtractDomainAndUserFromDomainUserName appear, between the prefix and
                        ' suffix strings.
                        WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.DomainUserPrefix() & SecureStrings.ServerNameFormatter.ExtractDomainAndUserFromDomainUserName(pTask.SourceSite.DomainUserName) & StringTable.DomainUserSuffix(), False)
                    Else
                        If pTask.SourceSite.UseCurrentlyLoggedOnUser Then
                            WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.ScheduledUserPrefix() & pTask.ScheduleSettings.UserName & StringTable.ScheduledUserSuffix())
                        Else
                            WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.ScheduledUserPrefix() & pTask.ScheduleSettings.UserName & StringTable.ScheduledUserSuffix(), False)
                        End If
                    End If
                Else
                    ' Unscheduled path: the provider is checked first, so OnlineFedAuth shows the
                    ' logged-on-user text even when credentials are saved.
                    If pTask.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.OnlineFedAuth Then
                        WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.LoggedOnUserCredentialsText())
                    Else
                        If pTask.SourceSite.SaveCredentials Then
                            WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.DomainUserPrefix() & SecureStrings.ServerNameFormatter.ExtractDomainAndUserFromDomainUserName(pTask.SourceSite.DomainUserName) & StringTable.DomainUserSuffix(), False)
                        Else
                            If pTask.SourceSite.UseCurrentlyLoggedOnUser Then
                                WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.LoggedOnUserCredentialsText())
                            Else
                                WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.LoggedOnUserCredentialsText())
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt14400Len34(), ex.Message)
            End Try
            WriteTBodyEndTag()
            WriteTableEndTag()
        End If

    End Sub
    ''' <summary>
    ''' Batch section, written only when a batch file name is set. VB's &lt;&gt; treats Nothing as
    ''' equal to String.Empty, so a Nothing name also skips the section.
    ''' </summary>
    Private Sub WriteBatchTaskSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Dim batchFileName As String = pTask.BatchOptions.BatchFileName
        If batchFileName <> String.Empty Then
            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.DecodeAt2782Len12())
            WriteTBodyStartTag()
            Try
                WriteGridRow(StringTable.DecodeAt31020Len42(), batchFileName)
                ' The sheet-name row is added only when the file name ends with this fixed string.
                ' The ignoreCase argument is True and the culture is Nothing, so the comparison
                ' ignores case and uses the current culture.
                If batchFileName.EndsWith(StringTable.DecodeAt51268Len10(), True, Nothing) Then
                    WriteGridRow(StringTable.DecodeAt124712Len20(), pTask.BatchOptions.BatchSheetName)
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt124252Len54(), ex.Message)
            End Try
            WriteTBodyEndTag()
            WriteTableEndTag()

        End If
    End Sub
    ''' <summary>
    ''' Folder batch section. In Batch search mode it shows the batch file name, otherwise a fixed
    ''' text. A Nothing BatchFileName throws in WriteGridRow and is logged; the closing tags follow
    ''' the Try either way.
    ''' </summary>
    Private Sub WriteFolderBatchSettings(ByVal pTask As Exporting.Model.TaskSettings)
        WriteTableStartTag()
        WriteCollapsibleHeader(StringTable.DecodeAt123712Len30())
        WriteTBodyStartTag()
        Try

            If pTask.SearchOptions.SearchBy = Exporting.Model.SearchOptions.SearchOptionsType.Batch Then
                WriteGridRow(StringTable.DecodeAt8334Len18(), pTask.BatchOptions.BatchFileName)
            Else
                WriteGridRow(StringTable.DecodeAt123122Len20(), StringTable.DecodeAt122758Len18())
            End If

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt122510Len36(), ex.Message)
        End Try
        WriteTBodyEndTag()
        WriteTableEndTag()
    End Sub
    ''' <summary>
    ''' Search site section for search tasks. It writes a scope row chosen by whether the scope
    ''' level is SiteContentSource, then three flag rows. The last row, for enumeration,
    ''' distinguishes AllResults from every other level.
    ''' </summary>
    Private Sub WriteSearchSiteSettings(ByVal pTar As Exporting.Model.TaskSettings)
        Try
            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.DecodeAt84314Len24())
            WriteTBodyStartTag()
            If pTar.SearchRuleSettings.searchScopeLevel = Pelvera.SharePoint.Remoting.UI.ScopeLevel.SiteContentSource Then
                WriteGridRow(StringTable.DecodeAt22368Len28(), StringTable.DecodeAt117560Len108())
            Else
                WriteGridRow(StringTable.DecodeAt22368Len28(), StringTable.DecodeAt116064Len76())
            End If
            WriteGridRow(StringTable.DecodeAt114934Len58(), IIf(pTar.SearchRuleSettings.TrimDuplicates, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
            WriteGridRow(StringTable.DecodeAt1728Len48(), IIf(pTar.SearchRuleSettings.EnableStemming, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
            WriteGridRow(StringTable.DecodeAt113198Len60(), IIf(pTar.SearchRuleSettings.IncludeRelevanceResults, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
            If pTar.SearchRuleSettings.SearchEnumeration = Pelvera.SharePoint.Remoting.UI.SearchEnumerationLevel.AllResults Then
                WriteGridRow(StringTable.DecodeAt28092Len28(), StringTable.DecodeAt200Len38())
            Else
                WriteGridRow(StringTable.DecodeAt28092Len28(), StringTable.DecodeAt111628Len64())
            End If
            WriteTBodyEndTag()
            WriteTableEndTag()

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt122510Len36(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Search rules section. Each keyword field is shown only when it is non-empty, the result type
    ''' is shown through its ToString, and the scope row appears only when a scope is set. Rules are
    ''' gathered into one string, each entry formatted with RuleItemFormat, and written as a single
    ''' row. Example: two rules give the format applied twice, concatenated in list order; with no
    ''' rules, no row is written.
    ''' </summary>
    Private Sub WriteSearchRulesSourceSiteSettings(ByVal pTarget As Exporting.Model.TaskSettings)
        WriteTableStartTag()
        WriteCollapsibleHeader(StringTable.DecodeAt122022Len40())
        WriteTBodyStartTag()
        Try
            If Not String.IsNullOrEmpty(pTarget.SearchRuleSettings.AllKeywords) Then
                WriteGridRow(StringTable.DecodeAt121498Len22(), pTarget.SearchRuleSettings.AllKeywords)
            End If
            If Not String.IsNullOrEmpty(pTarget.SearchRuleSettings.AnyKeyword) Then
                WriteGridRow(StringTable.DecodeAt121114Len20(), pTarget.SearchRuleSettings.AnyKeyword)
            End If
            If Not String.IsNullOrEmpty(pTarget.SearchRuleSettings.ExactPhrase) Then
                WriteGridRow(StringTable.DecodeAt93420Len22(), pTarget.SearchRuleSettings.ExactPhrase)
            End If
            If Not String.IsNullOrEmpty(pTarget.SearchRuleSettings.NoneOfTheseWords) Then
                WriteGridRow(StringTable.DecodeAt93922Len38(), pTarget.SearchRuleSettings.NoneOfTheseWords)
            End If
            WriteGridRow(StringTable.DecodeAt97024Len22(), pTarget.SearchRuleSettings.SearchResultsType.ToString())
            If Not String.IsNullOrEmpty(pTarget.SearchRuleSettings.Scope) Then
                WriteGridRow(StringTable.DecodeAt79200Len10(), pTarget.SearchRuleSettings.Scope)
            End If

            Dim sb As New StringBuilder
            ' Count is read directly, so a Nothing Rules collection throws and is logged by the
            ' catch. The closing tags follow the Try either way.
            If pTarget.SearchRuleSettings.Rules.Count > 0 Then
                For Each item As Pelvera.SharePoint.Remoting.UI.Rules In pTarget.SearchRuleSettings.Rules
                    sb.AppendFormat(StringTable.RuleItemFormat(), item.DisplayRule)
                Next
                WriteGridRow(StringTable.RulesLabel(), sb.ToString())
            End If

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt119190Len38(), ex.Message)
        End Try
        WriteTBodyEndTag()
        WriteTableEndTag()
    End Sub
    ''' <summary>
    ''' Site section for every task type other than list. It uses the same authentication choices as
    ''' WriteSourceSiteSettings, without the URL row, but leaves through Return. A Return inside a
    ''' Try still runs the Finally block, so the body and table closing tags are written on every
    ''' path.
    ''' </summary>
    Private Sub WriteSiteSettings(ByVal pTask As Exporting.Model.TaskSettings)
        If pTask.TaskType() <> StringTable.ListTaskType() Then
            Try
                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.SiteSettingsHeader())
                WriteTBodyStartTag()
                If pTask.ScheduleSettings.EnableSchedule Then
                    If pTask.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.OnlineFedAuth Then
                        WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.OnlineFedAuthText(), False, True)
                        Return
                    End If
                    If pTask.SourceSite.SaveCredentials Then
                        WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.DomainUserPrefix() & SecureStrings.ServerNameFormatter.ExtractDomainAndUserFromDomainUserName(pTask.SourceSite.DomainUserName) & StringTable.DomainUserSuffix(), False)
                        Return
                    End If
                    If pTask.SourceSite.UseCurrentlyLoggedOnUser Then
                        WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.ScheduledUserPrefix() & pTask.ScheduleSettings.UserName & StringTable.ScheduledUserSuffix(), False)
                        Return
                    End If
                    WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.ScheduledUserPrefix() & pTask.ScheduleSettings.UserName & StringTable.ScheduledUserSuffix(), False)
                    Return
                End If
                ' Unscheduled path: the provider is checked before saved credentials, so
                ' OnlineFedAuth shows the logged-on-user text even when credentials are saved.
                If pTask.SourceSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.OnlineFedAuth Then
                    WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.LoggedOnUserCredentialsText())
                ElseIf pTask.SourceSite.SaveCredentials Then
                    WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.DomainUserPrefix() & SecureStrings.ServerNameFormatter.ExtractDomainAndUserFromDomainUserName(pTask.SourceSite.DomainUserName) & StringTable.DomainUserSuffix(), False)
                ElseIf pTask.SourceSite.UseCurrentlyLoggedOnUser Then
                    WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.LoggedOnUserCredentialsText())
                Else
                    WriteGridRow(StringTable.AuthenticatedByLabel(), StringTable.LoggedOnUserCredentialsText())
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.SiteSettingsLogAction(), ex.Message)
            Finally
                WriteTBodyEndTag()
                WriteTableEndTag()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Result file section, closed in Finally. The first row reuses the section heading as its
    ''' label and picks one of three texts: physical file with metadata file, physical file only, or
    ''' no physical file. For the task type tested here, a create-root-folder row and a content row
    ''' follow. The content text is chosen by the first folder option set, in the order shown, with
    ''' separate texts for physical-file and metadata-only exports. The unavailable-folder flag row
    ''' ends the section.
    ''' </summary>
    Private Sub WriteResultFileConfigSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Try
            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.DecodeAt126562Len28())
            WriteTBodyStartTag()

            ' And evaluates both operands. The ElseIf is reached only when the pair is not both
            ' True, so it means a physical file without a metadata file.
            If pTask.FileOptions.ExportPhysicalFile And pTask.Metadata.CreateMetadataFile Then
                WriteGridRow(StringTable.DecodeAt126562Len28(), StringTable.DecodeAt71876Len66())
            ElseIf pTask.FileOptions.ExportPhysicalFile Then
                WriteGridRow(StringTable.DecodeAt126562Len28(), StringTable.DecodeAt108868Len84())
            Else
                WriteGridRow(StringTable.DecodeAt126562Len28(), StringTable.DecodeAt124082Len40())
            End If
            If pTask.TaskType() = StringTable.DecodeAt118202Len8() Then
                WriteGridRow(StringTable.CreateRootFolderLabel(), IIf(pTask.FolderOptions.CreateRootFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                If pTask.FileOptions.ExportPhysicalFile Then
                    ' DoNotImportAnyContent and ImportWithFolderStructure map to the same text
                    ' here. The final Else covers tasks with none of the four flags set.
                    If pTask.FolderOptions.DoNotImportAnyContent Then
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt104900Len124())
                    ElseIf pTask.FolderOptions.ImportFolderStructureOnly Then
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt102824Len126())
                    ElseIf pTask.FolderOptions.ImportTopLevelOnly Then
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt100662Len126())
                    ElseIf pTask.FolderOptions.ImportWithFolderStructure Then
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt104900Len124())
                    Else
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt98550Len370())
                    End If
                ElseIf pTask.Metadata.CreateMetadataFile Then
                    If pTask.FolderOptions.DoNotImportAnyContent Then
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt92034Len140())
                    ElseIf pTask.FolderOptions.ImportFolderStructureOnly Then
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt89646Len142())
                    ElseIf pTask.FolderOptions.ImportTopLevelOnly Then
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt106060Len142())
                    ElseIf pTask.FolderOptions.ImportWithFolderStructure Then
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt92034Len140())
                    Else
                        WriteGridRow(StringTable.DecodeAt2658Len14(), StringTable.DecodeAt23500Len222())
                    End If
                End If
            End If
            WriteGridRow(StringTable.DecodeAt82916Len232(), IIf(pTask.FolderOptions.CreateUnavailableFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt78906Len36(), ex.Message)
        Finally
            WriteTBodyEndTag()
            WriteTableEndTag()
        End Try
    End Sub
    ''' <summary>
    ''' Metadata options section. The row text comes from ExportMetadataColumns for List metadata
    ''' and from ViewColumnOptionType for ListView metadata. Any other combination, including enum
    ''' values with no matching Case, leaves the section with a heading and no rows.
    ''' </summary>
    Private Sub WriteExportMetadataOptions(ByVal pTask As Exporting.Model.TaskSettings)
        WriteTableStartTag()
        WriteCollapsibleHeader(StringTable.DecodeAt94982Len28())
        WriteTBodyStartTag()
        Try
            Select Case pTask.Metadata.MetadataType
                Case Exporting.Model.MetadataOptions.ExportMetadataType.List
                    Select Case pTask.Metadata.ExportMetadataColumns
                        Case Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.IncludeWritableColumnsOnly
                            WriteGridRow(StringTable.DecodeAt77890Len30(), StringTable.DecodeAt73162Len36())
                        Case Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.SelectedColumnsInDefaultView
                            WriteGridRow(StringTable.DecodeAt77890Len30(), StringTable.DecodeAt76958Len62())
                        Case Exporting.Model.MetadataOptions.ExportMetadataColumnsOptions.SelectedColumnsInBrowserView
                            WriteGridRow(StringTable.DecodeAt77890Len30(), StringTable.DecodeAt75870Len46())
                    End Select
                Case Exporting.Model.MetadataOptions.ExportMetadataType.ListView
                    Select Case pTask.ViewOptions.ViewColumnOptionType
                        Case Exporting.Model.ViewOptions.ExportViewOption.AllViewColumnsCustomColumns
                            WriteGridRow(StringTable.DecodeAt77890Len30(), StringTable.DecodeAt90880Len68())
                        Case Exporting.Model.ViewOptions.ExportViewOption.CustomColumns
                            WriteGridRow(StringTable.DecodeAt77890Len30(), StringTable.DecodeAt89572Len62())
                        Case Exporting.Model.ViewOptions.ExportViewOption.SelectedView
                            WriteGridRow(StringTable.DecodeAt77890Len30(), StringTable.DecodeAt73162Len72())
                    End Select
            End Select
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt72298Len34(), ex.Message)
        Finally
            WriteTBodyEndTag()
            WriteTableEndTag()
        End Try
    End Sub
    ''' <summary>
    ''' Selected view section. For SelectedView, the view names are formatted with ViewNameFormat
    ''' and concatenated, then the first two characters of the joined text are removed before it is
    ''' shown. If no names remain, the builder is shorter than two characters, so Remove throws
    ''' ArgumentOutOfRangeException and the catch logs it. The closing tags still follow from
    ''' Finally.
    ''' </summary>
    Private Sub WriteSelectedView(ByVal pTask As Exporting.Model.TaskSettings)
        WriteTableStartTag()
        WriteCollapsibleHeader(StringTable.SelectedMetadataHeader())
        WriteTBodyStartTag()
        Try
            Select Case pTask.ViewOptions.ViewColumnOptionType
                Case Exporting.Model.ViewOptions.ExportViewOption.AllViewColumns
                    WriteGridRow(StringTable.SelectedMetadataLabel(), StringTable.DecodeAt70976Len68())
                Case Exporting.Model.ViewOptions.ExportViewOption.AllViewColumnsCustomColumns
                    WriteGridRow(StringTable.SelectedMetadataLabel(), StringTable.DecodeAt69344Len24())
                Case Exporting.Model.ViewOptions.ExportViewOption.CustomColumns
                    WriteGridRow(StringTable.SelectedMetadataLabel(), StringTable.CustomColumnsText())
                Case Exporting.Model.ViewOptions.ExportViewOption.SelectedView
                    WriteGridRow(StringTable.DecodeAt68956Len28(), StringTable.DecodeAt68490Len42())
                    Dim values As New System.Text.StringBuilder
                    ' Blank and whitespace-only names are skipped, and the rest are trimmed before
                    ' formatting. Example: " A ", "" and "B" contribute "A" and "B".
                    For Each item As String In pTask.ViewOptions.ViewNames
                        If Not item.Trim = String.Empty Then
                            values.AppendFormat(StringTable.ViewNameFormat(), item.Trim)
                        End If
                    Next
                    values.Remove(0, 2)
                    WriteGridRow(StringTable.ViewsLabel(), values.ToString())
            End Select
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt72298Len34(), ex.Message)
        Finally
            WriteTBodyEndTag()
            WriteTableEndTag()
        End Try
    End Sub

    ''' <summary>
    ''' Metadata file section, present only when a metadata file is created. The path row shows
    ''' either the fixed list-path text or the configured export path. metadataDependLoc is passed
    ''' as IsRow, so the configured path gets the IsRow cell wrapper and the list-path text gets the
    ''' default one. Both mode branches write the same row. The name row falls back to a view or
    ''' list default name when MetadataFileName is empty. The format row is omitted for a format
    ''' with no matching Case.
    ''' </summary>
    Private Sub WriteMetadataFileSettings(ByVal pTask As Exporting.Model.TaskSettings)
        If pTask.Metadata.CreateMetadataFile Then
            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.MetadataFileSettingsHeader())
            WriteTBodyStartTag()
            Try
                Dim metadataFilePath As String = String.Empty
                Dim metadataDependLoc As Boolean = True
                If pTask.Metadata.UseListPathForMetadata Then
                    metadataFilePath = StringTable.ListPathMetadataText()
                    metadataDependLoc = False
                Else
                    metadataFilePath = pTask.Metadata.MetadataFileExportPath
                End If
                If Not m_IsHtmlSetting Then
                    WriteGridRow(StringTable.MetadataFilePathLabel(), metadataFilePath, metadataDependLoc)
                Else
                    WriteGridRow(StringTable.MetadataFilePathLabel(), metadataFilePath, metadataDependLoc)
                End If

                If Not String.IsNullOrEmpty(pTask.Metadata.MetadataFileName) Then
                    WriteGridRow(StringTable.MetadataFileNameLabel(), pTask.Metadata.MetadataFileName)
                ElseIf pTask.Metadata.MetadataType = Exporting.Model.MetadataOptions.ExportMetadataType.ListView Then
                    WriteGridRow(StringTable.MetadataFileNameLabel(), StringTable.ViewMetadataFileName())
                Else
                    WriteGridRow(StringTable.MetadataFileNameLabel(), StringTable.ListMetadataFileName())
                End If
                Select Case pTask.Metadata.MetadataFileFormat
                    Case Exporting.Model.MetadataOptions.MetadataFileType.Excel2007
                        WriteGridRow(StringTable.MetadataFileFormatLabel(), StringTable.ExcelXlsxText())
                    Case Exporting.Model.MetadataOptions.MetadataFileType.ExcelPre2007
                        WriteGridRow(StringTable.MetadataFileFormatLabel(), StringTable.ExcelXlsText())
                    Case Exporting.Model.MetadataOptions.MetadataFileType.Csv
                        WriteGridRow(StringTable.MetadataFileFormatLabel(), StringTable.CsvText())
                    Case Exporting.Model.MetadataOptions.MetadataFileType.Tab
                        WriteGridRow(StringTable.MetadataFileFormatLabel(), StringTable.TabDelimitedText())
                    Case Exporting.Model.MetadataOptions.MetadataFileType.Xml
                        WriteGridRow(StringTable.MetadataFileFormatLabel(), StringTable.XmlText())
                End Select
                ' AppendMetadataFile takes precedence. When it is off, the same overwrite text is
                ' shown whether or not OverwriteMetadataFile is set.
                If pTask.Metadata.AppendMetadataFile Then
                    WriteGridRow(StringTable.OverwriteMetadataFileLabel(), StringTable.AppendMetadataFileText())
                Else
                    If pTask.Metadata.OverwriteMetadataFile Then
                        WriteGridRow(StringTable.OverwriteMetadataFileLabel(), StringTable.DecodeAt56740Len46())
                    Else
                        WriteGridRow(StringTable.OverwriteMetadataFileLabel(), StringTable.DecodeAt56740Len46())
                    End If
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.DecodeAt55984Len40(), ex.Message)
            Finally
                WriteTBodyEndTag()
                WriteTableEndTag()
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Selected columns section, shown only with a metadata file, and opened by a title row. With
    ''' custom formats, each format becomes a row whose alternate name comes from the first matching
    ''' AlternateHeaders entry, or is blank. Without custom formats, each alternate header becomes a
    ''' row with a blank format and type. When formats exist, alternate headers whose column has no
    ''' custom format are not listed.
    ''' </summary>
    Private Sub WriteMetadataSelectionSettings(ByVal _Task As Exporting.Model.TaskSettings)
        If _Task.Metadata.CreateMetadataFile Then

            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.SelectedColumnsHeader())
            WriteTBodyStartTag()
            Try
                m_Sb.AppendLine(StringTable.TableRowStart())
                m_Sb.AppendLine(StringTable.ColumnTitleCell())
                m_Sb.AppendLine(StringTable.FormatTitleCell())
                m_Sb.AppendLine(StringTable.DataTypeTitleCell())
                m_Sb.AppendLine(StringTable.AlternateHeaderTitleCell())
                m_Sb.AppendLine(StringTable.TableRowEnd())
                m_Sb.AppendLine("")

                If _Task.Metadata.MetadataCustomFormats.Count > 0 Then

                    For Each metaFormats As Exporting.Model.MetadataFormats In _Task.Metadata.MetadataCustomFormats
                        ' Find returns the first entry whose ColumnName matches under
                        ' InvariantCultureIgnoreCase, or Nothing. Example: a format for column
                        ' "Title" matches an alternate header for "TITLE".
                        Dim alternateheader = _Task.AlternateHeaders.Find(Function(o) o.ColumnName.Equals(metaFormats.columnName, StringComparison.InvariantCultureIgnoreCase))
                        If Not alternateheader Is Nothing Then
                            WriteTargetSettingsRow(metaFormats.columnName, metaFormats.customFormat, metaFormats.columnType, alternateheader.AlternateName)
                        Else
                            WriteTargetSettingsRow(metaFormats.columnName, metaFormats.customFormat, metaFormats.columnType, "")
                        End If
                    Next
                Else
                    For Each item As Exporting.Model.AlternateHeader In _Task.AlternateHeaders
                        WriteTargetSettingsRow(item.ColumnName, "", "", item.AlternateName)
                    Next
                End If

                ' And reads both counts. When there are zero formats and zero headers, neither
                ' loop produced a row, so this placeholder keeps the table from being empty.
                If _Task.Metadata.MetadataCustomFormats.Count = 0 And _Task.AlternateHeaders.Count = 0 Then
                    WriteTargetSettingsRow(StringTable.NoRowsFoundText(), "", "", "")
                End If

            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.SelectedColumnsLogAction(), ex.Message)
            Finally
                WriteTBodyEndTag()
                WriteTableEndTag()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Metadata field section, shown only with a metadata file. Type formats are read from a
    ''' template file; if the load returns Nothing, only the title row is written. Each entry
    ''' becomes a row with an empty label, so WriteTargetSettingsRow omits the label cell. A Nothing
    ''' customFormat shows DefaultFormatText, which WriteTargetSettingsRow renders with its
    ''' alternate format wrapper.
    ''' </summary>
    Private Sub WriteMetadataFieldSelectionSettings(ByVal _Task As Exporting.Model.TaskSettings)

        If _Task.Metadata.CreateMetadataFile Then

            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.MetadataFieldsHeader())
            WriteTBodyStartTag()

            Try
                m_Sb.AppendLine(StringTable.TableRowStart())
                m_Sb.AppendLine(StringTable.FieldFormatTitleCell())
                m_Sb.AppendLine(StringTable.FieldTypeTitleCell())
                m_Sb.AppendLine(StringTable.TableRowEnd())
                m_Sb.AppendLine("")

                Dim templateManager As Exporting.Model.TemplateManager
                ' The path is the application data folder joined with a fixed file name. Errors
                ' raised by the load are logged by the catch, and the closing tags still follow
                ' from Finally.
                templateManager = ConfigHelpers.SettingsFileStore(Of Exporting.Model.TemplateManager).Load(ConfigHelpers.AppDataPaths.GetDataFolder() & StringTable.MetadataViewTemplateFile())
                If Not templateManager Is Nothing Then
                    For Each metadataType As Exporting.Model.MetadataFormats In templateManager.MetadataTypeCustomization
                        If metadataType.customFormat Is Nothing Then
                            WriteTargetSettingsRow(String.Empty, StringTable.DefaultFormatText(), metadataType.columnType, "")
                        Else
                            WriteTargetSettingsRow(String.Empty, metadataType.customFormat, metadataType.columnType, "")
                        End If
                    Next
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.MetadataFieldsLogAction(), ex.Message)
            Finally
                WriteTBodyEndTag()
                WriteTableEndTag()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Target file section, only for physical-file exports. Without file masking, the overwrite row
    ''' shows the do-not-overwrite choice first, then the overwrite choice, and nothing if neither
    ''' is set. With masking, the option row and the alternate file name follow; in that branch the
    ''' option row can only carry the first IIf string. Two date-retention flag rows end the
    ''' section.
    ''' </summary>
    Private Sub WriteTargetSiteSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Dim isExportText As Boolean = False
        Try

            If pTask.FileOptions.ExportPhysicalFile Then
                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.TargetFileSettingsHeader())
                WriteTBodyStartTag()
                isExportText = True
                If Not pTask.FileOptions.FileMaskingOption Then
                    If pTask.FileOptions.FileDoNotOverWriteOption Then
                        WriteGridRow(StringTable.FileOverwriteLabel(), StringTable.DoNotOverwriteText())
                    ElseIf pTask.FileOptions.FileOverWriteOption Then
                        WriteGridRow(StringTable.FileOverwriteLabel(), StringTable.OverwriteText())
                    End If
                Else
                    WriteGridRow(StringTable.AlternateFileNameOptionLabel(), IIf(pTask.FileOptions.FileMaskingOption, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    WriteGridRow(StringTable.AlternateFileNameLabel(), pTask.FileOptions.AlternateFileName)
                End If
                WriteGridRow(StringTable.RetainCreatedDateLabel(), IIf(pTask.FileOptions.RetainCreatedDate, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                WriteGridRow(StringTable.RetainModifiedDateLabel(), IIf(pTask.FileOptions.RetainModifiedDate, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
            End If

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.TargetLocationLogAction(), ex.Message)
        Finally
            If isExportText Then
                WriteTBodyEndTag()
                WriteTableEndTag()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Folder structure section for physical-file exports. It writes five flag rows. The attachment
    ''' folder name follows only when attachment folders are enabled, using the default name when
    ''' the configured one is empty. The search folder name follows only for search tasks.
    ''' </summary>
    Private Sub WriteFolderStructureSettings(ByVal pTask As Exporting.Model.TaskSettings)
        If pTask.FileOptions.ExportPhysicalFile Then
            Try
                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.FolderStructureHeader())
                WriteTBodyStartTag()

                WriteGridRow(StringTable.TimeStampFolderLabel(), IIf(pTask.FolderOptions.CreateTimeStampUnderTargetLocation, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                WriteGridRow(StringTable.CreateRootFolderLabel(), IIf(pTask.FolderOptions.CreateRootFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                WriteGridRow(StringTable.UnavailableFolderLabel(), IIf(pTask.FolderOptions.CreateUnavailableFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                WriteGridRow(StringTable.TopLevelFolderForEmptyItemsLabel(), IIf(pTask.FolderOptions.CreateTopLevelFolderForEmptyListItems, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                WriteGridRow(StringTable.AttachmentsSubfolderLabel(), IIf(pTask.FolderOptions.CreateFolderForAttachments, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                If pTask.FolderOptions.CreateFolderForAttachments Then
                    If Not String.IsNullOrEmpty(pTask.FileOptions.AttachmentFolderName) Then
                        WriteGridRow(StringTable.AttachmentFolderNameLabel(), pTask.FileOptions.AttachmentFolderName)
                    Else
                        WriteGridRow(StringTable.AttachmentFolderNameLabel(), StringTable.DefaultAttachmentFolderName())
                    End If
                End If
                If pTask.TaskType() = StringTable.SearchTaskType() Then
                    WriteGridRow(StringTable.SearchFolderLabel(), pTask.FolderOptions.SearchFolderName)
                End If
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.FolderStructureLogAction(), ex.Message)
            Finally
                WriteTBodyEndTag()
                WriteTableEndTag()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Folder structure configuration section. With a physical file, it shows the root folder flag
    ''' and a content row, plus two more flag rows. The content row uses the first of
    ''' ImportFolderStructureOnly, ImportTopLevelOnly and ImportWithFolderStructure that is set,
    ''' else the all-content text. Without a physical file, only the content row appears, drawn from
    ''' the metadata-specific texts in the same order of precedence.
    ''' </summary>
    Private Sub WriteConfigFolderStructure(ByVal pTask As Exporting.Model.TaskSettings)
        Try
            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.ConfigFolderStructureHeader())
            WriteTBodyStartTag()
            If pTask.FileOptions.ExportPhysicalFile Then
                WriteGridRow(StringTable.CreateRootFolderLabel(), IIf(pTask.FolderOptions.CreateRootFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                If pTask.FolderOptions.ImportFolderStructureOnly Then
                    WriteGridRow(StringTable.ContentToExportLabel(), StringTable.FolderStructureOnlyText())
                ElseIf pTask.FolderOptions.ImportTopLevelOnly Then
                    WriteGridRow(StringTable.ContentToExportLabel(), StringTable.TopLevelOnlyText())
                ElseIf pTask.FolderOptions.ImportWithFolderStructure Then
                    WriteGridRow(StringTable.ContentToExportLabel(), StringTable.FolderAndSubfoldersText())
                Else
                    WriteGridRow(StringTable.ContentToExportLabel(), StringTable.AllContentText())
                End If

                WriteGridRow(StringTable.ConfigTimeStampFolderLabel(), IIf(pTask.FolderOptions.CreateTimeStampUnderTargetLocation, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                WriteGridRow(StringTable.ConfigUnavailableFolderLabel(), IIf(pTask.FolderOptions.CreateUnavailableFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))

            Else
                If pTask.FolderOptions.ImportFolderStructureOnly Then
                    WriteGridRow(StringTable.ContentToExportLabel(), StringTable.MetadataFolderStructureOnlyText())
                ElseIf pTask.FolderOptions.ImportTopLevelOnly Then
                    WriteGridRow(StringTable.ContentToExportLabel(), StringTable.MetadataTopLevelOnlyText())
                ElseIf pTask.FolderOptions.ImportWithFolderStructure Then
                    WriteGridRow(StringTable.ContentToExportLabel(), StringTable.MetadataFolderAndSubfoldersText())
                Else
                    WriteGridRow(StringTable.ContentToExportLabel(), StringTable.DecodeAt40908Len258())
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.ConfigFolderStructureLogAction(), ex.Message)
        Finally
            WriteTBodyEndTag()
            WriteTableEndTag()
        End Try
    End Sub

    ''' <summary>
    ''' Export column section for non-search tasks. List metadata gets one fixed row. ListView
    ''' metadata gets a row for the view option. For SelectedView a second row lists the views,
    ''' built as in WriteSelectedView, including the two-character Remove that throws and is logged
    ''' when no names remain.
    ''' </summary>
    Private Sub WriteExportColumnSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Try
            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.SelectedMetadataHeader())
            WriteTBodyStartTag()

            Select Case pTask.Metadata.MetadataType
                Case Exporting.Model.MetadataOptions.ExportMetadataType.List
                    WriteGridRow(StringTable.SelectedMetadataLabel(), StringTable.ListMetadataText())
                Case Exporting.Model.MetadataOptions.ExportMetadataType.ListView
                    Select Case pTask.ViewOptions.ViewColumnOptionType
                        Case Exporting.Model.ViewOptions.ExportViewOption.AllViewColumnsCustomColumns
                            WriteGridRow(StringTable.SelectedMetadataLabel(), StringTable.ViewColumnsWithCustomText())
                        Case Exporting.Model.ViewOptions.ExportViewOption.CustomColumns
                            WriteGridRow(StringTable.SelectedMetadataLabel(), StringTable.CustomColumnsText())
                        Case Exporting.Model.ViewOptions.ExportViewOption.SelectedView
                            WriteGridRow(StringTable.SelectedMetadataLabel(), StringTable.SelectedViewText())
                            Dim views As New System.Text.StringBuilder
                            For Each item As String In pTask.ViewOptions.ViewNames
                                If Not item.Trim = String.Empty Then
                                    views.AppendFormat(StringTable.ViewNameFormat(), item.Trim)
                                End If
                            Next
                            views.Remove(0, 2)
                            WriteGridRow(StringTable.ViewsLabel(), views.ToString())
                    End Select
            End Select

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.ExportColumnsLogAction(), ex.Message)
        Finally
            WriteTBodyEndTag()
            WriteTableEndTag()
        End Try
    End Sub
    ''' <summary>
    ''' Version section. The first row describes the VersionType. Range and Date fill a format
    ''' string with the start and end values, and Date formats both dates with VersionDateFormat.
    ''' Example: a range from 1 to 5 gives String.Format(VersionRangeFormat, 1, 5). For None with a
    ''' physical file, a latest-version row follows; other types with a physical file get folder or
    ''' file naming rows.
    ''' </summary>
    Private Sub WriteVersionConfiguration(ByVal _Task As Exporting.Model.TaskSettings)
        Try
            WriteTableStartTag()
            WriteCollapsibleHeader(StringTable.VersionHeader())
            WriteTBodyStartTag()

            Select Case _Task.FileOptions.VersionType
                Case Exporting.Model.FileOptions.ExportVersionType.None
                    WriteGridRow(StringTable.VersionOptionLabel(), StringTable.NoVersionText())
                    If _Task.FileOptions.ExportPhysicalFile Then
                        If _Task.FileOptions.CreateLatestVersionFolder Then
                            WriteGridRow(StringTable.LatestVersionFolderNameLabel(), _Task.FileOptions.LatestVersionFolderName)
                        Else
                            ' Reached only when CreateLatestVersionFolder is False, so Not makes
                            ' IIf pick its first string every time.
                            WriteGridRow(StringTable.CreateLatestVersionLabel(), IIf(Not _Task.FileOptions.CreateLatestVersionFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                        End If
                    End If
                Case Exporting.Model.FileOptions.ExportVersionType.Range
                    WriteGridRow(StringTable.VersionOptionLabel(), String.Format(StringTable.VersionRangeFormat(), _Task.FileOptions.VersionStartRange, _Task.FileOptions.VersionEndRange))
                Case Exporting.Model.FileOptions.ExportVersionType.All
                    WriteGridRow(StringTable.VersionOptionLabel(), StringTable.AllVersionsText())
                Case Exporting.Model.FileOptions.ExportVersionType.Latest
                    WriteGridRow(StringTable.VersionOptionLabel(), StringTable.LatestVersionOnlyText())
                Case Exporting.Model.FileOptions.ExportVersionType.Date
                    WriteGridRow(StringTable.VersionOptionLabel(), String.Format(StringTable.VersionDateRangeFormat(), _Task.FileOptions.VersionStartDate.ToString(StringTable.VersionDateFormat()), _Task.FileOptions.VersionEndDate.ToString(StringTable.VersionDateFormat())))
            End Select
            ' VB applies = before Not and Not before And, so this reads (VersionType is not None)
            ' And ExportPhysicalFile.
            If Not _Task.FileOptions.VersionType = Exporting.Model.FileOptions.ExportVersionType.None And _Task.FileOptions.ExportPhysicalFile Then
                ' The folder option takes precedence over the file option; with neither set, no
                ' naming row is written. Its Else branch below, as in the None case, can only pick
                ' the first IIf string.
                If _Task.FileOptions.VersionFolderOption Then
                    WriteGridRow(StringTable.VersionFolderNameLabel(), _Task.FileOptions.VersionFolderName)
                    If _Task.FileOptions.CreateLatestVersionFolder Then
                        WriteGridRow(StringTable.LatestVersionFolderLabel(), IIf(_Task.FileOptions.CreateLatestVersionFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    Else
                        WriteGridRow(StringTable.CreateLatestVersionLabel(), IIf(Not _Task.FileOptions.CreateLatestVersionFolder, StringTable.DecodeAt25292Len6(), StringTable.UncheckedMark()))
                    End If
                ElseIf _Task.FileOptions.VersionFileOption Then
                    WriteGridRow(StringTable.VersionFileNameLabel(), _Task.FileOptions.VersionFileName)
                End If
            End If

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.VersionLogAction(), ex.Message)
        Finally
            WriteTBodyEndTag()
            WriteTableEndTag()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the list, folder and item rule sections in that fixed order. Each one is skipped on
    ''' its own when its rule settings object is Nothing.
    ''' </summary>
    Private Sub WriteDescriptiveRuleSettings(ByVal pTask As Exporting.Model.TaskSettings)
        'Write Rule Description
        WriteListSettings(pTask)
        WriteFolderSubfolderSettings(pTask)
        WriteItemSettings(pTask)

    End Sub
    ''' <summary>
    ''' List rule section. With ApplyExportCondition set and at least one rule, it shows the apply
    ''' row, every rule joined with RuleItemFormat into one row, and whether matching items are
    ''' exported or excluded. Otherwise it writes a single no-rule row. Example:
    ''' ApplyExportCondition True with zero MetadataRules still gives the no-rule row. And reads
    ''' MetadataRules.Count even when the flag is False.
    ''' </summary>
    Private Sub WriteListSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Dim isExportText As Boolean = False
        Try
            If Not pTask.ListRuleSettings Is Nothing Then
                Dim ruleSetting As Exporting.Model.MetadataRuleSettings
                ruleSetting = pTask.ListRuleSettings

                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.ListRulesHeader())
                WriteTBodyStartTag()
                isExportText = True

                If ruleSetting.ApplyExportCondition And pTask.MetadataRules.Count > 0 Then
                    WriteGridRow(StringTable.ApplyRuleLabel(), StringTable.ApplyRuleText())
                    Dim Rule As New System.Text.StringBuilder
                    For Each item As Exporting.Model.ExportRules In pTask.MetadataRules
                        Rule.AppendFormat(StringTable.RuleItemFormat(), item.DisplayRule)
                    Next
                    WriteGridRow(StringTable.RulesLabel(), Rule.ToString())


                    If ruleSetting.ExportIfRuleSatisfied Then
                        WriteGridRow(StringTable.ExportConditionLabel(), StringTable.ExportListItemsText())
                    Else
                        WriteGridRow(StringTable.ExportConditionLabel(), StringTable.DoNotExportListItemsText())
                    End If
                Else
                    WriteGridRow(StringTable.ApplyRuleLabel(), StringTable.NoListRuleText())

                End If
            End If

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.RulesLogAction(), ex.Message)
        Finally
            If isExportText Then
                WriteTBodyEndTag()
                WriteTableEndTag()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Folder rule section. It has the same layout as WriteListSettings, driven by
    ''' FolderRuleSettings and FolderMetadataRules and using folder-specific texts.
    ''' </summary>
    Private Sub WriteFolderSubfolderSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Dim isExportText As Boolean = False
        Try
            If Not pTask.FolderRuleSettings Is Nothing Then
                Dim ruleSetting As Exporting.Model.FolderRuleSettings
                ruleSetting = pTask.FolderRuleSettings

                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.FolderRulesHeader())
                WriteTBodyStartTag()
                isExportText = True

                If ruleSetting.ApplyExportCondition And pTask.FolderMetadataRules.Count > 0 Then
                    WriteGridRow(StringTable.ApplyRuleLabel(), StringTable.ApplyRuleText())
                    Dim Rule As New System.Text.StringBuilder
                    For Each item As Exporting.Model.ExportRules In pTask.FolderMetadataRules
                        Rule.AppendFormat(StringTable.RuleItemFormat(), item.DisplayRule)
                    Next
                    WriteGridRow(StringTable.RulesLabel(), Rule.ToString())


                    If ruleSetting.ExportIfRuleSatisfied Then
                        WriteGridRow(StringTable.ExportConditionLabel(), StringTable.ExportFoldersText())
                    Else
                        WriteGridRow(StringTable.ExportConditionLabel(), StringTable.DoNotExportFoldersText())
                    End If
                Else
                    WriteGridRow(StringTable.ApplyRuleLabel(), StringTable.NoFolderRuleText())

                End If
            End If

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.RulesLogAction(), ex.Message)
        Finally
            If isExportText Then
                WriteTBodyEndTag()
                WriteTableEndTag()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Item rule section. It has the same layout again, using ItemRuleSettings and
    ''' ItemMetadataRules with item-specific texts.
    ''' </summary>
    Private Sub WriteItemSettings(ByVal pTask As Exporting.Model.TaskSettings)
        Dim isExportText As Boolean = False
        Try
            If Not pTask.ItemRuleSettings Is Nothing Then
                Dim ruleSetting As Exporting.Model.ItemRuleSettings
                ruleSetting = pTask.ItemRuleSettings

                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.ItemRulesHeader())
                WriteTBodyStartTag()
                isExportText = True

                If ruleSetting.ApplyExportCondition And pTask.ItemMetadataRules.Count > 0 Then
                    WriteGridRow(StringTable.ApplyRuleLabel(), StringTable.ApplyRuleText())
                    Dim Rule As New System.Text.StringBuilder
                    For Each item As Exporting.Model.ExportRules In pTask.ItemMetadataRules
                        Rule.AppendFormat(StringTable.RuleItemFormat(), item.DisplayRule)
                    Next
                    WriteGridRow(StringTable.RulesLabel(), Rule.ToString())

                    If ruleSetting.ExportIfRuleSatisfied Then
                        WriteGridRow(StringTable.ExportConditionLabel(), StringTable.ExportItemsText())
                    Else
                        WriteGridRow(StringTable.ExportConditionLabel(), StringTable.DoNotExportItemsText())
                    End If
                Else
                    WriteGridRow(StringTable.ApplyRuleLabel(), StringTable.NoItemRuleText())

                End If
            End If

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.RulesLogAction(), ex.Message)
        Finally
            If isExportText Then
                WriteTBodyEndTag()
                WriteTableEndTag()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Selected search results section, written for list tasks and for search tasks in Preview
    ''' mode. The parentheses make the And bind inside the Or. Only a title row is emitted, and
    ''' WriteTargetSettingsHtml calls this only outside HTML-setting mode.
    ''' </summary>
    Private Sub WriteSelectedSearchResults(ByVal _Task As Exporting.Model.TaskSettings)
        If _Task.TaskType = StringTable.ListTaskType() Or (_Task.TaskType = StringTable.SearchTaskType() _
            And _Task.SearchOptions.SearchBy = Exporting.Model.SearchOptions.SearchOptionsType.Preview) Then
            Try
                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.SelectedSearchResultsHeader())
                WriteTBodyStartTag()
                m_Sb.AppendLine(StringTable.SearchResultsRowStart())
                m_Sb.AppendLine(StringTable.SearchResultsTitleCell())
                m_Sb.AppendLine(StringTable.SearchResultsRowEnd())
            Catch ex As Exception
                Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.SearchResultsLogAction(), ex.Message)
            Finally
                WriteTBodyEndTag()
                WriteTableEndTag()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Alternate header section, opened only when there is at least one header. It writes a
    ''' column-heading row, then one row per header with the column name as label and the alternate
    ''' name as value.
    ''' </summary>
    Private Sub WriteAlternateHeader(ByVal pTask As Exporting.Model.TaskSettings)
        Try
            Dim _AlternateHeader As Exporting.Model.AlternateHeader
            If pTask.AlternateHeaders.Count > 0 Then
                WriteTableStartTag()
                WriteCollapsibleHeader(StringTable.AlternateHeadersHeader())
                WriteTBodyStartTag()
                WriteTBodyStartTag()
                WriteGridRow(StringTable.AlternateHeaderColumnLabel(), StringTable.AlternateHeaderValueLabel())
                For Each _AlternateHeader In pTask.AlternateHeaders
                    WriteGridRow(_AlternateHeader.ColumnName, _AlternateHeader.AlternateName)
                Next

                WriteTBodyEndTag()
            End If

        Catch ex As Exception
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.AlternateHeadersLogAction(), ex.Message)
        Finally
            WriteTBodyEndTag()
            WriteTableEndTag()
        End Try
    End Sub
    ''' <summary>
    ''' Appends one row for the column tables. The label cell is omitted when pLabel is empty; the
    ''' cells then follow in the order pValue2, pValue, pValue3. pValue gets a different wrapper
    ''' when it equals DefaultFormatText or a second fixed string. Values go in without the
    ''' replacements WriteGridRow applies, and VB's &amp; turns a Nothing value into an empty cell.
    ''' </summary>
    Private Sub WriteTargetSettingsRow(ByVal pLabel As String, ByVal pValue As String, ByVal pValue2 As String, ByVal pValue3 As String)
        m_Sb.AppendLine(StringTable.TableRowStart())
        If Not String.IsNullOrEmpty(pLabel) Then
            m_Sb.AppendLine(StringTable.DecodeAt28528Len12() & pLabel & StringTable.DecodeAt27934Len10())
        End If
        m_Sb.AppendLine(StringTable.DecodeAt28528Len12() & pValue2 & StringTable.DecodeAt27934Len10())
        If String.Equals(StringTable.DefaultFormatText(), pValue) Or String.Equals(StringTable.DecodeAt124594Len34(), pValue) Then
            m_Sb.AppendLine(StringTable.DecodeAt28528Len50() & pValue & StringTable.DecodeAt27920Len24())
        Else
            m_Sb.AppendLine(StringTable.DecodeAt28528Len12() & pValue & StringTable.DecodeAt27934Len10())
        End If
        m_Sb.AppendLine(StringTable.DecodeAt28528Len12() & pValue3 & StringTable.DecodeAt27934Len10())
        m_Sb.AppendLine(StringTable.TableRowEnd())
        m_Sb.AppendLine("")
    End Sub
    ''' <summary>
    ''' Finishes the report: appends the closing markup, hands the complete text to the browser,
    ''' then empties and drops the builder. A later Export must therefore go through ValidateHTML
    ''' again before any Write helper can run.
    ''' </summary>
    Private Sub WriteFooterInBrowser()
        m_Sb.AppendLine(StringTable.DecodeAt43328Len14())
        m_WebBrowser.DocumentText = m_Sb.ToString()
        m_Sb.Remove(0, m_Sb.Length)
        m_Sb = Nothing
    End Sub
    ''' <summary>
    ''' Returns the credential description for the task: a saved-credentials prefix when
    ''' SaveCredentials is set, otherwise a user prefix, each followed by DomainUserName and the
    ''' same suffix. Exit Try skips the second concatenation, and String.Concat treats a Nothing
    ''' DomainUserName as empty. Any exception, including one from a Nothing task or source site, is
    ''' logged and yields an empty string.
    ''' </summary>
    Private Function GetUserCredentials(ByVal pTask As Exporting.Model.TaskSettings) As String
        Dim value As String = String.Empty

        Try
            If pTask.SourceSite.SaveCredentials Then
                value = String.Concat(value, StringTable.SavedCredentialsPrefix(), pTask.SourceSite.DomainUserName, StringTable.CredentialsSuffix())
                Exit Try
            End If
            value = String.Concat(value, StringTable.UserCredentialsPrefix(), pTask.SourceSite.DomainUserName, StringTable.CredentialsSuffix())
        Catch ex As Exception
            value = String.Empty
            Logging.ErrorLogger.GetInstance.WriteToLog(StringTable.TargetSettingsLogSource(), StringTable.UserCredentialsLogAction(), ex.Message)
        End Try
        Return value
    End Function
#End Region
End Class
End Namespace
