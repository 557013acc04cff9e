' Renders the stored settings of one task as an HTML report inside a WinForms WebBrowser. Load
' reads TaskSettings from the settings path and then calls section writers, and the task type
' decides which ones run. Distribute-folder types get only the first three sections, and the other
' types get the full list in a fixed order. Every section is built from the same parts:
' StartParagraph, a title, a table of rows added through AddTableRow or one of the mapping-row
' helpers, then EndTable and EndParagraph. Most writers log their own exceptions through
' ActiveErrorLogWriter, so one failing section still lets the later ones write. Along the way
' OnLoad stores the credential switches from WriteCommandLineArguments in TaskAccountName.
Imports System.Text
Imports Pelvera.Windows.Application.Logging.ErrorLog
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.XPlica.UIManagement
    ''' <summary>
    ''' Builds a read-only HTML summary of one saved task and shows it in the supplied WebBrowser.
    ''' All output goes through one StringBuilder that exists only during a Load call. OnPrepareLoad
    ''' creates it, the Write methods append to it, and OnEndLoad hands the text to the browser and
    ''' releases it. No Write method can run outside Load.
    ''' </summary>
    Public Class TaskSummaryViewer
#Region " Fields "

        ''' <summary>
        ''' Passed together with _taskType and _taskSettingsPath to TaskSettings.CreateInstance on
        ''' every Load. None of the three fields is changed after construction, so each Load reads
        ''' the same stored task again.
        ''' </summary>
        Private _taskName As String

        ''' <summary>
        ''' Used only as an argument to CreateInstance. The choice of sections reads
        ''' setting.TaskType from the loaded settings, not this field, so the two can differ without
        ''' this class noticing.
        ''' </summary>
        Private _taskType As String

        ''' <summary>
        ''' Receives the finished page in OnEndLoad through DocumentText. The viewer never creates
        ''' or disposes it. A Nothing browser is not checked here and only fails at that final
        ''' assignment, which Load does not trap.
        ''' </summary>
        Private _contentBrowser As System.Windows.Forms.WebBrowser

        ''' <summary>
        ''' Re-read on every Load, so changes made to the settings file between calls show up in the
        ''' next page.
        ''' </summary>
        Private _taskSettingsPath As String

        Private _cancelLoad As Boolean

        ''' <summary>
        ''' Set during OnLoad to the credential switches from WriteCommandLineArguments. Empty when
        ''' the settings could not be loaded.
        ''' </summary>
        Private _taskAccountName As String

        ''' <summary>
        ''' Holds the page only between OnPrepareLoad and OnEndLoad; it is Nothing at all other
        ''' times.
        ''' </summary>
        Private _documentTextBuilder As System.Text.StringBuilder

#End Region ' Fields

#Region " Constructor "

        ''' <summary>
        ''' Only stores the arguments. The task settings are read again from taskSettingsPath each
        ''' time Load runs.
        ''' </summary>
        Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal contentBrowser As System.Windows.Forms.WebBrowser, ByVal taskSettingsPath As String)
            ' The constructor stores its arguments without checking them. A bad name, type or path
            ' only shows up later, when CreateInstance throws inside OnLoad and the page shows the
            ' message instead of the sections.
            _taskName = taskName
            _taskType = taskType
            _contentBrowser = contentBrowser
            _taskSettingsPath = taskSettingsPath
        End Sub

#End Region ' Constructor

#Region " Methods "

        ''' <summary>
        ''' Each call replaces the browser's whole document instead of adding to it. Calling Load
        ''' twice therefore shows only the second result, built from a fresh read of the settings
        ''' file.
        ''' </summary>
        Public Sub Load()
            ' OnPrepareLoad returns False only when the builder cannot be created. Nothing is
            ' written in that case, and the browser keeps the page it already shows.
            If Me.OnPrepareLoad Then
                ' The stylesheet and the opening body tag must come first so that they precede
                ' every section in the final text. Moving this call after OnLoad would put the
                ' style block after the content.
                Me.OnBeginLoad()
                ' OnLoad traps every exception itself. OnEndLoad therefore always runs after it,
                ' and the browser gets whatever was built, followed by the closing tags.
                Me.OnLoad()
                Me.OnEndLoad()
            End If
        End Sub

        Public Property CancelLoad() As Boolean
            Get
                Return _cancelLoad
            End Get
            Set(ByVal value As Boolean)
                _cancelLoad = value
            End Set
        End Property

        ''' <summary>
        ''' Read after Load. OnLoad overwrites any value assigned before it runs.
        ''' </summary>
        Public Property TaskAccountName() As String
            Get
                Return _taskAccountName
            End Get
            Set(ByVal value As String)
                _taskAccountName = value
            End Set
        End Property

        ''' <summary>
        ''' Creates the builder for one Load call. If that throws, the error is logged and False is
        ''' returned, which makes Load skip all output.
        ''' </summary>
        Private Function OnPrepareLoad() As Boolean
            ' Starts False, so a throw before the assignment below leaves Load with nothing to do
            ' and the browser unchanged.
            Dim result As Boolean = False
            Try
                ' Initialize variables.
                _documentTextBuilder = New System.Text.StringBuilder()
                ' Set only after the builder exists. OnBeginLoad and every writer use
                ' _documentTextBuilder without a Nothing check, so they depend on this success
                ' path.
                result = True
            Catch ex As Exception
                ' Only the exception message is passed to the log, with the UI source and title
                ' resources. The stack trace is not written.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionTitle, ex.Message)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Writes the stylesheet and opens the body. The heading, paragraph and templateTable class
        ''' names are referenced by the writers below, so a renamed class must be changed in both
        ''' places.
        ''' </summary>
        Private Sub OnBeginLoad()
            ' Prepare the document header.
            _documentTextBuilder.AppendLine("<style type=""text/css"">")
            _documentTextBuilder.AppendLine("body{font:xx-small ""Verdana"";}")
            ' The class-qualified rules match the markup written elsewhere: h3.heading by
            ' WriteTableTitle, h4.paragraph by StartParagraph, and the templateTable rules by
            ' StartTemplateTable and the header cells of the mapping writers.
            _documentTextBuilder.AppendLine("h2.heading{font-size:9pt;color:darkred;}")
            _documentTextBuilder.AppendLine("h3.heading{font-size:8pt;}")
            _documentTextBuilder.AppendLine("h4.paragraph{padding-left: 20px;font-size:10pt;}")
            _documentTextBuilder.AppendLine("p.item{font-size:7.5pt;}")
            ' The unqualified table, th and td rules style every table, including the outer table
            ' that OnLoad opens around all sections. The templateTable rules only change width and
            ' header colour for the mapping tables.
            _documentTextBuilder.AppendLine("table{width:100%;font-family:verdana,arial,sans-serif;color:#333;border-width: 1px;border-color: #729ea5;border-collapse: collapse;}")
            _documentTextBuilder.AppendLine("th{border-width: 1px;color:darkblue; padding: 5px;border-style: solid;border-color: #729ea5;background-color: #d4d0c2;}")
            _documentTextBuilder.AppendLine("tr{background-color: #ffffff;}")
            _documentTextBuilder.AppendLine("td{border-width: 1px;padding: 3px;border-style: solid;border-color: #729ea5;}")
            ' Template tables are half width, and their header cells take 30 percent of that with
            ' black text. Ordinary header cells get the dark blue from the th rule above.
            _documentTextBuilder.AppendLine("table.templateTable{width:50%;font-family:verdana,arial,sans-serif;color:#333;border-width: 1px;border-color: #729ea5;border-collapse: collapse;}")
            _documentTextBuilder.AppendLine("th.templateTable{width:30%;border-width: 1px;color:#000;padding-left: 5px;padding-right: 5px;border-style: solid;border-color: #729ea5;background-color: #d4d0c2;}")
            _documentTextBuilder.AppendLine("</style>")
            ' Every section appended by OnLoad comes after this tag, and OnEndLoad writes the
            ' matching close.
            _documentTextBuilder.AppendLine("<body>")
        End Sub

        ''' <summary>
        ''' Reads the settings, builds the account switches, then calls the section writers for the
        ''' task type. The outer Try catches anything a writer lets escape, such as an exception in
        ''' an If condition evaluated before that writer's own Try. The outer table's closing tag is
        ''' then not written, and the writers after the failing one do not run.
        ''' </summary>
        Private Sub OnLoad()
            ' Declared outside the Try so that both the inner Catch and the If below see it. It
            ' stays Nothing when CreateInstance throws.
            Dim setting As TaskSettings = Nothing
            Try
                ' Start the outer table.
                _documentTextBuilder.AppendLine("<table><tbody>")

                ' Inner Try around loading the settings. On failure the error is logged and its
                ' message written into the page, and setting stays Nothing. The rest of OnLoad
                ' then only closes the outer table, so the page shows the message and no sections.
                Try
                    ' Cleared before the settings are read. If CreateInstance throws,
                    ' TaskAccountName is left empty instead of keeping the switches of the task
                    ' shown before.
                    _taskAccountName = String.Empty
                    ' The result of this call decides every section below, because each writer
                    ' reads its options from it.
                    setting = TaskSettings.CreateInstance(_taskName, _taskType, _taskSettingsPath)
                    ' WriteCommandLineArguments returns an empty string instead of throwing, so
                    ' this assignment completes whenever CreateInstance has returned.
                    _taskAccountName = WriteCommandLineArguments(setting)
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionTaskSettings, ex.Message)
                    ' The exception message is appended as raw text inside the h4, without the
                    ' angle-bracket replacement that AddTableRow applies to values.
                    _documentTextBuilder.AppendLine("<tr><td><br><h4 class=""paragraph"">" + ex.Message + "</h4>")
                End Try

                ' Also False when CreateInstance returned Nothing without throwing. In that case
                ' the page holds an empty outer table with no message.
                If setting IsNot Nothing Then

                    ' Task details, site settings and batch options run for every task type,
                    ' including distribute-folder types, and appear first in the page.
                    WriteTaskDetails(setting)

                    ' The call is unconditional because WriteSiteSettings checks TaskType itself
                    ' and writes nothing for any type except the plain migration type.
                    WriteSiteSettings(setting)

                    ' WriteBatchFileOptions also filters on TaskType inside. It writes nothing
                    ' unless the task is a site-collection migration or a distribute-folder type,
                    ' and even then only when a batch file name is stored.
                    WriteBatchFileOptions(setting)

                    ' This is a Contains test, not equality. Any task type whose name includes the
                    ' distribute-folder type name gets only task details, site settings and batch
                    ' options. Inside this block TaskType never contains that name, so the
                    ' writers' own "<>" tests against it always pass here.
                    If Not setting.TaskType.Contains(My.Resources.DistributeFolderTypeName) Then
                        ' The order of the calls below is the order of the sections in the page.
                        WriteExportItems(setting)
                        ' WriteSettings filters on four task types itself and writes no paragraph
                        ' for the others.
                        WriteSettings(setting)

                        ' The UI settings section is always written in this branch. It skips
                        ' itself only on exact equality with the distribute-folder name, and no
                        ' task type reaching this point contains that name.
                        WriteUISettings(setting)

                        ' Writes nothing when ExportSharePointViews is None.
                        WriteViewOptions(setting)

                        ' Both retain-ID writers test the same ExportSharePointColumns condition,
                        ' so the two sections appear or vanish together.
                        WriteRetainDocumentIDOption(setting)

                        WriteRetainListItemIDOption(setting)

                        ' The template-name summary comes before the detail tables that the four
                        ' mapping writers below produce for the same templates.
                        WriteMappingOptions(setting)

                        ' Each of these writers writes nothing when its template name is empty, so
                        ' only named templates get a detail table.
                        WriteUserMapping(setting)
                        WriteDomainMapping(setting)
                        WritePermissionMapping(setting)
                        ' Can write up to three tables: folder details, file details and, when the
                        ' template maps columns, a column table.
                        WriteColumnrMapping(setting)

                        ' These three writers also skip their section when their template name is
                        ' empty.
                        WriteReferenceColumns(setting)
                        WriteColumnCreationOptions(setting)
                        WriteListCreationOptions(setting)

                        WritePermissionSettings(setting)

                        ' Folder options appear only for site-collection migration, after the
                        ' permission settings and before the migration rules.
                        If setting.TaskType = My.Resources.SiteCollectionMigrationType Then
                            WriteFolderOptions(setting)
                        End If
                        ' Delegates to the four rule writers. For non-migration tasks, each of
                        ' them leaves its section out when its rule settings are Nothing.
                        WriteMigrationConditions(setting)
                    End If

                End If

                'End the document .
                _documentTextBuilder.AppendLine("<br></tbody></table>")
            Catch ex As Exception
                ' Reached only when an exception escapes a writer's own handling. The remaining
                ' writers are skipped and the outer table is not closed, but OnEndLoad still
                ' appends the body and html closing tags.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionTaskSettings, ex.Message)
                'Exception during report load
            Finally
                setting = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Called by Load only after OnPrepareLoad succeeded, so the builder is guaranteed to exist
        ''' here. It must run after OnLoad for the page to contain the sections.
        ''' </summary>
        Private Sub OnEndLoad()
            ' End the (document)
            _documentTextBuilder.AppendLine("</body></html>")
            ' The whole page is assigned to the browser in one step. Nothing is displayed until
            ' every section has been appended.
            _contentBrowser.DocumentText = _documentTextBuilder.ToString
            ' The builder is emptied and released here. Any Write method called after this fails
            ' with a null reference. The next Load creates a fresh builder in OnPrepareLoad.
            _documentTextBuilder.Remove(0, _documentTextBuilder.Length)
            _documentTextBuilder = Nothing
        End Sub

        ''' <summary>
        ''' StartParagraph and EndParagraph enclose each section. Writers pair them with StartTable
        ''' and EndTable, mostly in Finally, so an exception in the middle of a section still closes
        ''' the markup it opened.
        ''' </summary>
        Private Sub StartParagraph()
            ' Opens a row and a cell inside the outer table from OnLoad. The h4 stays open, so the
            ' section title and its inner table nest inside it until EndParagraph.
            _documentTextBuilder.AppendLine("<tr><td><br><h4 class=""paragraph"">")
        End Sub

        Private Sub EndParagraph()
            ' Must follow EndTable so that the inner table closes inside the h4 that
            ' StartParagraph opened.
            _documentTextBuilder.AppendLine("</h4></tr>")
        End Sub

        ''' <summary>
        ''' Writes the section title as a header cell followed by an empty row, with two line breaks
        ''' before it to space the sections apart.
        ''' </summary>
        Private Sub WriteTableTitle(ByVal title As String)
            ' The title is inserted without escaping. Writers that append a template name to a
            ' label resource put that name into the markup exactly as stored.
            _documentTextBuilder.AppendLine("<br><br>")
            _documentTextBuilder.AppendLine("<th><h3 class=""heading"">" + title + "</h3></th>")
            _documentTextBuilder.AppendLine("<tr></tr>")
        End Sub

        Private Sub StartTable()
            ' Every call must be matched by EndTable. The writers make the match either in a
            ' Finally or in the statements straight after their Try.
            _documentTextBuilder.AppendLine("<table><tbody>")
        End Sub

        ''' <summary>
        ''' Writes a two-cell row. Only the value is escaped, and only by replacing the opening and
        ''' closing angle-bracket resources; the name is inserted as given. Pass
        ''' manualHyperTextEscaping True when the value is markup meant to render. With escaping on,
        ''' a Nothing value throws inside Replace, and the calling section's Catch logs it.
        ''' </summary>
        Private Sub AddTableRow(ByVal name As String, ByVal value As String, Optional ByVal isLinkText As Boolean = False, Optional ByVal manualHyperTextEscaping As Boolean = False)
            _documentTextBuilder.AppendLine("<tr>")
            ' The label cell is written as given. A label that already holds escapes, such as the
            ' column-mapping labels built in WriteSettings, keeps them and renders them as
            ' brackets.
            _documentTextBuilder.AppendLine("<td> " + name + " </td>")

            If manualHyperTextEscaping = False Then
                ' Each Replace swaps one bracket character for its escape resource. Other
                ' HTML-special characters, such as ampersands, are left as they are.
                value = value.Replace(Pelvera.Windows.Application.Convertor.Convert.ToString(Pelvera.Windows.Application.BaseStringResources.OpeningAngleBracket), Pelvera.Windows.Application.BaseStringResources.AngleBracketHtmlEscape)
                value = value.Replace(Pelvera.Windows.Application.Convertor.Convert.ToString(Pelvera.Windows.Application.BaseStringResources.ClosingAngleBracket), Pelvera.Windows.Application.BaseStringResources.InvertedAngleBracketHTMLEscape)
            End If

            If isLinkText = True Then
                _documentTextBuilder.AppendLine("<td><a>" + value + "</b></td>")
            Else
                ' Bold is chosen by comparing the label text with the Name resource, so only rows
                ' labelled with that exact text are bolded.
                If name = My.Resources.Name Then
                    _documentTextBuilder.AppendLine("<td><b>" + value + "</b></td>")
                Else
                    _documentTextBuilder.AppendLine("<td>" + value + "</td>")
                End If
            End If
            _documentTextBuilder.AppendLine("</tr>")
            ' The trailing blank line only separates rows in the generated text and has no effect
            ' on the rendered page.
            _documentTextBuilder.AppendLine()
        End Sub

        ''' <summary>
        ''' Adds column mapping items to the referenced table.
        ''' </summary>
        Private Sub AddMappingTableRow(ByVal destination As String, ByVal type As String, ByVal source As String, ByVal defaultvalue As String)
            ' An empty or Nothing type, source or default argument produces no cell. A row
            ' therefore has the destination cell plus one cell per non-empty argument. Example:
            ' ("alice", "", "", "bob") gives <td>alice</td><td>bob</td>, which fits a two-column
            ' header.
            _documentTextBuilder.AppendLine("<tr>")
            ' The destination cell is always written, even when it is empty or Nothing, so every
            ' row has at least one cell.
            _documentTextBuilder.AppendLine("<td>" + destination + "</td>")

            If String.IsNullOrEmpty(type) = False Then
                _documentTextBuilder.AppendLine("<td>" + type + "</td>")
            End If

            If String.IsNullOrEmpty(source) = False Then
                _documentTextBuilder.AppendLine("<td>" + source + "</td>")
            End If

            If String.IsNullOrEmpty(defaultvalue) = False Then
                _documentTextBuilder.AppendLine("<td>" + defaultvalue + "</td>")
            End If

            _documentTextBuilder.AppendLine("</tr>")
            _documentTextBuilder.AppendLine()
        End Sub

        ''' <summary>
        ''' Same cell rule as AddMappingTableRow: an empty field name, type or value writes no cell.
        ''' No argument is escaped here, so the values go into the page as given.
        ''' </summary>
        Private Sub AddColumnCreationRow(ByVal sourceUrl As String, ByVal fieldName As String, ByVal type As String, ByVal value As String)
            _documentTextBuilder.AppendLine("<tr>")
            _documentTextBuilder.AppendLine("<td>" + sourceUrl + "</td>")

            If String.IsNullOrEmpty(fieldName) = False Then
                _documentTextBuilder.AppendLine("<td>" + fieldName + "</td>")
            End If

            If String.IsNullOrEmpty(type) = False Then
                _documentTextBuilder.AppendLine("<td>" + type + "</td>")
            End If

            If String.IsNullOrEmpty(value) = False Then
                _documentTextBuilder.AppendLine("<td>" + value + "</td>")
            End If

            _documentTextBuilder.AppendLine("</tr>")
            _documentTextBuilder.AppendLine()
        End Sub

        ''' <summary>
        ''' Closes the table opened most recently by StartTable or StartTemplateTable. Both open
        ''' with the same tbody, so one closing call fits either.
        ''' </summary>
        Private Sub EndTable()
            _documentTextBuilder.AppendLine("</tbody></table>")
        End Sub

        Private Sub StartTemplateTable()
            ' Uses the templateTable class, so the narrower template style applies. It is closed
            ' by the same EndTable as ordinary tables.
            _documentTextBuilder.AppendLine("<table class=""templateTable""><tbody>")
        End Sub

        ''' <summary>
        ''' Shown only for plain migration tasks. Source and destination are in separate Try blocks,
        ''' so a failure reading one site still lets the other be shown, and each Finally closes its
        ''' own table.
        ''' </summary>
        Private Sub WriteSiteSettings(ByVal settings As TaskSettings)
            ' An exact equality test, unlike the Contains test OnLoad uses for distribute-folder
            ' types. Only the plain migration type name matches.
            If settings.TaskType = My.Resources.MigrationTaskTypeName Then
                Try
                    StartParagraph()
                    WriteTableTitle(My.Resources.SourceDeatils)
                    StartTable()

                    ' A Nothing SourceSite throws here. The Catch then logs the source heading
                    ' with the message, so the log says which site failed.
                    AddTableRow(My.Resources.URL, settings.SourceSite.URL)
                    ' Writes the credential row directly into the table opened above.
                    GetCredentialTypeString(My.Resources.Credentials, settings.SourceSite, settings)
                Catch ex As Exception
                    ' Unlike most log calls in this class, this one passes the section heading and
                    ' the message together as an object array.
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionSiteDetail, New Object() {My.Resources.SourceDeatils, ex.Message})
                Finally
                    EndTable()
                    EndParagraph()
                End Try

                'Writes Destination site details
                Try
                    ' The destination block has its own Try. A Nothing DestinationSite is logged
                    ' without affecting the source table, which is already closed.
                    StartParagraph()
                    WriteTableTitle(My.Resources.DestinationDeatils)
                    StartTable()

                    AddTableRow(My.Resources.URL, settings.DestinationSite.URL)
                    GetCredentialTypeString(My.Resources.Credentials, settings.DestinationSite, settings)

                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionSiteDetail, New Object() {My.Resources.DestinationDeatils, ex.Message})
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Writes the same source and destination tables as WriteSiteSettings, under the same
        ''' task-type condition.
        ''' </summary>
        Private Sub WriteSourcesSiteSettings(ByVal settings As TaskSettings)
            If settings.TaskType = My.Resources.MigrationTaskTypeName Then
                Try
                    'Write SourceSiteDetails
                    StartParagraph()
                    WriteTableTitle(My.Resources.SourceDeatils)
                    StartTable()

                    AddTableRow(My.Resources.URL, settings.SourceSite.URL)
                    GetCredentialTypeString(My.Resources.Credentials, settings.SourceSite, settings)
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionSiteDetail, New Object() {My.Resources.SourceDeatils, ex.Message})
                Finally
                    EndTable()
                    EndParagraph()
                End Try

                'Write DestinationSiteDetails
                Try
                    StartParagraph()
                    WriteTableTitle(My.Resources.DestinationDeatils)
                    StartTable()

                    AddTableRow(My.Resources.URL, settings.DestinationSite.URL)
                    GetCredentialTypeString(My.Resources.Credentials, settings.DestinationSite, settings)

                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionSiteDetail, New Object() {My.Resources.DestinationDeatils, ex.Message})
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Dispalys batch file options
        ''' </summary>
        Private Sub WriteBatchFileOptions(ByVal settings As TaskSettings)
            ' Shown for site-collection migrations and for any type whose name contains the
            ' distribute-folder name. Only site-collection migrations also get the two credential
            ' rows.
            If settings.TaskType = My.Resources.SiteCollectionMigrationType Or settings.TaskType.Contains(My.Resources.DistributeFolderTypeName) Then
                ' Read before the emptiness test and outside the Try below. A Nothing BatchOptions
                ' therefore throws into OnLoad's outer handler instead of this writer's Catch.
                Dim batchFileName As String = settings.BatchOptions.BatchFileName
                ' VB string inequality treats Nothing as empty. A missing batch file name
                ' therefore also skips the section.
                If batchFileName <> String.Empty Then
                    StartParagraph()
                    ' The section is titled with the BCSUrl resource, the same resource
                    ' WriteMetadataOptions uses in its per-item labels.
                    WriteTableTitle(My.Resources.BCSUrl)
                    StartTable()

                    Try
                        ' manualHyperTextEscaping is True so the anchor tags reach the page as
                        ' markup. The batch file name inside the href is inserted without
                        ' escaping.
                        AddTableRow(My.Resources.Name, "<a href=" + """ " + batchFileName + """ ></a>", False, True)
                        ' Uses the batch-specific credential labels, which differ from the single
                        ' Credentials label that WriteSiteSettings uses.
                        If settings.TaskType = My.Resources.SiteCollectionMigrationType Then
                            GetCredentialTypeString(My.Resources.BatchSourceCredential, settings.SourceSite, settings)
                            GetCredentialTypeString(My.Resources.BatchDestinationCredential, settings.DestinationSite, settings)
                        End If
                    Catch ex As Exception
                        ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionBatchFileErrorMessage, ex.Message)
                    End Try
                    ' These calls sit after the Try, not in a Finally. The Catch does not rethrow,
                    ' so they run after a failure as well.
                    EndTable()
                    EndParagraph()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Listed columns are trimmed, blank entries are skipped, and each remaining name is
        ''' formatted with AppendingColumnFormat before being joined into one cell.
        ''' </summary>
        Private Sub WriteColumnOptions(ByVal settings As TaskSettings)
            ' Only the export option decides whether this section appears. The task type is not
            ' checked here, unlike in the two retain-ID writers.
            If settings.Metadata.ExportSharePointColumns <> ExportSharePointColumnsOptions.None Then
                StartParagraph()
                WriteTableTitle(My.Resources.SharePointColumns)
                StartTable()

                Try
                    'Writes exporting SharePoint Columns
                    Select Case settings.Metadata.ExportSharePointColumns
                        Case ExportSharePointColumnsOptions.AllColumnsAndContentType
                            AddTableRow(My.Resources.Columns, My.Resources.AllColumnsandContentType, False, False)
                        Case ExportSharePointColumnsOptions.ChoosenColumnsAndContentType
                            AddTableRow(My.Resources.Columns, My.Resources.ChoosenColumnsAndContentType, False, False)
                            Dim strColumnString As New StringBuilder

                            ' Neither Columns nor any of its entries may be Nothing, because Trim
                            ' is called on each entry.
                            For Each columnName As String In settings.Metadata.Columns
                                If columnName.Trim <> String.Empty Then
                                    ' AppendingColumnFormat is applied to each trimmed name in
                                    ' list order. The two characters removed below come from the
                                    ' start of the first formatted entry.
                                    strColumnString.AppendFormat(My.Resources.AppendingColumnFormat, columnName.Trim)
                                End If
                            Next
                            ' Drops the first two characters of the joined names. With no
                            ' non-blank names the builder is empty and the column row is left out.
                            If strColumnString.Length > 0 Then
                                strColumnString.Remove(0, 2)
                                AddTableRow(My.Resources.ColumnWindowTitle, strColumnString.ToString, False, False)
                            End If
                        Case ExportSharePointColumnsOptions.None
                            AddTableRow(My.Resources.Columns, My.Resources.NoneColumn, False, False)
                    End Select

                    'to write override sharepoint column option
                    AddTableRow(My.Resources.Override, CStr(IIf(settings.Metadata.OverrideSharePointColumns, My.Resources.ColumnOverride, My.Resources.ColumnNoOverride)), False, False)
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionColumnDetails, ex.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        Private Sub WriteRetainDocumentIDOption(ByVal settings As TaskSettings)
            ' Both tests short-circuit with AndAlso. The task-type test is equality, so a type
            ' that only contains the distribute-folder name still passes it.
            If settings.Metadata.ExportSharePointColumns <> ExportSharePointColumnsOptions.None AndAlso settings.TaskType <> My.Resources.DistributeFolderTypeName Then
                StartParagraph()
                WriteTableTitle(My.Resources.RetainDocumentIDOption)
                StartTable()
                Try
                    ' Yes and no are shown with the SumSelectedText and DifferencePasteStubText
                    ' resources, the same pair used for the other yes/no rows in this class.
                    If settings.ListOption.RetainDocumentId Then
                        AddTableRow(My.Resources.RetainDocumentID, My.Resources.SumSelectedText, False, False)
                    Else
                        AddTableRow(My.Resources.RetainDocumentID, My.Resources.DifferencePasteStubText, False, False)
                    End If
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionColumnDetails, ex.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        Private Sub WriteRetainListItemIDOption(ByVal settings As TaskSettings)
            If settings.Metadata.ExportSharePointColumns <> ExportSharePointColumnsOptions.None AndAlso settings.TaskType <> My.Resources.DistributeFolderTypeName Then
                StartParagraph()
                WriteTableTitle(My.Resources.RetainListItemIDOption)
                StartTable()
                Try
                    ' Same layout as the document-ID section, reading RetainListItemID and using
                    ' the list-item labels.
                    If settings.ListOption.RetainListItemID Then
                        AddTableRow(My.Resources.RetainListItemID, My.Resources.SumSelectedText, False, False)
                    Else
                        AddTableRow(My.Resources.RetainListItemID, My.Resources.DifferencePasteStubText, False, False)
                    End If
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionColumnDetails, ex.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        Private Sub WriteViewOptions(ByVal settings As TaskSettings)
            If settings.Metadata.ExportSharePointViews <> ExportSharePointViewsOptions.None AndAlso settings.TaskType <> My.Resources.DistributeFolderTypeName Then
                StartParagraph()
                WriteTableTitle(My.Resources.ViewValue)
                StartTable()

                Try
                    If settings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.AllViews Then
                        AddTableRow(My.Resources.Views, My.Resources.AllViews, False, False)
                    ElseIf settings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.SelectedViews OrElse settings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.SelectedViewAndContentType Then
                        ' SelectedViews and SelectedViewAndContentType share this row, so the page
                        ' does not tell them apart.
                        AddTableRow(My.Resources.Views, My.Resources.SelectedViews, False, False)
                    ElseIf settings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.None Then
                        AddTableRow(My.Resources.Views, My.Resources.NoneViews, False, False)
                    End If
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionViewDetails, ex.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        Private Sub WritePermissionSettings(ByVal settings As TaskSettings)
            If settings.TaskType <> My.Resources.DistributeFolderTypeName Then
                StartParagraph()
                WriteTableTitle(My.Resources.SpPermisiionSettingsTitle)
                StartTable()
                Try

                    ' Permission options other than the two listed leave the table with its title
                    ' only.
                    Select Case settings.PermissionSettings.option
                        Case SPPermissionSettings.PermissionOption.SamePermission
                            AddTableRow(My.Resources.SpPermisiionSettingsTitle, My.Resources.SamePermissionText, False, False)
                        Case SPPermissionSettings.PermissionOption.DifferentPermission
                            AddTableRow(My.Resources.SpPermisiionSettingsTitle, My.Resources.DifferentPermissionText, False, False)
                    End Select
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionViewDetails, ex.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        Private Sub WriteUISettings(ByVal settings As TaskSettings)
            If settings.TaskType <> My.Resources.DistributeFolderTypeName Then
                ' The section is opened before the Try and closed in Finally. If an option read
                ' below throws, the rows written before it stay in the page.
                StartParagraph()
                WriteTableTitle(My.Resources.UIPageSettings)
                StartTable()
                Try

                    ' Master page, home page and theme show None only for their None value; every
                    ' other value reads as Migrate.
                    If settings.WebPageOption.MasterPageOption = WebPageOptions.MasterPageOptions.None Then
                        AddTableRow(My.Resources.UISettingsMasterPage, My.Resources.None, False, False)
                    Else
                        ' Master-page values other than None are all reported with the same
                        ' Migrate text, so the page does not tell them apart.
                        AddTableRow(My.Resources.UISettingsMasterPage, My.Resources.Migrate, False, False)
                    End If

                    If settings.WebPageOption.HomePageOption = WebPageOptions.HomePageOptions.None Then
                        AddTableRow(My.Resources.DefaultHomePageSelected, My.Resources.None, False, False)
                    Else
                        AddTableRow(My.Resources.DefaultHomePageSelected, My.Resources.Migrate, False, False)
                    End If

                    If settings.WebPageOption.ThemeOption = WebPageOptions.ThemeOptions.None Then
                        ' Theme values follow the same two-way split as the master page and home
                        ' page rows.
                        AddTableRow(My.Resources.CustomTheme, My.Resources.None, False, False)
                    Else
                        AddTableRow(My.Resources.CustomTheme, My.Resources.Migrate, False, False)
                    End If

                    ' Alerts are tested the other way round: only the Migrate value shows Migrate,
                    ' and every other value shows None.
                    If settings.SharePointContentOptions.AlertOption = SPContentOptions.AlertOptions.Migrate Then
                        AddTableRow(My.Resources.Alerts, My.Resources.Migrate, False, False)
                    Else
                        AddTableRow(My.Resources.Alerts, My.Resources.None, False, False)
                    End If

                    ' Kinds are listed only when the overall web-part option is Migrate. Any other
                    ' overall value writes the single none row in the Else branch.
                    If settings.Webparts.option = WebParts.WebpartOptions.Migrate Then
                        AddTableRow(My.Resources.WebParts, My.Resources.WebPartsValue, False, False)
                        ' Each web-part kind set to Migrate appends its resource text. The first
                        ' two characters of the joined text are then dropped before it is shown.
                        Dim list As New StringBuilder
                        If settings.Webparts.landingPage = WebParts.WebpartOptions.Migrate Then
                            ' No separator is added between kinds. The texts are joined exactly as
                            ' the resources hold them, in the fixed order landing page, list view,
                            ' form, page.
                            list.Append(My.Resources.WebPartsLandingPage)
                        End If
                        If settings.Webparts.listViewWebparts = WebParts.WebpartOptions.Migrate Then
                            list.Append(My.Resources.WebpartsMobilityLibrary)
                        End If
                        If settings.Webparts.formWebparts = WebParts.WebpartOptions.Migrate Then
                            list.Append(My.Resources.WebpartsForms)
                        End If
                        If settings.Webparts.pageWebparts = WebParts.WebpartOptions.Migrate Then
                            list.Append(My.Resources.WebPartsField)
                        End If

                        ' The row and the Remove call are skipped when no web-part kind was
                        ' appended, so Remove never runs on an empty builder.
                        If Not String.IsNullOrEmpty(list.ToString) Then
                            list.Remove(0, 2)
                            AddTableRow(My.Resources.WebPartsList, list.ToString, False, False)
                        End If
                    Else
                        ' In this branch no kind row is written, whatever the four per-kind
                        ' options hold.
                        AddTableRow(My.Resources.WebParts, My.Resources.WebPartsNone, False, False)
                    End If

                    ' A workflow option other than Migrate or DoNotMigrate writes no workflow row.
                    ' A workflow type outside the three listed writes no type row.
                    If settings.SharePointContentOptions.WorkflowOption = SPContentOptions.WorkflowSettings.Migrate Then
                        AddTableRow(My.Resources.Workflows, My.Resources.Migrate, False, False)
                        If settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.ListWorkflow Then
                            AddTableRow(My.Resources.WorkflowType, My.Resources.ListWorkflow, False, False)
                        ElseIf settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.SiteWorkflow Then
                            AddTableRow(My.Resources.WorkflowType, My.Resources.SiteWorkflow, False, False)
                        ElseIf settings.SharePointContentOptions.WorkflowType = SPContentOptions.WorkflowTypes.WorkflowHistory Then
                            AddTableRow(My.Resources.WorkflowType, My.Resources.WorkflowHistory, False, False)
                        End If
                    ElseIf settings.SharePointContentOptions.WorkflowOption = SPContentOptions.WorkflowSettings.DoNotMigrate Then
                        ' DoNotMigrate reuses the general None text, not a workflow-specific text.
                        AddTableRow(My.Resources.Workflows, My.Resources.None, False, False)
                    End If

                Catch ex As Exception
                    ' Logged under UIPageSettingsDetails. Rows appended before the failure remain
                    ' in the page.
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIPageSettingsDetails, ex.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Export Metadata options
        ''' </summary>
        Private Sub WriteMetadataOptions(ByVal settings As TaskSettings)
            ' Starts from the task-wide metadata file. In the migration branch it is replaced by
            ' an item's BcsUrl whenever that column is not DBNull.
            Dim bcsUrl As String = settings.Lookup.MetadataFile

            StartParagraph()
            WriteTableTitle(My.Resources.MetadataFile)
            StartTable()
            Try
                ' Non-migration tasks show one metadata file for the whole task. Migration tasks
                ' show one block per export item, labelled with its source URL.
                If settings.TaskType <> My.Resources.MigrationTaskTypeName Then

                    ' VB's <> treats a Nothing metadata file as empty, so no file, worksheet or
                    ' rule rows are written for it.
                    If bcsUrl <> String.Empty Then
                        AddTableRow(My.Resources.TakeFolderNameFromSingleColumn, "<a href=" + """ " + bcsUrl + """ ></a>", False, True)

                        ' The worksheet row is written only for the two Excel extensions. Both
                        ' tests ignore case: the first uses the current culture (Nothing) and the
                        ' second the invariant culture.
                        If bcsUrl.EndsWith(My.Resources.ExcelExtension, True, Nothing) OrElse bcsUrl.EndsWith(My.Resources.ExcelOpenXmlExtension, True, System.Globalization.CultureInfo.InvariantCulture) Then
                            AddTableRow(My.Resources.WorksheetName, settings.Lookup.MetadataSheet, False, False)
                        End If

                        AddTableRow(My.Resources.RuleSetting, My.Resources.ColumnCreationtuple, False, False)

                        If settings.Lookup.MetadataOption = MetadataOptions.CreateAndPopulate Or settings.Lookup.MetadataOption = MetadataOptions.PopulateOnly Then
                            Dim columnListcolumnExportString As New StringBuilder

                            AddTableRow(My.Resources.Columns, columnListcolumnExportString.ToString, False, False)

                        End If
                    End If

                    ' The fill-in-field append row is written in both branches. An append type not
                    ' listed writes no row.
                    If settings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.None Then
                        ' The fill-in-field row is written even when no metadata file is set,
                        ' because this chain sits outside the bcsUrl test.
                        AddTableRow(My.Resources.FillInFieldAppendingOptions, My.Resources.NoneFillInFieldAppendingOptionText, False, False)
                    ElseIf settings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.AppendDestination Then
                        AddTableRow(My.Resources.FillInFieldAppendingOptions, My.Resources.AppendDestinationFillInFieldAppendingOptionText, False, False)
                    ElseIf settings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.AppendSource Then
                        AddTableRow(My.Resources.FillInFieldAppendingOptions, My.Resources.AppendSourceFillInFieldAppendingOptionText, False, False)
                    End If

                ElseIf settings.TaskType = My.Resources.MigrationTaskTypeName Then

                    ' Each content row is identified by its FileKey and FolderKey values, and Find
                    ' looks up the matching item row to read its BCS columns.
                    For Each row As DataRow In settings.ExportItems.ContentTable.Rows
                        ' FileKey and FolderKey name columns of ContentTable. A missing column
                        ' throws, and the Catch then ends the loop for all remaining items.
                        Dim sourceUrl As String = row(My.Resources.FileKey).ToString
                        Dim destinationUrl As String = row(My.Resources.FolderKey).ToString
                        Dim sheetName As String = String.Empty
                        Dim itemRow As DataRow
                        ' Find must return a row for every content row, because itemRow is indexed
                        ' below without a Nothing check.
                        itemRow = settings.ExportItems.Find(sourceUrl, destinationUrl)
                        If Not DBNull.Value.Equals(itemRow(My.Resources.BcsUrl)) Then
                            ' bcsUrl is not reset for each row. An item whose BcsUrl is DBNull
                            ' reuses the previous item's value, or the task-wide file for the
                            ' first item, while sheetName restarts empty for every row.
                            bcsUrl = itemRow(My.Resources.BcsUrl).ToString
                            sheetName = itemRow(My.Resources.BCSSheetName).ToString
                        End If

                        If bcsUrl <> String.Empty Then
                            ' The label joins the BCSUrl text, a literal opening bracket, the
                            ' source URL and QuoteCharacter. AddTableRow escapes only values, so
                            ' the bracket reaches the markup unchanged.
                            AddTableRow(My.Resources.BCSUrl + " <" + sourceUrl + My.Resources.QuoteCharacter, "<a href=" + """ " + bcsUrl + """ ></a>", False, True)

                            If bcsUrl.EndsWith(My.Resources.ExcelExtension, True, Nothing) OrElse bcsUrl.EndsWith(My.Resources.ExcelOpenXmlExtension, True, System.Globalization.CultureInfo.InvariantCulture) Then
                                ' The sheet name comes from the item row, not from
                                ' Lookup.MetadataSheet as in the non-migration branch.
                                AddTableRow(My.Resources.WorksheetName, sheetName, False, False)
                            End If

                            AddTableRow(My.Resources.RuleSetting, My.Resources.ColumnCreationtuple, False, False)

                            If settings.Lookup.MetadataOption = MetadataOptions.CreateAndPopulate Or settings.Lookup.MetadataOption = MetadataOptions.PopulateOnly Then
                                Dim columnListcolumnExportString As New StringBuilder

                                AddTableRow(My.Resources.Columns, columnListcolumnExportString.ToString, False, False)

                            End If
                        End If
                    Next

                    If settings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.None Then
                        AddTableRow(My.Resources.FillInFieldAppendingOptions, My.Resources.NoneFillInFieldAppendingOptionText, False, False)
                    ElseIf settings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.AppendDestination Then
                        AddTableRow(My.Resources.FillInFieldAppendingOptions, My.Resources.AppendDestinationFillInFieldAppendingOptionText, False, False)
                    ElseIf settings.Metadata.FillInFieldAppendType = Pelvera.XPlica.Exporting.Model.FillInFieldAppendType.AppendSource Then
                        AddTableRow(My.Resources.FillInFieldAppendingOptions, My.Resources.AppendSourceFillInFieldAppendingOptionText, False, False)
                    End If
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionColumnDetails, ex.Message)
            End Try
            ' Closed after the Try; the Catch only logs, so the table is closed after a failure
            ' too.
            EndTable()
            EndParagraph()
        End Sub

        ''' <summary>
        ''' Loads the mapping template named in Lookup.ColumnMappingTemplate on its own, separately
        ''' from the load in WriteColumnrMapping.
        ''' </summary>
        Private Sub WriteContentTypeOptions(ByVal settings As TaskSettings)
            Try
                Dim MapSetting As MappingSettings = MappingSettings.CreateInstance(settings.Lookup.ColumnMappingTemplate, False)
                ' The template is loaded before any markup is written for this section.
                StartParagraph()
                WriteTableTitle(My.Resources.ContentTypeLabel)
                StartTable()

                ' Every option except ApplyNone also shows the stored content type value on a
                ' second row.
                Select Case MapSetting.MetadataSettings.FolderContentTypeOption
                    Case ContentTypeOptions.ApplyNone
                        AddTableRow(My.Resources.FolderContentType, My.Resources.ApplyNone, False, False)
                    Case ContentTypeOptions.ApplyStaticValues
                        AddTableRow(My.Resources.FolderContentType, My.Resources.ApplyStaticValues, False, False)
                        AddTableRow(My.Resources.FolderContentTypeValue, MapSetting.MetadataSettings.FolderContentType, False, False)
                    Case ContentTypeOptions.ApplyDefaultContentTypeOfList
                        AddTableRow(My.Resources.FolderContentType, My.Resources.ApplyDefaultList, False, False)
                        AddTableRow(My.Resources.FolderContentTypeValue, MapSetting.MetadataSettings.FolderContentType, False, False)
                    Case ContentTypeOptions.ApplySourceValue
                        AddTableRow(My.Resources.FolderContentType, My.Resources.ApplySourceValue, False, False)
                        AddTableRow(My.Resources.FolderContentTypeValue, MapSetting.MetadataSettings.FolderContentType, False, False)
                End Select

                ' File options use the same four cases as the folder options above, with the file
                ' labels and the FileContentType value.
                Select Case MapSetting.MetadataSettings.FileContentTypeOption
                    Case ContentTypeOptions.ApplyNone
                        AddTableRow(My.Resources.FileContentType, My.Resources.ApplyNone, False, False)
                    Case ContentTypeOptions.ApplyStaticValues
                        AddTableRow(My.Resources.FileContentType, My.Resources.ApplyStaticValues, False, False)
                        AddTableRow(My.Resources.FileContentTypeValue, MapSetting.MetadataSettings.FileContentType, False, False)
                    Case ContentTypeOptions.ApplyDefaultContentTypeOfList
                        AddTableRow(My.Resources.FileContentType, My.Resources.ApplyDefaultList, False, False)
                        AddTableRow(My.Resources.FileContentTypeValue, MapSetting.MetadataSettings.FileContentType, False, False)
                    Case ContentTypeOptions.ApplySourceValue
                        AddTableRow(My.Resources.FileContentType, My.Resources.ApplySourceValue, False, False)
                        AddTableRow(My.Resources.FileContentTypeValue, MapSetting.MetadataSettings.FileContentType, False, False)
                End Select
            Catch ex As Exception
                ' Logged under UIContentTypeDetails. Rows written before the failure stay in the
                ' page.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIContentTypeDetails, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try

        End Sub

        ''' <summary>
        ''' WriteSettings for folder options
        ''' </summary>
        Private Sub WriteFolderOptions(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.FolderOptionsTitle)
                StartTable()

                ' IIf picks one of the two texts by CreateRootFolder, and CStr turns the Object
                ' result back into a String for AddTableRow.
                AddTableRow(My.Resources.RetainRootFolder, CStr(IIf(settings.FolderOptions.CreateRootFolder, My.Resources.SumSelectedText, My.Resources.DifferencePasteStubText)), False, False)
                ' Checked in this order: no content, structure only, top level only, with
                ' structure. When none is set, all content is reported. Only the first flag that
                ' is set is shown, even if the settings hold several.
                If settings.FolderOptions.DoNotImportAnyContent = True Then
                    AddTableRow(My.Resources.FolderContent, My.Resources.DoNotImportAnyContentWS, False, False)
                ElseIf settings.FolderOptions.ImportFolderStructureOnly = True Then
                    AddTableRow(My.Resources.FolderContent, My.Resources.ImportFolderStructure, False, False)
                ElseIf settings.FolderOptions.ImportTopLevelOnly = True Then
                    AddTableRow(My.Resources.FolderContent, My.Resources.ImportFoldeStructureImportLevel, False, False)
                ElseIf settings.FolderOptions.ImportWithFolderStructure Then
                    AddTableRow(My.Resources.FolderContent, My.Resources.ImportWithFolderStructureText, False, False)
                Else
                    AddTableRow(My.Resources.FolderContent, My.Resources.ImportAllContent, False, False)
                End If

                AddTableRow(My.Resources.CreateUnavailableFolder, CStr(IIf(settings.FolderOptions.CreateUnavailableFolders, My.Resources.SumSelectedText, My.Resources.DifferencePasteStubText)), False, False)
            Catch ex As Exception
                ' Logged under UIExceptionFolderOptions. Finally still closes the table and
                ' paragraph opened at the start of the Try.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionFolderOptions, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        ''' <summary>
        ''' Write file options 
        ''' </summary>
        Private Sub WriteFileOptions(ByVal settings As TaskSettings)
            ' Holds the text for the existing-file row first, then is reused for the checked-out
            ' row.
            Dim actionOption As String = ""
            Dim addDocumentText As String = ""

            Try
                ' The paragraph is opened inside the Try but closed in Finally. If StartParagraph
                ' itself throws, Finally still writes closing tags.
                StartParagraph()
                WriteTableTitle(My.Resources.FileOptions)
                StartTable()

                ' Any option not listed in this chain falls to the Else branch and shows
                ' ActionOption5; CheckoutForUpdate is one of these.
                If (settings.FileOptions.Option = Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.AddAlways) Then
                    actionOption = My.Resources.ActionOption0
                ElseIf (settings.FileOptions.Option = Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.AddOnlyIfNoneExists) Then
                    ' The existing-file chain has no ActionOption2. The resources used are 0, 1,
                    ' 3, 4 and 5.
                    actionOption = My.Resources.ActionOption1
                ElseIf (settings.FileOptions.Option = Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.ReplaceAllFilesOnlyIfSourceNewerandSameType) Then
                    actionOption = My.Resources.ActionOption3
                ElseIf (settings.FileOptions.Option = Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.CopybeforeName) Then
                    ' PrependText and AppendText fill the first and second placeholders of
                    ' ActionOption4.
                    actionOption = String.Format(My.Resources.ActionOption4, settings.FileOptions.PrependText, settings.FileOptions.AppendText)
                Else
                    actionOption = My.Resources.ActionOption5
                End If

                AddTableRow(My.Resources.ActionOptionFileName, actionOption, False, False)

                ' Only these two options get the row for an item checked out by another user.
                If settings.FileOptions.Option = Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.CheckoutForUpdate Or settings.FileOptions.Option = Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.ReplaceAllFilesOnlyIfSourceNewerandSameType Then
                    ' If UserCheckedOutAction is none of the three values, actionOption keeps the
                    ' existing-file text chosen above, and that text appears in this row.
                    If settings.FileOptions.UserCheckedOutAction = Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.Continueandpostafte Then
                        actionOption = My.Resources.ContinueandCheckBackin
                    ElseIf settings.FileOptions.UserCheckedOutAction = Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.Skiptheitem Then
                        actionOption = My.Resources.SkipTheItem
                    ElseIf settings.FileOptions.UserCheckedOutAction = Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions.Stopthejob Then
                        ' Stopthejob is the last value tested. A later value added to the enum
                        ' would fall through to the case where actionOption keeps the earlier
                        ' text.
                        actionOption = My.Resources.StopTheJob
                    End If

                    AddTableRow(My.Resources.ItemCheckedOutByAnotherUser, actionOption, False, False)
                End If

                ' Only Staticvalue and Append add a second row. Append shows NoCommentBuilder when
                ' no comment text is stored.
                If settings.FileOptions.CheckInCommentOption = CheckInCommentOptions.None Then
                    AddTableRow(My.Resources.Commentaddition, My.Resources.NoCommentAdd, False, False)

                ElseIf settings.FileOptions.CheckInCommentOption = CheckInCommentOptions.Staticvalue Then
                    AddTableRow(My.Resources.Commentaddition, My.Resources.AddStaticValue, False, False)
                    AddTableRow(My.Resources.CommentValue, settings.FileOptions.CheckInComments, False, False)
                ElseIf settings.FileOptions.CheckInCommentOption = CheckInCommentOptions.Destinationonly Then
                    AddTableRow(My.Resources.Commentaddition, My.Resources.DoNotIncludeSharepointAttachmentsText, False, False)
                ElseIf settings.FileOptions.CheckInCommentOption = CheckInCommentOptions.Append Then
                    ' The Append case is labelled with the ApplyStaticValues text, and the
                    ' Staticvalue case with AddStaticValue.
                    AddTableRow(My.Resources.Commentaddition, My.Resources.ApplyStaticValues, False, False)

                    addDocumentText = settings.FileOptions.CheckInComments
                    ' The empty check comes first, so a missing comment never reaches Replace.
                    If Not String.IsNullOrEmpty(addDocumentText) Then
                        addDocumentText = addDocumentText.Replace(Pelvera.Windows.Application.Convertor.Convert.ToString(Pelvera.Windows.Application.BaseStringResources.OpeningAngleBracket), Pelvera.Windows.Application.BaseStringResources.AngleBracketHtmlEscape)
                        addDocumentText = addDocumentText.Replace(Pelvera.Windows.Application.Convertor.Convert.ToString(Pelvera.Windows.Application.BaseStringResources.ClosingAngleBracket), Pelvera.Windows.Application.BaseStringResources.InvertedAngleBracketHTMLEscape)
                        AddTableRow(My.Resources.CommentBuilder, addDocumentText, False, False)
                    Else
                        AddTableRow(My.Resources.CommentBuilder, My.Resources.NoCommentBuilder, False, False)
                    End If
                End If

            Catch ex As Exception
                ' Logged under UIExceptionFileOptions. Rows written before the failure stay in the
                ' page.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionFileOptions, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        ''' <summary>
        ''' WriteMapping options
        ''' </summary>
        Private Sub WriteMappingOptions(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.MappingOptions)
                StartTable()

                ' Each template row shows the template name or a none text; VB "<>" treats a
                ' Nothing name as empty. The reference, column-creation and permission rows are
                ' left out for distribute-folder tasks.
                If settings.Lookup.UserTemplateName <> String.Empty Then
                    AddTableRow(My.Resources.UserMappingTemplate, settings.Lookup.UserTemplateName, False, False)
                Else
                    AddTableRow(My.Resources.UserMappingTemplate, My.Resources.NoneText, False, False)
                End If

                ' Domain and column-mapping templates follow the same name-or-none rule as the
                ' user template.
                If settings.Lookup.DomainTemplateName <> String.Empty Then
                    AddTableRow(My.Resources.DomainMappingTemplate, settings.Lookup.DomainTemplateName, False, False)
                Else
                    AddTableRow(My.Resources.DomainMappingTemplate, My.Resources.NoneText, False, False)
                End If

                If settings.Lookup.ColumnMappingTemplate <> String.Empty Then
                    AddTableRow(My.Resources.ColumnMappingTemplate, settings.Lookup.ColumnMappingTemplate, False, False)
                Else
                    AddTableRow(My.Resources.ColumnMappingTemplate, My.Resources.NoneText, False, False)
                End If

                If settings.TaskType <> My.Resources.DistributeFolderTypeName Then

                    If settings.ItemOptions.ReferenceTemplateName <> String.Empty Then
                        ' With a name set the row is labelled UIColumnRef. Without one it is
                        ' labelled ReferenceColumnTemplate and shows the None text, not the
                        ' NoneText used by the other rows.
                        AddTableRow(My.Resources.UIColumnRef, settings.ItemOptions.ReferenceTemplateName, False, False)
                    Else
                        AddTableRow(My.Resources.ReferenceColumnTemplate, My.Resources.None, False, False)
                    End If

                    If settings.Lookup.ColumnCreationOptionTemplateName <> String.Empty Then
                        AddTableRow(My.Resources.ColumnCreationTemplateName, settings.Lookup.ColumnCreationOptionTemplateName, False, False)
                    Else
                        AddTableRow(My.Resources.ColumnCreationTemplateName, My.Resources.NoneText, False, False)
                    End If

                    ' The permission template row is written only for non-distribute-folder types,
                    ' matching WritePermissionMapping, which OnLoad also calls only in that
                    ' branch.
                    If settings.Lookup.PermissionMappingTemplate <> String.Empty Then
                        AddTableRow(My.Resources.PermissionMappingTemplate, settings.Lookup.PermissionMappingTemplate, False, False)
                    Else
                        AddTableRow(My.Resources.PermissionMappingTemplate, My.Resources.NoneText, False, False)
                    End If

                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIMappingOptions, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try

        End Sub

        Private Sub WriteUserMapping(ByVal settings As TaskSettings)
            ' TableCreated becomes True only after the template table has been opened. If loading
            ' the template throws, Finally writes no closing tags and the section is absent from
            ' the page.
            Dim TableCreated As Boolean = False
            ' The same <> rule as in WriteMappingOptions: a Nothing or empty name skips the
            ' section without writing any markup.
            If settings.Lookup.UserTemplateName <> String.Empty Then
                ' The template is loaded before any markup is written. The four Boolean arguments
                ' to CreateInstance differ between the user, domain and permission writers only in
                ' which position is True.
                Try
                    'Retrieving the User Setting
                    Dim userSettings As UserMappingSettings = UserMappingSettings.CreateInstance(settings.Lookup.UserTemplateName, True, False, False, False)
                    StartParagraph()
                    ' The template name is appended to the label resource with no separator and
                    ' without escaping.
                    WriteTableTitle(My.Resources.UserMappingTemplate & settings.Lookup.UserTemplateName)
                    StartTemplateTable()
                    TableCreated = True
                    ' The header row is written by hand with templateTable header cells, not
                    ' through AddTableRow, so its labels are not escaped.
                    _documentTextBuilder.AppendLine("<tr>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.SourceUser & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.DestinationUser & "</th>")
                    _documentTextBuilder.AppendLine("</tr>")
                    _documentTextBuilder.AppendLine()
                    Dim MappedUsers As MappingUsers
                    ' Each entry writes one row. An empty list leaves only the header row.
                    For Each MappedUsers In userSettings.PermissionsMapping.UsersList
                        ' Source goes in the first argument and destination in the last, with type
                        ' and source left empty. The row then has exactly the two cells under the
                        ' two header cells above.
                        AddMappingTableRow(MappedUsers.Source, "", "", MappedUsers.Destination)
                    Next
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIMappingOptionsDetails, ex.Message)
                Finally
                    ' Only the table and paragraph opened above are closed. A load failure before
                    ' they were opened adds nothing to the page.
                    If TableCreated = True Then
                        EndTable()
                        EndParagraph()
                    End If
                End Try
            End If
        End Sub

        Private Sub WriteDomainMapping(ByVal settings As TaskSettings)
            Dim TableCreated As Boolean = False
            If settings.Lookup.DomainTemplateName <> String.Empty Then
                Try
                    'Retrieving the Domain Setting
                    Dim domainSettings As UserMappingSettings = UserMappingSettings.CreateInstance(settings.Lookup.DomainTemplateName, False, True, False, False)
                    StartParagraph()
                    WriteTableTitle(My.Resources.DomainMappingTemplate & settings.Lookup.DomainTemplateName)
                    StartTemplateTable()
                    TableCreated = True
                    ' Same header layout as the user mapping table, with the source and
                    ' destination domain labels.
                    _documentTextBuilder.AppendLine("<tr>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.SourceDomain & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.DestinationDomain & "</th>")
                    _documentTextBuilder.AppendLine("</tr>")
                    _documentTextBuilder.AppendLine()
                    Dim MappedDomains As MappingDomains
                    For Each MappedDomains In domainSettings.PermissionsMapping.DomainsList
                        ' Same two-cell layout as the user mapping rows: source domain first,
                        ' destination domain second.
                        AddMappingTableRow(MappedDomains.Source, "", "", MappedDomains.Destination)
                    Next
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIMappingOptionsDetails, ex.Message)
                Finally
                    ' Same close-only-if-opened rule as the user mapping writer.
                    If TableCreated = True Then
                        EndTable()
                        EndParagraph()
                    End If
                End Try
            End If
        End Sub

        Private Sub WritePermissionMapping(ByVal taskSettings As TaskSettings)
            Dim TableCreated As Boolean = False
            If taskSettings.Lookup.PermissionMappingTemplate <> String.Empty Then
                Try
                    'Retrieving the Permission Setting
                    Dim permissionSettings As UserMappingSettings = UserMappingSettings.CreateInstance(taskSettings.Lookup.PermissionMappingTemplate, False, False, True, False)
                    StartParagraph()
                    ' Labelled with PermissionMappingTemplate1, not the PermissionMappingTemplate
                    ' label that WriteMappingOptions uses for its summary row.
                    WriteTableTitle(My.Resources.PermissionMappingTemplate1 & taskSettings.Lookup.PermissionMappingTemplate)
                    StartTemplateTable()
                    TableCreated = True
                    _documentTextBuilder.AppendLine("<tr>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.SourcePermission & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.DestinationPermission & "</th>")
                    _documentTextBuilder.AppendLine("</tr>")
                    _documentTextBuilder.AppendLine()
                    Dim MappedPermission As MappingPermissions
                    For Each MappedPermission In permissionSettings.PermissionsMapping.PermissionsList
                        ' Same two-cell layout: source permission first, destination permission
                        ' second.
                        AddMappingTableRow(MappedPermission.Source, "", "", MappedPermission.Destination)
                    Next
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIMappingOptionsDetails, ex.Message)
                Finally
                    If TableCreated = True Then
                        EndTable()
                        EndParagraph()
                    End If
                End Try
            End If
        End Sub

        Private Sub WriteColumnrMapping(ByVal taskSettings As TaskSettings)
            Dim TableCreated As Boolean = False
            If taskSettings.Lookup.ColumnMappingTemplate <> String.Empty Then
                ' Writes folder details, then file details, then a column table when the template
                ' maps columns. Each table is closed before the next one opens, and the Finally
                ' below closes the last one once TableCreated is set.
                Try
                    'Retrieving the Column Mapping Template
                    Dim mapping As MappingSettings = MappingSettings.CreateInstance(taskSettings.Lookup.ColumnMappingTemplate, False)
                    StartParagraph()
                    ' Two titles are written one after the other: the template label with its
                    ' name, then the template details heading.
                    WriteTableTitle(My.Resources.ColumnMappingTemplate & taskSettings.Lookup.ColumnMappingTemplate)
                    WriteTableTitle(My.Resources.TemplateDetails)
                    StartTemplateTable()
                    TableCreated = True
                    _documentTextBuilder.AppendLine("<tr>")
                    ' The four header cells line up with the four arguments of AddMappingTableRow.
                    ' A row whose type, source or default is empty has fewer cells than this
                    ' header.
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.MappedColumn & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.Tupleval & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.SourceColumn & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.DefaultValue & "</th>")
                    _documentTextBuilder.AppendLine()
                    ' Each Select below writes at most one row for one metadata field. An option
                    ' value not listed writes no row for that field. The DoNotMigrate and
                    ' ApplyNone cases put OptionName and a fixed text in the source cell instead
                    ' of a column name.
                    Select Case mapping.MetadataSettings.FolderNameOption
                        Case NameOptions.TakeNameFromFile
                            ' The name row is labelled FolderNameType. The file table below reuses
                            ' this same label and the same folder texts for the file name.
                            AddMappingTableRow(My.Resources.FolderNameType, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FolderName, mapping.MetadataSettings.AlternateFolderName)
                        Case NameOptions.definebyFilepathmapping
                            AddMappingTableRow(My.Resources.FolderNameType, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FolderName, mapping.MetadataSettings.AlternateFolderName)
                        Case NameOptions.TakeNameFromList
                            AddMappingTableRow(My.Resources.FolderNameType, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FolderName, mapping.MetadataSettings.AlternateFolderName)
                    End Select
                    ' For date and user fields, Source shows the from-file text,
                    ' TakeFromSingleColumn the single-column text and TakeFromList the from-list
                    ' text.
                    Select Case mapping.MetadataSettings.FolderCreatedDateOptions
                        Case SystemDateUpdateOptions.TakeFromSingleColumn
                            AddMappingTableRow(My.Resources.CreatedDate, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FolderCreatedDate, mapping.MetadataSettings.AlternateFolderCreatedDate)
                        Case SystemDateUpdateOptions.Source
                            AddMappingTableRow(My.Resources.CreatedDate, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FolderCreatedDate, mapping.MetadataSettings.AlternateFolderCreatedDate)
                        Case SystemDateUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.CreatedDate, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FolderCreatedDate, mapping.MetadataSettings.AlternateFolderCreatedDate)
                        Case SystemDateUpdateOptions.DoNotMigrate
                            ' In this case the source cell holds OptionName, a space and
                            ' DoNotMigrateUsingStub, and the default cell still shows the
                            ' alternate value.
                            AddMappingTableRow(My.Resources.CreatedDate, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.DoNotMigrateUsingStub, mapping.MetadataSettings.AlternateFolderCreatedDate)
                    End Select
                    Select Case mapping.MetadataSettings.FolderModifiedDateOptions
                        Case SystemDateUpdateOptions.TakeFromSingleColumn
                            AddMappingTableRow(My.Resources.ModifiedDate, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FolderModifiedDate, mapping.MetadataSettings.AlternateFolderModifiedDate)
                        Case SystemDateUpdateOptions.Source
                            AddMappingTableRow(My.Resources.ModifiedDate, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FolderModifiedDate, mapping.MetadataSettings.AlternateFolderModifiedDate)
                        Case SystemDateUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.ModifiedDate, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FolderModifiedDate, mapping.MetadataSettings.AlternateFolderModifiedDate)
                        Case SystemDateUpdateOptions.DoNotMigrate
                            AddMappingTableRow(My.Resources.ModifiedDate, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.DoNotMigrateUsingStub, mapping.MetadataSettings.AlternateFolderModifiedDate)
                    End Select
                    Select Case mapping.MetadataSettings.FolderCreatedByOptions
                        Case SystemUserUpdateOptions.TakeFromSingleColumn
                            AddMappingTableRow(My.Resources.CreatedBy, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FolderCreatedBy, mapping.MetadataSettings.AlternateFolderCreatedBy)
                        Case SystemUserUpdateOptions.Source
                            AddMappingTableRow(My.Resources.CreatedBy, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FolderCreatedBy, mapping.MetadataSettings.AlternateFolderCreatedBy)
                        Case SystemUserUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.CreatedBy, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FolderCreatedBy, mapping.MetadataSettings.AlternateFolderCreatedBy)
                        Case SystemUserUpdateOptions.DoNotMigrate
                            AddMappingTableRow(My.Resources.CreatedBy, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.DoNotMigrateUsingStub, mapping.MetadataSettings.AlternateFolderCreatedBy)
                    End Select
                    Select Case mapping.MetadataSettings.FolderModifiedByOptions
                        Case SystemUserUpdateOptions.TakeFromSingleColumn
                            AddMappingTableRow(My.Resources.ModifiedBy, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FolderModifiedBy, mapping.MetadataSettings.AlternateFolderModifiedBy)
                        Case SystemUserUpdateOptions.Source
                            AddMappingTableRow(My.Resources.ModifiedBy, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FolderModifiedBy, mapping.MetadataSettings.AlternateFolderModifiedBy)
                        Case SystemUserUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.ModifiedBy, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FolderModifiedBy, mapping.MetadataSettings.AlternateFolderModifiedBy)
                        Case SystemUserUpdateOptions.DoNotMigrate
                            AddMappingTableRow(My.Resources.ModifiedBy, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.DoNotMigrateUsingStub, mapping.MetadataSettings.AlternateFolderModifiedBy)
                    End Select
                    Select Case mapping.MetadataSettings.FolderContentTypeOption
                        Case ContentTypeOptions.ApplySourceValue
                            ' Content-type options map to the texts in a different order from the
                            ' date fields: ApplySourceValue shows the single-column text and
                            ' ApplyDefaultContentTypeOfList the from-file text.
                            AddMappingTableRow(My.Resources.ContentTypeLabel, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FolderContentType, mapping.MetadataSettings.AlternateFolderContentType)
                        Case ContentTypeOptions.ApplyDefaultContentTypeOfList
                            AddMappingTableRow(My.Resources.ContentTypeLabel, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FolderContentType, mapping.MetadataSettings.AlternateFolderContentType)
                        Case ContentTypeOptions.ApplyStaticValues
                            AddMappingTableRow(My.Resources.ContentTypeLabel, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FolderContentType, mapping.MetadataSettings.AlternateFolderContentType)
                        Case ContentTypeOptions.ApplyNone
                            ' The folder ApplyNone row uses ApplyNoneContentType. The matching
                            ' file row below uses ApplyNoneForContentType.
                            AddMappingTableRow(My.Resources.ContentTypeLabel, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.ApplyNoneContentType, mapping.MetadataSettings.AlternateFolderContentType)
                    End Select

                    EndTable()
                    EndParagraph()
                    StartParagraph()
                    WriteTableTitle(My.Resources.FileDetails)
                    StartTemplateTable()
                    TableCreated = True
                    _documentTextBuilder.AppendLine("<tr>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.MappedColumn & "</th>")
                    ' The file table's second header cell is ColumnDetails, where the folder table
                    ' used Tupleval.
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.ColumnDetails & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.SourceColumn & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.DefaultValue & "</th>")
                    _documentTextBuilder.AppendLine()

                    ' The file-name, date, user and content-type fields follow the same
                    ' case-to-text mapping as the folder fields, reading the file properties.
                    Select Case mapping.MetadataSettings.FileNameOption
                        Case NameOptions.TakeNameFromFile
                            AddMappingTableRow(My.Resources.FolderNameType, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FileName, mapping.MetadataSettings.AlternateFileName)
                        Case NameOptions.definebyFilepathmapping
                            AddMappingTableRow(My.Resources.FolderNameType, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FileName, mapping.MetadataSettings.AlternateFileName)
                        Case NameOptions.TakeNameFromList
                            AddMappingTableRow(My.Resources.FolderNameType, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FileName, mapping.MetadataSettings.AlternateFileName)
                    End Select

                    ' As with the folder dates, an option outside the four listed writes no
                    ' created-date row for files.
                    Select Case mapping.MetadataSettings.FileCreatedDateOptions
                        Case SystemDateUpdateOptions.TakeFromSingleColumn
                            AddMappingTableRow(My.Resources.CreatedDate, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FileCreatedDate, mapping.MetadataSettings.AlternateFileCreatedDate)
                        Case SystemDateUpdateOptions.Source
                            AddMappingTableRow(My.Resources.CreatedDate, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FileCreatedDate, mapping.MetadataSettings.AlternateFileCreatedDate)
                        Case SystemDateUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.CreatedDate, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FileCreatedDate, mapping.MetadataSettings.AlternateFileCreatedDate)
                        Case SystemDateUpdateOptions.DoNotMigrate
                            AddMappingTableRow(My.Resources.CreatedDate, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.DoNotMigrateUsingStub, mapping.MetadataSettings.AlternateFileCreatedDate)
                    End Select
                    Select Case mapping.MetadataSettings.FileModifiedDateOptions
                        Case SystemDateUpdateOptions.TakeFromSingleColumn
                            AddMappingTableRow(My.Resources.ModifiedDate, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FileModifiedDate, mapping.MetadataSettings.AlternateFileModifiedDate)
                        Case SystemDateUpdateOptions.Source
                            AddMappingTableRow(My.Resources.ModifiedDate, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FileModifiedDate, mapping.MetadataSettings.AlternateFileModifiedDate)
                        Case SystemDateUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.ModifiedDate, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FileModifiedDate, mapping.MetadataSettings.AlternateFileModifiedDate)
                        Case SystemDateUpdateOptions.DoNotMigrate
                            AddMappingTableRow(My.Resources.ModifiedDate, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.DoNotMigrateUsingStub, mapping.MetadataSettings.AlternateFileModifiedDate)
                    End Select
                    Select Case mapping.MetadataSettings.FileCreatedByOptions
                        Case SystemUserUpdateOptions.TakeFromSingleColumn
                            AddMappingTableRow(My.Resources.CreatedBy, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FileCreatedBy, mapping.MetadataSettings.AlternateFileCreatedBy)
                        Case SystemUserUpdateOptions.Source
                            AddMappingTableRow(My.Resources.CreatedBy, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FileCreatedBy, mapping.MetadataSettings.AlternateFileCreatedBy)
                        Case SystemUserUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.CreatedBy, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FileCreatedBy, mapping.MetadataSettings.AlternateFileCreatedBy)
                        Case SystemUserUpdateOptions.DoNotMigrate
                            AddMappingTableRow(My.Resources.CreatedBy, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.DoNotMigrateUsingStub, mapping.MetadataSettings.AlternateFileCreatedBy)
                    End Select
                    Select Case mapping.MetadataSettings.FileModifiedByOptions
                        Case SystemUserUpdateOptions.TakeFromSingleColumn
                            AddMappingTableRow(My.Resources.ModifiedBy, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FileModifiedBy, mapping.MetadataSettings.AlternateFileModifiedBy)
                        Case SystemUserUpdateOptions.Source
                            AddMappingTableRow(My.Resources.ModifiedBy, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FileModifiedBy, mapping.MetadataSettings.AlternateFileModifiedBy)
                        Case SystemUserUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.ModifiedBy, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FileModifiedBy, mapping.MetadataSettings.AlternateFileModifiedBy)
                        Case SystemUserUpdateOptions.DoNotMigrate
                            AddMappingTableRow(My.Resources.ModifiedBy, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.DoNotMigrateUsingStub, mapping.MetadataSettings.AlternateFileModifiedBy)
                    End Select
                    ' Same mapping as the folder content type, reading FileContentType and
                    ' AlternateFileContentType.
                    Select Case mapping.MetadataSettings.FileContentTypeOption
                        Case ContentTypeOptions.ApplySourceValue
                            AddMappingTableRow(My.Resources.ContentTypeLabel, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.FileContentType, mapping.MetadataSettings.AlternateFileContentType)
                        Case ContentTypeOptions.ApplyDefaultContentTypeOfList
                            AddMappingTableRow(My.Resources.ContentTypeLabel, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.FileContentType, mapping.MetadataSettings.AlternateFileContentType)
                        Case ContentTypeOptions.ApplyStaticValues
                            AddMappingTableRow(My.Resources.ContentTypeLabel, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.FileContentType, mapping.MetadataSettings.AlternateFileContentType)
                        Case ContentTypeOptions.ApplyNone
                            AddMappingTableRow(My.Resources.ContentTypeLabel, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.ApplyNoneForContentType, mapping.MetadataSettings.AlternateFileContentType)
                    End Select

                    Select Case mapping.MetadataSettings.CheckInCommentOption
                        Case CheckInCommentOptions.Staticvalue
                            ' Staticvalue shows the single-column text and Destinationonly the
                            ' from-file text, the same positions these texts take in the other
                            ' fields.
                            AddMappingTableRow(My.Resources.Comment, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.CheckInComments, mapping.MetadataSettings.AlternateCheckInComments)
                        Case CheckInCommentOptions.Destinationonly
                            AddMappingTableRow(My.Resources.Comment, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.CheckInComments, mapping.MetadataSettings.AlternateCheckInComments)
                        Case CheckInCommentOptions.None
                            AddMappingTableRow(My.Resources.Comment, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.NoCommentAdd, mapping.MetadataSettings.AlternateCheckInComments)
                        Case CheckInCommentOptions.Append
                            ' Only this case escapes the comment, and only its opening bracket,
                            ' because AddMappingTableRow escapes nothing. A Nothing
                            ' CheckInComments throws here, and the Catch logs it.
                            Dim comment As String = mapping.MetadataSettings.CheckInComments.Replace(Pelvera.Windows.Application.Convertor.Convert.ToString(Pelvera.Windows.Application.BaseStringResources.OpeningAngleBracket), Pelvera.Windows.Application.BaseStringResources.AngleBracketHtmlEscape)
                            AddMappingTableRow(My.Resources.Comment, My.Resources.TakeFolderNameFromList, comment, mapping.MetadataSettings.AlternateCheckInComments)
                    End Select
                    ' Unlike the other fields in this template, every option besides the three
                    ' listed reaches Case Else, so this field always gets a row.
                    Select Case mapping.MetadataSettings.DiscussionBoardLastUpdatedDateOptions
                        Case SystemDateUpdateOptions.TakeFromSingleColumn
                            ' TakeFromSingleColumn, Source and TakeFromList map to the same three
                            ' texts as the other date fields.
                            AddMappingTableRow(My.Resources.DbLastUpdatedDate, My.Resources.TakeFolderNameFromSingleColumn, mapping.MetadataSettings.DiscussionBoardLastUpdatedDate, mapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
                        Case SystemDateUpdateOptions.Source
                            AddMappingTableRow(My.Resources.DbLastUpdatedDate, My.Resources.TakeFolderNameFromFile, mapping.MetadataSettings.DiscussionBoardLastUpdatedDate, mapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
                        Case SystemDateUpdateOptions.TakeFromList
                            AddMappingTableRow(My.Resources.DbLastUpdatedDate, My.Resources.TakeFolderNameFromList, mapping.MetadataSettings.DiscussionBoardLastUpdatedDate, mapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
                        Case Else
                            ' Case Else uses NoCommentAdd as the fixed text, the same text the
                            ' comment None row uses.
                            AddMappingTableRow(My.Resources.DbLastUpdatedDate, My.Resources.StaticValueopt, My.Resources.OptionName + " " + My.Resources.NoCommentAdd, mapping.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)
                    End Select

                    ' The column table appears only when the template maps at least one column.
                    If mapping.ColumnMapping.columns.Count > 0 Then
                        EndTable()
                        EndParagraph()
                        StartParagraph()
                        WriteTableTitle(My.Resources.UiColumnMappingDetails)
                        StartTemplateTable()
                        TableCreated = True
                        _documentTextBuilder.AppendLine("<tr>")
                        ' Three header cells: source column, column details and content type. Rows
                        ' fill them with destination, type and source, in that argument order.
                        _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.SourceColumn & "</th>")
                        _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.ColumnDetails & "</th>")
                        _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.ContentType & "</th>")
                        _documentTextBuilder.AppendLine()
                        Dim MappedColumnr As MappingColumns
                        For Each MappedColumnr In mapping.ColumnMapping.columns
                            ' An empty type or source drops that cell, so a row can have fewer
                            ' cells than the three header cells.
                            AddMappingTableRow(MappedColumnr.Destination, MappedColumnr.type, MappedColumnr.Source, "")
                        Next
                    End If

                Catch ex As Exception
                    ' Logged with UIFailureSourceName, while the other mapping writers use
                    ' UIExceptionSource.
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIFailureSourceName, My.Resources.UIMappingOptionsDetails, ex.Message)
                Finally
                    If TableCreated = True Then
                        EndTable()
                        EndParagraph()
                    End If
                End Try
            End If
        End Sub

        Private Sub WriteReferenceColumns(ByVal settings As TaskSettings)
            Dim TableCreated As Boolean = False
            ' Created before the Try and before the template name is checked, so it exists even
            ' when the section is skipped. A constructor exception goes to OnLoad's outer handler.
            Dim referenceMapping As New DefaultReferenceMapping(False)
            Try
                ' Unlike the user, domain and permission writers, this one writes the header
                ' before loading anything. A failing Mappings call still leaves a closed table
                ' with headers only.
                If settings.ItemOptions.ReferenceTemplateName <> String.Empty Then

                    StartParagraph()
                    ' The title joins the UITemplate label and the reference template name,
                    ' unescaped.
                    WriteTableTitle(My.Resources.UITemplate + settings.ItemOptions.ReferenceTemplateName)
                    StartTemplateTable()
                    TableCreated = True
                    _documentTextBuilder.AppendLine("<tr>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.SourceColumnTitle & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.ReferenceMappingTitle & "</th>")
                    _documentTextBuilder.AppendLine()

                    ' Mappings can return Nothing or an empty array. Either way the table keeps
                    ' only its header cells.
                    Dim columnreftable() As DataRow = referenceMapping.Mappings(settings.ItemOptions.ReferenceTemplateName)
                    ' Both the Nothing test and the length test guard the loop, so neither an
                    ' absent nor an empty result writes data rows.
                    If columnreftable IsNot Nothing AndAlso columnreftable.Length > 0 Then
                        Dim MappedUsers As DataRow
                        ' Each DataRow gives the column name and the reference value through the
                        ' UIColumnName and UIColumnRef column names. Their ToString turns DBNull
                        ' into an empty cell.
                        For Each MappedUsers In columnreftable
                            ' Type and source are passed empty, so each row has two cells: column
                            ' name and reference value.
                            AddMappingTableRow(MappedUsers(My.Resources.UIColumnName).ToString, MappedUsers(My.Resources.UIColumnRef).ToString, "", "")
                        Next

                    End If
                End If


            Catch ex As Exception
                ' Logged under UIMappingOptionsDetails, the same title the user, domain and
                ' permission writers use.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIMappingOptionsDetails, ex.Message)
            Finally
                If TableCreated = True Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        Private Sub WriteColumnCreationOptions(ByVal settings As TaskSettings)
            Dim tableCreated As Boolean = False

            Try
                ' Comparing with = String.Empty treats Nothing as empty, like the <> tests
                ' elsewhere.
                If Not settings.Lookup.ColumnCreationOptionTemplateName = String.Empty Then

                    StartParagraph()
                    WriteTableTitle(My.Resources.UITemplate + settings.Lookup.ColumnCreationOptionTemplateName)
                    StartTemplateTable()
                    tableCreated = True

                    _documentTextBuilder.AppendLine("<tr>")
                    ' Four header cells: source list URL, source column, type and value, in the
                    ' argument order of AddColumnCreationRow.
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.SourceListUrl & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.sourceColumn & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.HeaderColumnType & "</th>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.UIValue & "</th>")
                    _documentTextBuilder.AppendLine()
                    ' The manager is loaded after the header row has been written. If loading
                    ' fails, the Catch logs the exception and Finally closes a table that
                    ' has headers only.
                    Dim columnCreationManager As ColumnCreationOptionsmanager = ColumnCreationOptionsmanager.CreateInstance(settings.Lookup.ColumnCreationOptionTemplateName, False)
                    ' columnOption.columns must not be Nothing. Each entry writes one row, and an
                    ' empty field name, type or value drops that cell.
                    For Each mappedRefColumn As ColumnOptions In columnCreationManager.columnOption.columns
                        ' sourceType is compared with resource texts. Lookup shows the target list
                        ' and value, and managed metadata shows term store, group and value, each
                        ' joined with the Join resource. Any other type is shown as single line
                        ' text with the target value alone.
                        If mappedRefColumn.sourceType = My.Resources.Lookup Then
                            ' For lookup columns the raw sourceType is shown as the type, while
                            ' the other two branches show a fixed type text.
                            AddColumnCreationRow(mappedRefColumn.SourceListUrl, mappedRefColumn.sourceColumn, mappedRefColumn.sourceType, mappedRefColumn.TargetLookupList & My.Resources.Join & mappedRefColumn.TargetValue)
                        ElseIf mappedRefColumn.sourceType = My.Resources.Managedmetadata Then
                            ' Example: a term store, a term group and a value joined with Join
                            ' give one value cell in the form store, Join, group, Join, value.
                            AddColumnCreationRow(mappedRefColumn.SourceListUrl, mappedRefColumn.sourceColumn, My.Resources.ManagedColumnName, mappedRefColumn.TargetTermStoreName & My.Resources.Join & mappedRefColumn.TargetTermGroup & My.Resources.Join & mappedRefColumn.TargetValue)
                        Else
                            ' Any sourceType other than the two resources, including an empty one,
                            ' is reported as single line text.
                            AddColumnCreationRow(mappedRefColumn.SourceListUrl, mappedRefColumn.sourceColumn, My.Resources.SingleLineText, mappedRefColumn.TargetValue)
                        End If
                    Next
                End If

            Catch ex As System.Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIMappingOptionsDetails, ex.Message)
            Finally
                If tableCreated = True Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        Private Sub WriteListCreationOptions(ByVal settings As TaskSettings)
            Dim tableCreated As Boolean = False
            Dim referenceMapping As New DefaultReferenceMapping(False)
            Try
                ' Same Nothing-as-empty test as the column creation writer.
                If Not settings.Lookup.ListCreationOptionTemplateName = String.Empty Then
                    StartParagraph()
                    WriteTableTitle(My.Resources.UITemplate + settings.Lookup.ListCreationOptionTemplateName)
                    StartTemplateTable()
                    tableCreated = True

                    _documentTextBuilder.AppendLine("<tr>")
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.ListTemplateTitleText & "</th>")
                    ' Two header cells. Each template pair fills them through AddMappingTableRow,
                    ' with the target passed as the type argument, so an empty target drops the
                    ' second cell.
                    _documentTextBuilder.AppendLine("<th class=""templateTable"">" & My.Resources.TargetListTemplate & "</th>")

                    ' Loaded after the two header cells are written. A failure here leaves a
                    ' header-only table, which Finally still closes because tableCreated is
                    ' already True.
                    Dim ListTemplateMapping As ListTemplateOptionsManager = ListTemplateOptionsManager.CreateInstance(settings.Lookup.ListCreationOptionTemplateName, False)
                    _documentTextBuilder.AppendLine()
                    For Each MappingListTemplate As TemplatePair In ListTemplateMapping.Templates.MappedTemplates
                        AddMappingTableRow(MappingListTemplate.SourceListTemplate, MappingListTemplate.TargetListTemplate, "", "")
                    Next
                End If

            Catch ex As System.Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIMappingOptionsDetails, ex.Message)
            Finally
                If tableCreated = True Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        Private Sub WriteDocumentStatus(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                ' Status values other than the two listed leave the table with its title only.
                WriteTableTitle(My.Resources.DocumwntStatusTitleName)
                StartTable()
                Select Case settings.FileOptions.DocumentStatus
                    Case Pelvera.XPlica.Exporting.Model.FileOptions.DocumentStatusOptions.AddAlwaysNotSame
                        ' The two statuses differ in whether the item is treated as part of the
                        ' same document library.
                        AddTableRow(My.Resources.DocumentStatusLabel, My.Resources.AddAlwayasNotPartofSameDocumentLib, False, False)
                    Case Pelvera.XPlica.Exporting.Model.FileOptions.DocumentStatusOptions.AddAlwaysSameLib
                        AddTableRow(My.Resources.DocumentStatusLabel, My.Resources.AddAlwayasPartofSameDocumentLib, False, False)
                End Select

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionDocumentStatus, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        Private Sub WriteDocumentVersioning(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.DocumentVersionHistoryLimitTitle)
                StartTable()

                Select Case settings.FileOptions.DocumentVersioning
                    Case Pelvera.XPlica.Exporting.Model.FileOptions.DocumentVersioningOptions.DonotExportVersion
                        ' DonotExportVersion is shown with the ContinueandCheckBackin text, the
                        ' same text the checked-out row in WriteFileOptions uses. Values outside
                        ' the four listed leave a table with its title only.
                        AddTableRow(My.Resources.RuleSetting, My.Resources.ContinueandCheckBackin, False, False)
                    Case Pelvera.XPlica.Exporting.Model.FileOptions.DocumentVersioningOptions.MajorVersionOnly
                        AddTableRow(My.Resources.RuleSetting, My.Resources.MajorVersionlabel, False, False)
                    Case Pelvera.XPlica.Exporting.Model.FileOptions.DocumentVersioningOptions.MajorandMinorVersion
                        AddTableRow(My.Resources.RuleSetting, My.Resources.MajorandMinorVersionLabel, False, False)
                    Case Pelvera.XPlica.Exporting.Model.FileOptions.DocumentVersioningOptions.LatestVersionOnly
                        AddTableRow(My.Resources.RuleSetting, My.Resources.LatestVersionOnlyLabel, False, False)
                End Select
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionDocumentVersionHistory, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        Private Sub WriteFileVersionSettings(ByVal settings As TaskSettings)
            Try

                StartParagraph()
                WriteTableTitle(My.Resources.FileVersionSettingsTitle)
                StartTable()

                ' Task types containing the distribute-folder name show the bulk export version
                ' option instead of the file version range.
                If settings.TaskType.Contains(My.Resources.DistributeFolderTypeName) = False Then
                    Select Case settings.FileOptions.VersionType
                        Case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.All
                            ' Version types outside the five listed leave the table with its title
                            ' only.
                            AddTableRow(My.Resources.VersionRange, My.Resources.AllText, False, False)
                        Case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.Range
                            ' VersionStartRange and VersionEndRange fill the two placeholders of
                            ' VersionRangeText. The LastN and FirstN cases both read
                            ' VersionNRange.
                            AddTableRow(My.Resources.VersionRange, String.Format(My.Resources.VersionRangeText, settings.FileOptions.VersionStartRange, settings.FileOptions.VersionEndRange), False, False)
                        Case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNversions
                            AddTableRow(My.Resources.VersionRange, String.Format(My.Resources.LastNVersionOnly, settings.FileOptions.VersionNRange), False, False)
                        Case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.FirstNversions
                            AddTableRow(My.Resources.VersionRange, String.Format(My.Resources.FirstNVersionOnly, settings.FileOptions.VersionNRange), False, False)
                        Case Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.None
                            AddTableRow(My.Resources.VersionRange, My.Resources.NoVersionText, False, False)
                    End Select
                Else

                    ' Bulk export options outside the four listed leave the table with its title
                    ' only.
                    Select Case settings.BulkExportVersion.option
                        Case BulkExportVersionOption.BulkExportVersion.ExportLatest
                            AddTableRow(My.Resources.VersionRange, My.Resources.Onlylatestversion, False, False)
                        Case BulkExportVersionOption.BulkExportVersion.ExportMajor
                            AddTableRow(My.Resources.VersionRange, My.Resources.Onlymajorversion, False, False)
                        Case BulkExportVersionOption.BulkExportVersion.ExportAll
                            AddTableRow(My.Resources.VersionRange, My.Resources.Allversion, False, False)
                        Case BulkExportVersionOption.BulkExportVersion.ExportNone
                            AddTableRow(My.Resources.VersionRange, My.Resources.Doesnotexportversion, False, False)
                    End Select
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.uiextenttask, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try

        End Sub

        Private Sub WriteSecuritySettings(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.SecuritySettingsTitle)
                StartTable()

                ' Security options other than the three listed leave the table with its title
                ' only.
                Select Case settings.BulkExportSecurity.option
                    Case BulkExportSecurityOption.BulkSecurity.RetainSource
                        ' Each of the three options has its own text resource. The row label
                        ' repeats the section title.
                        AddTableRow(My.Resources.SecuritySettingsTitle, My.Resources.RetainSourceSecurityText, False, False)
                    Case BulkExportSecurityOption.BulkSecurity.OverrideSourceonly
                        AddTableRow(My.Resources.SecuritySettingsTitle, My.Resources.OverrideSourceSecurityText, False, False)
                    Case BulkExportSecurityOption.BulkSecurity.OverrideSourcebydestination
                        AddTableRow(My.Resources.SecuritySettingsTitle, My.Resources.OverrideDestinationSecurityText, False, False)
                End Select

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.SecuritySettingsDetails, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        Private Sub WriteTaskDetails(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.TasksTitle)
                StartTable()

                ' An unlisted task type writes no task row, but the name and mode rows below are
                ' written regardless.
                Select Case settings.TaskType
                    ' Select Case compares TaskType with each resource as whole strings, and the
                    ' first matching Case wins.
                    Case My.Resources.CaptureColumnDataFromFileTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.ExtractColumnDataText, False, False)
                    Case My.Resources.MigrationTaskTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.Migrate, False, False)
                    Case My.Resources.ExportTreeTaskTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.ExportTaskLabel, False, False)
                    Case My.Resources.ExportBCSTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.ExportBCSTaskToolLabel, False, False)
                    Case My.Resources.ConvertDocumentTaskTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.ConvertDocumentTaskLabel, False, False)
                    Case My.Resources.ExportUserInfoTaskTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.UserinfoListTaskLabel, False, False)
                    Case My.Resources.ExportListContentTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.RekeyTaskLabel, False, False)
                    Case My.Resources.ExportFormTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.ProcessformsTypeName, False, False)
                    ' An equality test here, so a type that only contains the distribute-folder
                    ' name gets no task row, although OnLoad treats it as a distribute-folder
                    ' type.
                    Case My.Resources.DistributeFolderTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.DistributefolderTaskTypeName, False, False)
                    Case My.Resources.ExportWebPartsTypeName
                        AddTableRow(My.Resources.TaskToBeExecutedTitle, My.Resources.ProcessWebPartsTypeName, False, False)
                End Select
                ' TaskName comes from the loaded settings, not from the _taskName passed to the
                ' constructor.
                AddTableRow(My.Resources.TaskNameLabel, settings.TaskName, False, False)

                ' The mode is shown by its enum name through ToString, so renaming an enum member
                ' changes the page text.
                AddTableRow(My.Resources.TaskModeLabel, settings.TaskMode.ToString(), False, False)

                ' The incremental rows nest. The changes-from row appears only in date-based mode,
                ' and the day count only for the last-N-days change type.
                If settings.TaskMode = TaskModes.Incremental Then

                    ' IncrementalMode and ChangedType are shown by enum name, the same way as
                    ' TaskMode.
                    AddTableRow(My.Resources.IncrementalModeLabel, settings.IncrementalMode.ToString(), False, False)
                    If settings.IncrementalMode = IncrementalModes.DateBasedOnItemState Then
                        AddTableRow(My.Resources.ChangesFromLabel, settings.ChangedType.ToString(), False, False)
                        If settings.ChangedType = ChangedTypes.LastNumberOfDays Then
                            AddTableRow(My.Resources.LastDayLabel, settings.NDays, False, False)
                        End If
                    End If
                End If

            Catch ex As Exception
                ' Logged under the security-settings title, so failures here appear under that
                ' title in the log.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.SecuritySettingsDetails, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        Private Sub WriteWebPartSettings(ByVal settings As TaskSettings)
            Try
                ' List-content and form tasks skip this section.
                If Not (settings.TaskType.Equals(My.Resources.ExportListContentTypeName) Or settings.TaskType.Equals(My.Resources.ExportFormTypeName)) Then
                    StartParagraph()
                    WriteTableTitle(My.Resources.WebPartsSettings)
                    StartTable()

                    Select Case settings.BulkWebParts.option
                        Case BulkWebParts.WebPartOption.None
                            ' Bulk web-part options other than None and All write no row.
                            AddTableRow(My.Resources.WebPartsValue, My.Resources.WebPartsNone, False, False)
                        Case BulkWebParts.WebPartOption.All
                            AddTableRow(My.Resources.WebPartsValue, My.Resources.WebParts_All, False, False)
                    End Select
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.WebPartsDetails, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        ''' <summary>
        ''' The source and destination credential rows share one table.
        ''' </summary>
        Private Sub WriteCredentials(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.Credentials)
                StartTable()

                ' Both sites get their credential row in one table here, labelled with the batch
                ' credential texts, while WriteSiteSettings gives each site its own table.
                GetCredentialTypeString(My.Resources.BatchSourceCredential, settings.SourceSite, settings)
                GetCredentialTypeString(My.Resources.BatchDestinationCredential, settings.DestinationSite, settings)
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.WebPartsDetails, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        Private Sub WriteUserInfoSettings(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.GroupOfUsers)
                StartTable()

                ' Ignore and Import reuse the web-part none and all texts.
                Select Case settings.BulkImportUserOptions.option
                    Case BulkImportUserInfoOptions.UserInfoOptions.Ignore
                        ' Ignore reuses the web-part none text, Import the web-part all text, and
                        ' Overwrite has its own Overwrite text.
                        AddTableRow(My.Resources.GroupOfUsers, My.Resources.WebPartsNone, False, False)
                    Case BulkImportUserInfoOptions.UserInfoOptions.Import
                        AddTableRow(My.Resources.GroupOfUsers, My.Resources.WebParts_All, False, False)
                    Case BulkImportUserInfoOptions.UserInfoOptions.Overwrite
                        AddTableRow(My.Resources.GroupOfUsers, My.Resources.Overwrite, False, False)

                End Select
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UserinfoDetailsText, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        Private Sub WriteListContentSettings(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.ListContentsetting)
                StartTable()

                ' The Major and Minor rows are labelled with the version-range text, and
                ' SourceToDestination with the rekey label.
                Select Case settings.BulkImportOverwrite.option
                    Case BulkImportOverwrite.BulkImportVersion.SourceToDestination
                        ' Overwrite options outside the three listed leave the table with its
                        ' title only.
                        AddTableRow(My.Resources.RekeyTaskLabelText, My.Resources.BulkImportOverwriteText, False, False)
                    Case BulkImportOverwrite.BulkImportVersion.Major
                        AddTableRow(My.Resources.VersionRange, My.Resources.OverwriteMajorVersionText, False, False)
                    Case BulkImportOverwrite.BulkImportVersion.Minor
                        AddTableRow(My.Resources.VersionRange, My.Resources.OverwriteMinorversionText, False, False)
                End Select
            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.ListContentDetailsText, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        Private Sub WriteGeneralSettings(ByVal settings As TaskSettings)
            Try
                StartParagraph()
                WriteTableTitle(My.Resources.GeneralInTitle)
                StartTable()

                ' Options other than the three listed leave the table with its title only.
                Select Case settings.BulkGeneralSettings.option
                    Case BulkGeneralSettings.IncludeDescendants.RetainRootAndAllDescendants
                        ' Each of the three options shows its own include text under the GeneralIn
                        ' label.
                        AddTableRow(My.Resources.GeneralIn, My.Resources.IncludeRootAndDescendants, False, False)
                    Case BulkGeneralSettings.IncludeDescendants.RetainRootOnly
                        AddTableRow(My.Resources.GeneralIn, My.Resources.IncludeRootOnly, False, False)
                    Case BulkGeneralSettings.IncludeDescendants.SetupIncludeDecendants
                        AddTableRow(My.Resources.GeneralIn, My.Resources.IncludeDescendantsOnly, False, False)
                End Select

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.GeneralinDetailsText, ex.Message)
            Finally
                EndTable()
                EndParagraph()
            End Try
        End Sub

        Private Sub WriteSettings(ByVal settings As TaskSettings)
            ' Only these four task types get this section. Site-collection and export-tree tasks
            ' show the stored site and root-folder flags. Migration and BCS tasks show one block
            ' per export item.
            If settings.TaskType = My.Resources.MigrationTaskTypeName Or settings.TaskType = My.Resources.SiteCollectionMigrationType Or settings.TaskType = My.Resources.ExportBCSTypeName Or settings.TaskType = My.Resources.ExportTreeTaskTypeName Then
                StartParagraph()
                WriteTableTitle(My.Resources.SiteDetailsTitle)
                StartTable()
                Try
                    ' Site-collection and export-tree tasks read SiteOptions and FolderOptions
                    ' directly and show no per-item rows.
                    If settings.TaskType = My.Resources.SiteCollectionMigrationType Or settings.TaskType = My.Resources.ExportTreeTaskTypeName Then
                        If settings.SiteOptions.CreateTopLevelSite = True Then
                            AddTableRow(My.Resources.CreateTopLevelSiteUnderTheLocationCheckboxLabel, My.Resources.SumSelectedText, False, False)
                        Else
                            AddTableRow(My.Resources.CreateTopLevelSiteUnderTheLocationCheckboxLabel, My.Resources.DifferencePasteStubText, False, False)
                        End If
                        If settings.SiteOptions.ReplaceAvailableSite = True Then
                            AddTableRow(My.Resources.ReplaceAvailableSiteCheckboxLabel, My.Resources.SumSelectedText, False, False)
                        Else
                            AddTableRow(My.Resources.ReplaceAvailableSiteCheckboxLabel, My.Resources.DifferencePasteStubText, False, False)
                        End If
                        ' The root-folder row reads FolderOptions.CreateRootFolder, the same flag
                        ' WriteFolderOptions shows for site-collection migrations.
                        If settings.FolderOptions.CreateRootFolder Then
                            AddTableRow(My.Resources.RetainRoot2, My.Resources.SumSelectedText, False, False)
                        Else
                            AddTableRow(My.Resources.RetainRoot2, My.Resources.DifferencePasteStubText, False, False)
                        End If
                    ElseIf settings.TaskType = My.Resources.MigrationTaskTypeName Or settings.TaskType = My.Resources.ExportBCSTypeName Then
                        ' Declared outside the loop, but every branch assigns it just before the
                        ' row that shows it, so no value carries over into another item's row.
                        Dim columnMapping As String = String.Empty
                        For Each row As DataRow In settings.ExportItems.ContentTable.Rows
                            Dim sourceUrl As String = row(My.Resources.FileKey).ToString
                            Dim targetUrl As String = row(My.Resources.FolderKey).ToString
                            Dim itemRow As DataRow
                            ' Find must return an item row, because itemRow is indexed without a
                            ' check. A Nothing result throws into the Catch below, which ends the
                            ' loop.
                            itemRow = settings.ExportItems.Find(sourceUrl, targetUrl)
                            ' The item's ColumnCreationOption text decides which rows follow.
                            ' Column shows the site handling and the suffix, and the two ListName
                            ' values show list overwrite handling. DefaultList shows only the
                            ' template, and the last two values show nothing.
                            Dim mappedUserTemplate As String = itemRow(My.Resources.ColumnCreationOption).ToString
                            ' Whole-string comparisons against resource texts. A
                            ' ColumnCreationOption value matching none of them writes no row for
                            ' that item.
                            If mappedUserTemplate = My.Resources.Column Then
                                If Not DBNull.Value.Equals(itemRow(My.Resources.ColumnTemplate)) Then
                                    columnMapping = itemRow(My.Resources.ColumnTemplate).ToString
                                    ' The label puts escaped brackets around the source URL
                                    ' itself, because AddTableRow never escapes labels.
                                    AddTableRow(My.Resources.ColumnMappingTemplate + " &lt;" + sourceUrl + "&gt; ", columnMapping, False, False)
                                End If
                                ' The item's flags are written onto settings.SiteOptions and then
                                ' read back, so after the loop SiteOptions holds the values of the
                                ' last item processed. Convert.ToBoolean throws on DBNull, and the
                                ' Catch below then logs it and skips the remaining items.
                                settings.SiteOptions.ReplaceAvailableSite = Convert.ToBoolean(itemRow(My.Resources.OverWriteSite))
                                ' Example: OverWriteSite False and CreateTopLevelSite True give
                                ' the create-top-level-site text, while OverWriteSite True gives
                                ' the existing-site text whatever the second flag holds.
                                settings.SiteOptions.CreateTopLevelSite = Convert.ToBoolean(itemRow(My.Resources.CreateTopLevelSite))
                                ' Replacing an existing site takes precedence over creating a
                                ' top-level site. With neither flag set, the
                                ' create-unavailable-site text is shown.
                                If settings.SiteOptions.ReplaceAvailableSite Then
                                    ' The same OnAvailableSite label is used for all three
                                    ' outcomes. Only the value text changes.
                                    AddTableRow(My.Resources.OnAvailableSite, My.Resources.OnExistingSite, False, False)
                                ElseIf settings.SiteOptions.CreateTopLevelSite Then
                                    AddTableRow(My.Resources.OnAvailableSite, My.Resources.CreateTopLevelSiteUnderTheLocation, False, False)
                                Else
                                    AddTableRow(My.Resources.OnAvailableSite, My.Resources.CreateUnavailableSite, False, False)
                                End If
                                ' SuffixTitle is read with ToString, so a DBNull suffix gives an
                                ' empty cell instead of an exception.
                                AddTableRow(My.Resources.SuffixText, itemRow(My.Resources.SuffixTitle).ToString, False, False)
                            ElseIf mappedUserTemplate = My.Resources.ListName OrElse mappedUserTemplate = My.Resources.ListName2013 Then
                                If Not DBNull.Value.Equals(itemRow(My.Resources.ColumnTemplate)) Then
                                    columnMapping = itemRow(My.Resources.ColumnTemplate).ToString
                                    AddTableRow(My.Resources.ColumnMappingTemplate + " &lt;" + sourceUrl + "&gt; ", columnMapping, False, False)
                                End If
                                ' List items reuse the OverWriteSite column and store it in
                                ' ReplaceAvailableList, leaving ReplaceAvailableSite as an earlier
                                ' item set it.
                                settings.SiteOptions.ReplaceAvailableList = Convert.ToBoolean(itemRow(My.Resources.OverWriteSite))
                                If settings.SiteOptions.ReplaceAvailableList Then
                                    AddTableRow(My.Resources.IfSimilar, My.Resources.Overwrite, False, False)
                                Else
                                    AddTableRow(My.Resources.IfSimilar, My.Resources.CreateCopyPostFix, False, False)
                                End If
                            ElseIf mappedUserTemplate = My.Resources.DefaultList Then
                                ' For DefaultList only the column mapping template row can appear,
                                ' and only when ColumnTemplate is not DBNull.
                                If Not DBNull.Value.Equals(itemRow(My.Resources.ColumnTemplate)) Then
                                    columnMapping = itemRow(My.Resources.ColumnTemplate).ToString
                                    AddTableRow(My.Resources.ColumnMappingTemplate + " &lt;" + sourceUrl + "&gt; ", columnMapping, False, False)
                                End If
                            ElseIf mappedUserTemplate = My.Resources.DefinebyFilepathmapping Then
                                'do nothing
                            ElseIf mappedUserTemplate = My.Resources.ListandFolder Then
                                'do nothing
                            End If
                        Next row
                    End If
                Catch ex As Exception
                    ' Logged under UIExceptionColumnDetails, the same title the column, retain-ID
                    ' and metadata writers use.
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionColumnDetails, ex.Message)
                End Try
                ' Closed after the Try; the Catch logs without rethrowing, so the table is closed
                ' after a failure too.
                EndTable()
                EndParagraph()
            End If
        End Sub

        Private Sub WriteExportItems(ByVal settings As TaskSettings)
            ' Only the plain migration type gets this section.
            If settings.TaskType = My.Resources.MigrationTaskTypeName Then
                Try
                    StartParagraph()
                    WriteTableTitle(My.Resources.ExportOperationNavigationText)
                    StartTable()
                    ' The section consists of three header cells taken from the ExportItem
                    ' resources, inside the table opened above.
                    _documentTextBuilder.AppendLine("<th>" & My.Resources.ExportItem1 & "</th>")
                    _documentTextBuilder.AppendLine("<th>" & My.Resources.ExportItem2 & "</th>")
                    _documentTextBuilder.AppendLine("<th>" & My.Resources.ExportItem3 & "</th>")
                Catch ex As Exception
                    ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.ExportItems, ex.Message)
                Finally
                    EndTable()
                    EndParagraph()
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Writes the four rule sections in a fixed order: web, list, folder, item. Each writer
        ''' traps its own exceptions, so a failure in one still lets the others write.
        ''' </summary>
        Private Sub WriteMigrationConditions(ByVal settings As TaskSettings)
            WriteWebMigrationConditions(settings)
            WriteListMigrationConditions(settings)
            WriteFolderMigrationConditions(settings)
            WriteListItemMigrationConditions(settings)
        End Sub

        Private Sub WriteWebMigrationConditions(ByVal settings As TaskSettings)
            Try
                ' Non-migration tasks show the task-wide rules, and only when WebRuleSettings is
                ' present. Migration tasks show one block per export item, matched against
                ' RuleSettings.Filters.
                If settings.TaskType <> My.Resources.MigrationTaskTypeName Then
                    If Not settings.WebRuleSettings Is Nothing Then
                        Dim WebRuleSetting As WebRuleSettings = settings.WebRuleSettings
                        ' The paragraph is opened only when WebRuleSettings exists, which matches
                        ' the condition in Finally that decides whether to close it.
                        StartParagraph()
                        WriteTableTitle(My.Resources.MigrationConditions)
                        StartTable()
                        ' Rules are listed only when the condition is applied and at least one
                        ' rule exists; otherwise a single no-rules row is written. And does not
                        ' short-circuit, so WebMetadataRules is read even when
                        ' ApplyMigrationCondition is False. A Nothing collection there throws, and
                        ' the Catch logs it.
                        If WebRuleSetting.ApplyMigrationCondition = True And settings.WebMetadataRules.Count > 0 Then
                            ' The IfRules row comes first, then one row holding all rules, then
                            ' the copy-rule row. Three rows in total whenever rules apply.
                            AddTableRow(My.Resources.RuleSetting, My.Resources.IfRules, False, False)
                            Dim webtaxonomyrulor As New System.Text.StringBuilder
                            Dim rule As MigrationRules
                            ' Each rule's DisplayRule is formatted with ColumnRuleString and
                            ' appended. All rules end up in the single value cell of one row.
                            For Each rule In settings.WebMetadataRules
                                ' AppendFormat puts DisplayRule into ColumnRuleString. No
                                ' separator is added beyond what that resource holds.
                                webtaxonomyrulor.AppendFormat(My.Resources.ColumnRuleString, rule.DisplayRule)
                            Next
                            AddTableRow(My.Resources.Rules, webtaxonomyrulor.ToString, False, False)
                            If WebRuleSetting.MigrateIfRuleSatisfied = True Then
                                AddTableRow(My.Resources.CopyRule, My.Resources.Allow, False, False)
                            Else
                                AddTableRow(My.Resources.CopyRule, My.Resources.DoNotAllow, False, False)
                            End If
                        Else
                            ' Also written when ApplyMigrationCondition is True but the rule list
                            ' is empty.
                            AddTableRow(My.Resources.RuleSetting, My.Resources.NoRulesSelected, False, False)
                        End If
                    End If


                ElseIf settings.TaskType = My.Resources.MigrationTaskTypeName Then
                    ' In the migration branch the table is opened unconditionally, and the Finally
                    ' test on TaskType closes it.
                    StartParagraph()
                    WriteTableTitle(My.Resources.MigrationConditions)
                    StartTable()
                    ' One or more rows per content row, in ContentTable order. An empty table
                    ' leaves the section with its title only.
                    For Each row As DataRow In settings.ExportItems.ContentTable.Rows
                        ' Reset to False for each content row, so the fallback row below is
                        ' decided separately for every item.
                        Dim bApplyRule As Object = False
                        ' RuleSettings and Filters must not be Nothing for migration tasks,
                        ' because Count is read without a check.
                        If settings.RuleSettings.Filters.Count > 0 Then
                            For Each r As RulePair In settings.RuleSettings.Filters
                                ' A filter matches a content row when its source equals the row's
                                ' FileKey and its target equals the row's FolderKey, ignoring case
                                ' under the current culture. Every matching filter writes its own
                                ' rows, so two matching filters give two blocks for one item.
                                If [String].Equals(r.source, row(My.Resources.FileKey).ToString, StringComparison.CurrentCultureIgnoreCase) AndAlso [String].Equals(r.target, row(My.Resources.FolderKey).ToString, StringComparison.CurrentCultureIgnoreCase) Then
                                    bApplyRule = True
                                    ' The row label is the Site resource, then the item's source
                                    ' URL, then QuoteCharacter.
                                    Dim siterulevalue As String = My.Resources.Site + row(My.Resources.FileKey).ToString + My.Resources.QuoteCharacter
                                    ' As in the task-wide branch, And evaluates both sides, so
                                    ' r.WebMetadataRules is read even when the condition is off
                                    ' for this filter.
                                    If r.WebRuleSettings.ApplyMigrationCondition = True And r.WebMetadataRules.Count > 0 Then
                                        AddTableRow(siterulevalue, My.Resources.IfRules, False, False)
                                        Dim WebMetadatarulor As New System.Text.StringBuilder
                                        Dim rule As MigrationRules
                                        For Each rule In r.WebMetadataRules
                                            WebMetadatarulor.AppendFormat(My.Resources.ColumnRuleString, rule.DisplayRule)
                                        Next
                                        AddTableRow(My.Resources.Rules, WebMetadatarulor.ToString, False, False)
                                        If r.WebRuleSettings.MigrateIfRuleSatisfied Then
                                            AddTableRow(My.Resources.CopyRule, My.Resources.Allow, False, False)
                                        Else
                                            AddTableRow(My.Resources.CopyRule, My.Resources.DoNotAllow, False, False)
                                        End If
                                    Else
                                        ' A matching filter without applied rules still counts as
                                        ' a match. bApplyRule is already True, so no fallback row
                                        ' follows for this item.
                                        AddTableRow(siterulevalue, My.Resources.NoRulesSelected, False, False)
                                    End If
                                End If
                            Next

                            ' An item with no matching filter gets the same no-rules row as when
                            ' no filters exist at all.
                            If Not bApplyRule Then
                                Dim label As String = My.Resources.Site + row(My.Resources.FileKey).ToString() + My.Resources.QuoteCharacter
                                AddTableRow(label, My.Resources.NoRulesSelected, False, False)
                            End If

                        Else
                            ' Without any filters, each item gets a no-rules row labelled with the
                            ' Site text, its source URL and QuoteCharacter.
                            Dim labelsite As String = My.Resources.Site + row(My.Resources.FileKey).ToString() + My.Resources.QuoteCharacter
                            AddTableRow(labelsite, My.Resources.NoRulesSelected, False, False)
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Logged under MigrationRulesText. The list, folder and item writers use
                ' ListMigrationRules.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.MigrationRulesText, ex.Message)
            Finally
                If settings.TaskType = My.Resources.MigrationTaskTypeName OrElse settings.WebRuleSettings IsNot Nothing Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Same structure as the web conditions, reading the list rule settings and list metadata
        ''' rules.
        ''' </summary>
        Private Sub WriteListMigrationConditions(ByVal settings As TaskSettings)
            Try
                If settings.TaskType <> My.Resources.MigrationTaskTypeName Then
                    If Not settings.ListRuleSettings Is Nothing Then
                        Dim listRuleSetting As ListRuleSettings = settings.ListRuleSettings
                        StartParagraph()
                        WriteTableTitle(My.Resources.ListMigrationLabelText)
                        StartTable()
                        If listRuleSetting.ApplyMigrationCondition = True And settings.ListMetadataRules.Count > 0 Then
                            AddTableRow(My.Resources.RuleSetting, My.Resources.IfRules, False, False)
                            Dim listtaxonomyrulor As New System.Text.StringBuilder
                            Dim rule As MigrationRules
                            For Each rule In settings.ListMetadataRules
                                listtaxonomyrulor.AppendFormat(My.Resources.ColumnRuleString, rule.DisplayRule)
                            Next
                            AddTableRow(My.Resources.Rules, listtaxonomyrulor.ToString, False, False)
                            If listRuleSetting.MigrateIfRuleSatisfied = True Then
                                AddTableRow(My.Resources.CopyRule, My.Resources.Allow, False, False)
                            Else
                                AddTableRow(My.Resources.CopyRule, My.Resources.DoNotAllow, False, False)
                            End If
                        Else
                            AddTableRow(My.Resources.RuleSetting, My.Resources.NoRulesSelected, False, False)
                        End If
                    End If
                ElseIf settings.TaskType = My.Resources.MigrationTaskTypeName Then
                    StartParagraph()
                    WriteTableTitle(My.Resources.ListMigrationLabelText)
                    StartTable()
                    For Each row As DataRow In settings.ExportItems.ContentTable.Rows
                        Dim bApplyRule As Object = False
                        If settings.RuleSettings.Filters.Count > 0 Then
                            For Each r As RulePair In settings.RuleSettings.Filters
                                If [String].Equals(r.source, row(My.Resources.FileKey).ToString, StringComparison.CurrentCultureIgnoreCase) AndAlso [String].Equals(r.target, row(My.Resources.FolderKey).ToString, StringComparison.CurrentCultureIgnoreCase) Then
                                    bApplyRule = True
                                    ' List rows use the same Site label resource as the web rows,
                                    ' so both sections label an item with the same text.
                                    Dim listrulevalue As String = My.Resources.Site + row(My.Resources.FileKey).ToString + My.Resources.QuoteCharacter
                                    If r.ListRuleSettings.ApplyMigrationCondition = True And r.ListMetadataRules.Count > 0 Then
                                        AddTableRow(listrulevalue, My.Resources.IfRules, False, False)
                                        Dim ListMetadatarulor As New System.Text.StringBuilder
                                        Dim rule As MigrationRules
                                        For Each rule In r.ListMetadataRules
                                            ListMetadatarulor.AppendFormat(My.Resources.ColumnRuleString, rule.DisplayRule)
                                        Next
                                        AddTableRow(My.Resources.Rules, ListMetadatarulor.ToString, False, False)
                                        If r.ListRuleSettings.MigrateIfRuleSatisfied Then
                                            AddTableRow(My.Resources.CopyRule, My.Resources.Allow, False, False)
                                        Else
                                            AddTableRow(My.Resources.CopyRule, My.Resources.DoNotAllow, False, False)
                                        End If
                                    Else
                                        AddTableRow(listrulevalue, My.Resources.NoRulesSelected, False, False)
                                    End If
                                End If
                            Next

                            ' Same per-item fallback as in the web section: an item that no filter
                            ' matched gets one no-rules row.
                            If Not bApplyRule Then
                                Dim label As String = My.Resources.Site + row(My.Resources.FileKey).ToString() + My.Resources.QuoteCharacter
                                AddTableRow(label, My.Resources.NoRulesSelected, False, False)
                            End If

                        Else
                            Dim labelList As String = My.Resources.Site + row(My.Resources.FileKey).ToString() + My.Resources.QuoteCharacter
                            AddTableRow(labelList, My.Resources.NoRulesSelected, False, False)
                        End If
                    Next
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.ListMigrationRules, ex.Message)
            Finally
                If settings.TaskType = My.Resources.MigrationTaskTypeName OrElse settings.ListRuleSettings IsNot Nothing Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Same structure as the web conditions, reading folder rules. The rows for no rules use
        ''' the Doesnotallow text instead of NoRulesSelected.
        ''' </summary>
        Private Sub WriteFolderMigrationConditions(ByVal settings As TaskSettings)
            Try
                If settings.TaskType <> My.Resources.MigrationTaskTypeName Then
                    If Not settings.FolderRuleSettings Is Nothing Then
                        Dim folderRuleSetting As FolderRuleSettings = settings.FolderRuleSettings
                        StartParagraph()
                        WriteTableTitle(My.Resources.FolderMigrationLabelText)
                        StartTable()
                        ' When rules do not apply, this section writes the Doesnotallow text
                        ' instead of NoRulesSelected.
                        If folderRuleSetting.ApplyMigrationCondition = True And settings.FolderMetadataRules.Count > 0 Then
                            AddTableRow(My.Resources.RuleSetting, My.Resources.IfRules, False, False)
                            Dim foldertaxonomyrulor As New System.Text.StringBuilder
                            Dim rule As MigrationRules
                            For Each rule In settings.FolderMetadataRules
                                foldertaxonomyrulor.AppendFormat(My.Resources.ColumnRuleString, rule.DisplayRule)
                            Next
                            AddTableRow(My.Resources.Rules, foldertaxonomyrulor.ToString, False, False)
                            If folderRuleSetting.MigrateIfRuleSatisfied = True Then
                                AddTableRow(My.Resources.CopyRule, My.Resources.Allow, False, False)
                            Else
                                AddTableRow(My.Resources.CopyRule, My.Resources.DoNotAllow, False, False)
                            End If
                        Else
                            AddTableRow(My.Resources.RuleSetting, My.Resources.Doesnotallow, False, False)
                        End If
                    End If


                ElseIf settings.TaskType = My.Resources.MigrationTaskTypeName Then
                    StartParagraph()
                    WriteTableTitle(My.Resources.FolderMigrationLabelText)
                    StartTable()
                    For Each row As DataRow In settings.ExportItems.ContentTable.Rows
                        ' Reset for each content row, as in the web and list sections.
                        Dim bApplyRule As Object = False
                        If settings.RuleSettings.Filters.Count > 0 Then
                            For Each r As RulePair In settings.RuleSettings.Filters
                                If [String].Equals(r.source, row(My.Resources.FileKey).ToString, StringComparison.CurrentCultureIgnoreCase) AndAlso [String].Equals(r.target, row(My.Resources.FolderKey).ToString, StringComparison.CurrentCultureIgnoreCase) Then
                                    bApplyRule = True
                                    Dim siterulevalue As String = My.Resources.Site + row(My.Resources.FileKey).ToString + My.Resources.QuoteCharacter
                                    If r.FolderRuleSettings.ApplyMigrationCondition = True And r.FolderMetadataRules.Count > 0 Then
                                        AddTableRow(siterulevalue, My.Resources.IfRules, False, False)
                                        Dim webMetadatarulor As New System.Text.StringBuilder
                                        Dim rule As MigrationRules
                                        For Each rule In r.FolderMetadataRules
                                            webMetadatarulor.AppendFormat(My.Resources.ColumnRuleString, rule.DisplayRule)
                                        Next
                                        AddTableRow(My.Resources.Rules, webMetadatarulor.ToString, False, False)
                                        If r.FolderRuleSettings.MigrateIfRuleSatisfied Then
                                            AddTableRow(My.Resources.CopyRule, My.Resources.Allow, False, False)
                                        Else
                                            AddTableRow(My.Resources.CopyRule, My.Resources.DoNotAllow, False, False)
                                        End If
                                    Else
                                        AddTableRow(siterulevalue, My.Resources.Doesnotallow, False, False)
                                    End If
                                End If
                            Next

                            If Not bApplyRule Then
                                Dim label As String = My.Resources.Site + row(My.Resources.FileKey).ToString() + My.Resources.QuoteCharacter
                                AddTableRow(label, My.Resources.Doesnotallow, False, False)
                            End If

                        Else
                            Dim labelsite As String = My.Resources.Site + row(My.Resources.FileKey).ToString() + My.Resources.QuoteCharacter
                            ' Without any filters, each item gets a Doesnotallow row in this
                            ' section.
                            AddTableRow(labelsite, My.Resources.Doesnotallow, False, False)
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Logged under ListMigrationRules, the same title the list writer uses.
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.ListMigrationRules, ex.Message)
            Finally
                If settings.TaskType = My.Resources.MigrationTaskTypeName OrElse settings.FolderRuleSettings IsNot Nothing Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Same structure as the web conditions, reading item rules. The no-rule rows use the
        ''' NotAllow and DoNotallow texts.
        ''' </summary>
        Private Sub WriteListItemMigrationConditions(ByVal settings As TaskSettings)
            Try
                If settings.TaskType <> My.Resources.MigrationTaskTypeName Then
                    If Not settings.ItemRuleSettings Is Nothing Then
                        Dim ItemRuleSetting As ItemRuleSettings = settings.ItemRuleSettings
                        StartParagraph()
                        ' Titled MigrationLabelForFiles for non-migration tasks, but
                        ' MigrationRulesForFolderText in the per-item branch below.
                        WriteTableTitle(My.Resources.MigrationLabelForFiles)
                        StartTable()
                        If ItemRuleSetting.ApplyMigrationCondition = True And settings.ItemMetadataRules.Count > 0 Then
                            AddTableRow(My.Resources.RuleSetting, My.Resources.IfRules, False, False)
                            Dim webtaxonomyrulor As New System.Text.StringBuilder
                            Dim rule As MigrationRules
                            For Each rule In settings.ItemMetadataRules
                                webtaxonomyrulor.AppendFormat(My.Resources.ColumnRuleString, rule.DisplayRule)
                            Next
                            AddTableRow(My.Resources.Rules, webtaxonomyrulor.ToString, False, False)
                            If ItemRuleSetting.MigrateIfRuleSatisfied = True Then
                                AddTableRow(My.Resources.CopyRule, My.Resources.Allow, False, False)
                            Else
                                AddTableRow(My.Resources.CopyRule, My.Resources.DoNotAllow, False, False)
                            End If
                        Else
                            ' When rules do not apply, the task-wide branch writes NotAllow, while
                            ' the per-item rows below write DoNotallow.
                            AddTableRow(My.Resources.RuleSetting, My.Resources.NotAllow, False, False)
                        End If
                    End If

                ElseIf settings.TaskType = My.Resources.MigrationTaskTypeName Then
                    StartParagraph()
                    WriteTableTitle(My.Resources.MigrationRulesForFolderText)
                    StartTable()
                    For Each row As DataRow In settings.ExportItems.ContentTable.Rows
                        Dim bApplyRule As Object = False
                        If settings.RuleSettings.Filters.Count > 0 Then
                            ' Filters match items by the same case-insensitive source and target
                            ' comparison as in the web section.
                            For Each r As RulePair In settings.RuleSettings.Filters
                                If [String].Equals(r.source, row(My.Resources.FileKey).ToString, StringComparison.CurrentCultureIgnoreCase) AndAlso [String].Equals(r.target, row(My.Resources.FolderKey).ToString, StringComparison.CurrentCultureIgnoreCase) Then
                                    bApplyRule = True
                                    Dim siterulevalue As String = My.Resources.Site + row(My.Resources.FileKey).ToString + My.Resources.QuoteCharacter
                                    If r.ItemRuleSettings.ApplyMigrationCondition = True And r.ItemMetadataRules.Count > 0 Then
                                        AddTableRow(siterulevalue, My.Resources.IfRules, False, False)
                                        Dim ItemMetadatarulor As New System.Text.StringBuilder
                                        Dim rule As MigrationRules
                                        For Each rule In r.ItemMetadataRules
                                            ItemMetadatarulor.AppendFormat(My.Resources.ColumnRuleString, rule.DisplayRule)
                                        Next
                                        AddTableRow(My.Resources.Rules, ItemMetadatarulor.ToString, False, False)
                                        If r.ItemRuleSettings.MigrateIfRuleSatisfied Then
                                            AddTableRow(My.Resources.CopyRule, My.Resources.Allow, False, False)
                                        Else
                                            AddTableRow(My.Resources.CopyRule, My.Resources.DoNotAllow, False, False)
                                        End If
                                    Else
                                        AddTableRow(siterulevalue, My.Resources.DoNotallow, False, False)
                                    End If
                                End If

                            Next

                            If Not bApplyRule Then
                                Dim label As String = My.Resources.Site + row(My.Resources.FileKey).ToString() + My.Resources.QuoteCharacter
                                AddTableRow(label, My.Resources.DoNotallow, False, False)
                            End If
                        Else
                            Dim labelsite As String = My.Resources.Site + row(My.Resources.FileKey).ToString() + My.Resources.QuoteCharacter
                            AddTableRow(labelsite, My.Resources.DoNotallow, False, False)
                        End If
                    Next
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.ListMigrationRules, ex.Message)
            Finally
                ' Closes only when the table was opened: always for migration tasks, otherwise
                ' only when ItemRuleSettings exists.
                If settings.TaskType = My.Resources.MigrationTaskTypeName OrElse settings.ItemRuleSettings IsNot Nothing Then
                    EndTable()
                    EndParagraph()
                End If
            End Try
        End Sub

        Private Sub WriteListItemOptions(ByVal settings As TaskSettings)
            Dim actionOption As String = ""
            Try
                ' Opened inside the Try and closed in Finally, so the section is closed even if an
                ' option read below throws.
                StartParagraph()
                WriteTableTitle(My.Resources.ListItemOptionsTitleText)
                StartTable()

                ' Existing-item handling and reference-mapping rows appear only when items are
                ' imported.
                If settings.ItemOptions.ItemAction = ItemActionOptions.Import Then
                    AddTableRow(My.Resources.ActionOptionName, My.Resources.ApplyActionTo, False, False)

                    ' Any option other than Overwrite and CopyafterName shows the copy-before-name
                    ' text.
                    If settings.ItemOptions.Option = Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.Overwrite Then
                        ' Overwrite and CopyafterName have their own texts. Every other
                        ' existing-item option falls to the copy-before-name text.
                        actionOption = My.Resources.Overwritetext
                    ElseIf settings.ItemOptions.Option = Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.CopyafterName Then
                        actionOption = My.Resources.Copyafternametext
                    Else
                        actionOption = My.Resources.Copybeforenametext
                    End If

                    AddTableRow(My.Resources.ItemAlreadyExistsAtDestination, actionOption, False, False)

                    If settings.ItemOptions.ReferenceColumnOption = ReferenceColumnOption.CreateReferenceColumnTemplate Then
                        AddTableRow(My.Resources.ItemReferenceMapping, My.Resources.CreateMappingTemplate, False, False)
                        ' VB names are not case-sensitive, so this is the same
                        ' ColumnMappingTemplate resource used as a label elsewhere.
                        AddTableRow(My.Resources.columnmappingTemplate, settings.ItemOptions.ReferenceTemplateName, False, False)
                    End If
                Else
                    AddTableRow(My.Resources.ActionOptionName, My.Resources.DonotImportContent, False, False)
                End If

                ' Attachment options other than Yes and No show the alternate file name tag
                ' instead. The tag must not be Nothing, because Replace is called on it directly.
                If settings.AttachmentSettings.AttachmentOption = MigrateAttachmentOptions.Yes Then
                    ' Yes and No use the attachment texts. These are the only two values that skip
                    ' the tag row.
                    AddTableRow(My.Resources.UIAttachmentTitle, My.Resources.IncludeSharepointAttachmentsText, False, False)
                ElseIf settings.AttachmentSettings.AttachmentOption = MigrateAttachmentOptions.No Then
                    AddTableRow(My.Resources.UIAttachmentTitle, My.Resources.DoNotIncludeSharepointAttachmentsText, False, False)
                Else
                    Dim tag As String = settings.ItemOptions.AlternateFileNameTag
                    tag = tag.Replace(Pelvera.Windows.Application.Convertor.Convert.ToString(Pelvera.Windows.Application.BaseStringResources.OpeningAngleBracket), Pelvera.Windows.Application.BaseStringResources.AngleBracketHtmlEscape)
                    tag = tag.Replace(Pelvera.Windows.Application.Convertor.Convert.ToString(Pelvera.Windows.Application.BaseStringResources.ClosingAngleBracket), Pelvera.Windows.Application.BaseStringResources.InvertedAngleBracketHTMLEscape)
                    AddTableRow(My.Resources.alternateFileExtensiontext, tag, False, False)
                End If

            Catch ex As Exception
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.ListItemOptionsDetails, ex.Message)
            Finally
                ' Logged failures still get their table closed here, because the close sits in
                ' Finally.
                EndTable()
                EndParagraph()
            End Try

        End Sub

        ''' <summary>
        ''' Builds the credential switches that OnLoad stores in TaskAccountName. Each site adds one
        ''' switch followed by "#". The "credential" form is used when SaveCredential is set and the
        ''' "usercredential" form otherwise. Example: a source saved as svc and a destination not
        ''' saved, named ops, give "--sourcecredential svc#--destinationusercredential ops#".
        ''' </summary>
        Private Function WriteCommandLineArguments(ByVal settings As TaskSettings) As String
            Dim result As String = String.Empty
            Try
                ' A Nothing UserContextName concatenates as empty, giving the switch followed
                ' directly by the # separator.
                If settings.SourceSite.SaveCredential = True Then
                    result += "--sourcecredential " + settings.SourceSite.UserContextName + "#"
                Else
                    result += "--sourceusercredential " + settings.SourceSite.UserContextName + "#"
                End If

                If settings.DestinationSite.SaveCredential = True Then
                    result += "--destinationcredential " + settings.DestinationSite.UserContextName + "#"
                Else
                    result += "--destinationusercredential " + settings.DestinationSite.UserContextName + "#"
                End If

            Catch ex As Exception
                ' On any exception the partly built string is dropped. Callers therefore get both
                ' switches or an empty string, never only the source half.
                result = String.Empty
                ActiveErrorLogWriter.WriteToLog(My.Resources.UIExceptionSource, My.Resources.UIExceptionFailureCommandLine, ex.Message)
            End Try

            ' Callers split the result on nothing themselves. OnLoad stores it unchanged in
            ' _taskAccountName.
            Return result
        End Function

        ''' <summary>
        ''' Unlike AddMappingTableRow, the default-value cell is always written, even when it is
        ''' empty, so the row keeps its last column. Type and source cells are still left out when
        ''' empty.
        ''' </summary>
        Private Sub AddColumnMappingTableRow(ByVal destination As String, ByVal type As String, ByVal source As String, ByVal defaultvalue As String)
            _documentTextBuilder.AppendLine("<tr>")
            ' The destination cell is always written, like the default cell, so a row has at least
            ' two cells.
            _documentTextBuilder.AppendLine("<td>" + destination + "</td>")

            If String.IsNullOrEmpty(type) = False Then
                _documentTextBuilder.AppendLine("<td>" + type + "</td>")
            End If

            If String.IsNullOrEmpty(source) = False Then
                _documentTextBuilder.AppendLine("<td>" + source + "</td>")
            End If

            ' A Nothing default value concatenates as empty, so the cell is still written, just
            ' blank.
            _documentTextBuilder.AppendLine("<td>" + defaultvalue + "</td>")
            _documentTextBuilder.AppendLine("</tr>")
            _documentTextBuilder.AppendLine()
        End Sub

        ''' <summary>
        ''' Adds one row describing how the site's credentials are supplied. Scheduled tasks
        ''' describe the schedule account and the others the interactive user. In both cases the
        ''' Live provider is checked before SaveCredential.
        ''' </summary>
        Private Function GetCredentialTypeString(ByVal name As String, ByVal details As SiteDetails, ByVal settings As TaskSettings) As String
            ' EnableSchedule chooses the wording. ScheduleSettings must not be Nothing, because it
            ' is read before any row is written.
            If settings.ScheduleSettings.EnableSchedule Then
                If details.Provider = StsProvider.Live Then
                    ' manualHyperTextEscaping is True here, so this resource text is inserted
                    ' without angle-bracket escaping.
                    AddTableRow(name, My.Resources.Saveactivecredentials, False, True)
                ElseIf details.SaveCredential = True Then
                    ' UserContextName is passed through StringFormat.Quotes and placed between the
                    ' save-info and to-account texts.
                    AddTableRow(name, My.Resources.SaveinforLabelText + Pelvera.Windows.Application.Text.StringFormat.Quotes(details.UserContextName) + My.Resources.ToTheAccount, False, False)
                ElseIf details.UseCurrentlyLoggedOnUser = True Then
                    ' Both remaining scheduled cases name the schedule account from
                    ' ScheduleSettings.UserName.
                    AddTableRow(name, My.Resources.Useaccounts + settings.ScheduleSettings.UserName + My.Resources.AccountText, False, False)
                Else
                    ' Reached when the site is neither Live, nor saved, nor marked for the
                    ' logged-on user. The text is the same as in the logged-on-user case.
                    AddTableRow(name, My.Resources.Useaccounts + settings.ScheduleSettings.UserName + My.Resources.AccountText, False, False)
                End If
            Else
                ' In the unscheduled branch only saved credentials get specific wording. The Live
                ' provider and both remaining cases all write UserCredential.
                If details.Provider = StsProvider.Live Then
                    AddTableRow(name, My.Resources.UserCredential, False, False)
                ElseIf details.SaveCredential = True Then
                    ' Same saved-credential text as in the scheduled branch, built from the site's
                    ' UserContextName.
                    AddTableRow(name, My.Resources.SaveinforLabelText + Pelvera.Windows.Application.Text.StringFormat.Quotes(details.UserContextName) + My.Resources.ToTheAccount, False, False)
                ElseIf settings.SourceSite.UseCurrentlyLoggedOnUser = True Then
                    ' This test reads SourceSite even when details is the destination site. Both
                    ' outcomes write the same text.
                    AddTableRow(name, My.Resources.UserCredential, False, False)
                Else
                    AddTableRow(name, My.Resources.UserCredential, False, False)
                End If
            End If

        End Function

#End Region ' Methods
    End Class
End Namespace
