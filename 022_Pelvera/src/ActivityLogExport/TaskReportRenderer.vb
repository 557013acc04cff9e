' Builds a markup report of one task's saved settings and shows it in a Windows Forms WebBrowser.
' The constructor only stores the task name, task type, settings path and target browser. Load
' does the work in order: it creates a StringBuilder, appends a fixed header, loads the
' TaskSettings and appends the sections chosen by the task type, then appends the footer, assigns
' the text to the browser and releases the builder. Every section writer appends to that shared
' builder through small helpers that open and close section and table wrappers in nested pairs.
' Most writers catch and log their own exceptions, so one failing section does not stop the ones
' after it. As a side effect, loading also fills TaskAccountName.
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports App.FieldMapping

Namespace ActivityLogExport
Partial Public Class TaskReportRenderer
Inherits __nd696e69bc17857f94b8e2375.gy6WWZ

    ''' <summary>
    ''' Nothing is rendered here. sTaskDetails becomes the task name and sActionsTask the task type.
    ''' Together with the storage path, these three values are the keys WriteTaskSettings passes to
    ''' the settings loader, and the type also picks which sections appear.
    ''' </summary>
    Public Sub New(ByVal sTaskDetails As String, ByVal sActionsTask As String, ByVal Browser As System.Windows.Forms.WebBrowser, ByVal sStorage_Path As String)
        _taskName = sTaskDetails
        _taskType = sActionsTask
        _contentBrowser = Browser
        _taskSettingsPath = sStorage_Path
    End Sub

    ''' <summary>
    ''' The order of these steps matters. Every writer needs the builder that InitializeReport
    ''' creates, and WriteReportFooter hands the text to the browser and then drops the builder. If
    ''' initialization fails, nothing is appended and the browser keeps its old content. Calling
    ''' Load again builds a fresh document from scratch.
    ''' </summary>
    Public Sub Load()
        If InitializeReport() Then
            WriteReportHeader()
            WriteTaskSettings()
            WriteReportFooter()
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
    ''' Holds the text built by GetTaskAccountName during the last Load. WriteTaskSettings clears it
    ''' before loading, so it ends up empty when loading throws or when the destination does not use
    ''' saved credentials. A value set by a caller is overwritten by the next Load.
    ''' </summary>
    Public Property TaskAccountName As String
        Get
            Return _taskAccountName
        End Get
        Set(ByVal value As String)
            _taskAccountName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False only when creating the builder throws; the error is then logged and Load skips
    ''' every writer. On success the builder starts empty, so no text from an earlier Load carries
    ''' over.
    ''' </summary>
    Private Function InitializeReport() As Boolean
        Dim bSuccess As Boolean = False

        Try
            _documentTextBuilder = New System.Text.StringBuilder
            bSuccess = True
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cnb(), FormulaStrings.cnu(), ex.Message)
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Appends the fixed opening lines of the document in a set order. Nothing here depends on the
    ''' task, so the header is the same for every report.
    ''' </summary>
    Private Sub WriteReportHeader()
        _documentTextBuilder.AppendLine(FormulaStrings.cng())
        _documentTextBuilder.AppendLine(FormulaStrings.cnh())
        _documentTextBuilder.AppendLine(FormulaStrings.cni())
        _documentTextBuilder.AppendLine(FormulaStrings.cnj())
        _documentTextBuilder.AppendLine(FormulaStrings.cnk())
        _documentTextBuilder.AppendLine(FormulaStrings.cnl())
        _documentTextBuilder.AppendLine(FormulaStrings.cnm())
        _documentTextBuilder.AppendLine(FormulaStrings.cnn())
        _documentTextBuilder.AppendLine(FormulaStrings.cno())
        _documentTextBuilder.AppendLine(FormulaStrings.cnp())
        _documentTextBuilder.AppendLine(FormulaStrings.cnq())
        _documentTextBuilder.AppendLine(FormulaStrings.cnr())
        _documentTextBuilder.AppendLine(FormulaStrings.cns())
        _documentTextBuilder.AppendLine(FormulaStrings.cnt())
    End Sub

    ''' <summary>
    ''' Writes the opening line of the report body, loads the settings, and then dispatches to the
    ''' section writers. An exception thrown by a writer lands in the outer Catch, which logs it;
    ''' the closing line of the body is then not appended, but Load still runs the footer
    ''' afterwards.
    ''' </summary>
    Private Sub WriteTaskSettings()
        Dim objTaskSettings As TaskSettings = Nothing
        Try
            _documentTextBuilder.AppendLine(FormulaStrings.cna())

            Try
                ' Cleared first, so a failed load cannot leave the account name from a previous
                ' task in place.
                _taskAccountName = String.Empty
                ' The loader is keyed by task name, task type and storage path. If it throws,
                ' objTaskSettings stays Nothing, the exception message is wrapped in fixed text
                ' and written into the report itself, and the check below skips every section.
                ' GetTaskAccountName catches its own errors, so only the load call can leave the
                ' object unset here.
                objTaskSettings = TaskSettings.__n7c6805c69d6f2747d1d935f8(_taskName, _taskType, _taskSettingsPath)
                _taskAccountName = GetTaskAccountName(objTaskSettings)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cnb(), FormulaStrings.cnc(), ex.Message)
                _documentTextBuilder.AppendLine(FormulaStrings.cnd() & ex.Message & FormulaStrings.cne())
            End Try

            If objTaskSettings IsNot Nothing Then
                ' _taskType chooses which set of sections is rendered. Any value matching neither
                ' branch gives an empty body. WriteUpdateRules and WriteActionSettings are shared
                ' by both branches.
                If _taskType = FormulaStrings.К() Then
                    WriteMetadataFileSettings(objTaskSettings)
                    WriteTemplateSettings(objTaskSettings)
                    WriteLookupOptions(objTaskSettings)
                    WriteUpdateRules(objTaskSettings)
                    WriteActionSettings(objTaskSettings)
                ElseIf _taskType = FormulaStrings.cha() Then
                    WriteDestinationSettings(objTaskSettings)
                    WriteMetadataColumns(objTaskSettings)
                    WriteLevelOptions(objTaskSettings)
                    WriteUpdateRules(objTaskSettings)
                    WriteDeleteRules(objTaskSettings)
                    WriteActionSettings(objTaskSettings)
                    WriteRulesTable(objTaskSettings)
                    WriteFieldDetails(objTaskSettings)
                End If
            End If

            _documentTextBuilder.AppendLine(FormulaStrings.cnf())
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.cnc(), ex.Message)
        Finally
            objTaskSettings = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Assigning DocumentText hands the whole accumulated markup to the WebBrowser, which replaces
    ''' what it showed before. The builder is then emptied and set to Nothing. Any append after this
    ''' point fails until the next Load runs InitializeReport again.
    ''' </summary>
    Private Sub WriteReportFooter()
        _documentTextBuilder.AppendLine(FormulaStrings.cmz())
        _contentBrowser.DocumentText = _documentTextBuilder.ToString
        _documentTextBuilder.Remove(0, _documentTextBuilder.Length)
        _documentTextBuilder = Nothing
    End Sub

    ''' <summary>
    ''' Section and table wrappers must nest in the order StartSection, WriteSectionTitle,
    ''' StartPropertyTable, rows, EndPropertyTable, EndSection. Each section writer keeps that
    ''' pairing, in several cases inside a Finally block, so the markup stays balanced even when a
    ''' property read throws partway through.
    ''' </summary>
    Private Sub StartSection()
        _documentTextBuilder.AppendLine(FormulaStrings.cmy())
    End Sub

    Private Sub EndSection()
        _documentTextBuilder.AppendLine(FormulaStrings.cmx())
    End Sub

    ''' <summary>
    ''' A title takes three lines: an opening line, the caption wrapped in fixed text, and a closing
    ''' line.
    ''' </summary>
    Private Sub WriteSectionTitle(ByVal sTable As String)
        _documentTextBuilder.AppendLine(FormulaStrings.cmt())
        _documentTextBuilder.AppendLine(FormulaStrings.cmu() & sTable & FormulaStrings.cmv())
        _documentTextBuilder.AppendLine(FormulaStrings.cmw())
    End Sub

    Private Sub StartPropertyTable()
        _documentTextBuilder.AppendLine(FormulaStrings.cms())
    End Sub

    Private Sub WriteTableBreak()
        _documentTextBuilder.AppendLine(FormulaStrings.cmr())
    End Sub

    ''' <summary>
    ''' Each property becomes one row: a row opener, a name cell, a value cell, a row closer, and a
    ''' blank line. The name and value are inserted exactly as given, so an empty value produces an
    ''' empty cell rather than a missing row.
    ''' </summary>
    Private Sub WriteProperty(ByVal sPropertyName As String, ByVal sValue As String)
        _documentTextBuilder.AppendLine(FormulaStrings.cml())
        _documentTextBuilder.AppendLine(FormulaStrings.cmp() & sPropertyName & FormulaStrings.cmq())
        _documentTextBuilder.AppendLine(FormulaStrings.cmm() & sValue & FormulaStrings.cmn())
        _documentTextBuilder.AppendLine(FormulaStrings.cmo())
        _documentTextBuilder.AppendLine("")
    End Sub

    ''' <summary>
    ''' Same row layout as WriteProperty, but with four value cells and no name cell.
    ''' </summary>
    Private Sub WriteFourValueRow(ByVal sProperty1 As String, ByVal sProperty2 As String, ByVal sProperty3 As String, ByVal sProperty4 As String)
        _documentTextBuilder.AppendLine(FormulaStrings.cml())
        _documentTextBuilder.AppendLine(FormulaStrings.cmm() & sProperty1 & FormulaStrings.cmn())
        _documentTextBuilder.AppendLine(FormulaStrings.cmm() & sProperty2 & FormulaStrings.cmn())
        _documentTextBuilder.AppendLine(FormulaStrings.cmm() & sProperty3 & FormulaStrings.cmn())
        _documentTextBuilder.AppendLine(FormulaStrings.cmm() & sProperty4 & FormulaStrings.cmn())
        _documentTextBuilder.AppendLine(FormulaStrings.cmo())
        _documentTextBuilder.AppendLine("")
    End Sub

    Private Sub EndPropertyTable()
        _documentTextBuilder.AppendLine(FormulaStrings.cmk())
    End Sub

    ''' <summary>
    ''' Writes the destination section. The address row prefers the target library URL and falls
    ''' back to the site URL when the library URL is Nothing or empty; each case uses its own label.
    ''' The credential row is chosen by the schedule flag, then by the provider, then by saved
    ''' credentials.
    ''' </summary>
    Private Sub WriteDestinationSettings(ByVal objTasksettings As TaskSettings)
        StartSection()

        WriteSectionTitle(FormulaStrings.cly())

        StartPropertyTable()

        Try
            If String.IsNullOrEmpty(objTasksettings.DestinationSite.TargetLibraryUrl) Then
                WriteProperty(FormulaStrings.clz(), objTasksettings.DestinationSite.URL)
            Else
                WriteProperty(FormulaStrings.cma(), objTasksettings.DestinationSite.TargetLibraryUrl)
            End If

            ' Worked case: schedule enabled, provider not Gallio, SaveCredential False and
            ' UserName set to svc. That writes the row value cmg & svc & cmh. With UserName empty
            ' instead, the fixed cmf text is written.
            If objTasksettings.ScheduleSettings.EnableSchedule Then
                If objTasksettings.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Gallio Then
                    WriteProperty(FormulaStrings.cmb(), FormulaStrings.cmc())
                Else
                    If objTasksettings.DestinationSite.SaveCredential Then
                        WriteProperty(FormulaStrings.cmb(), FormulaStrings.cmd() & Pelvera.Windows.Application.Text.StringFormat.Quotes(objTasksettings.DestinationSite.UserContextName) & FormulaStrings.cme())
                    ElseIf String.IsNullOrEmpty(objTasksettings.ScheduleSettings.UserName) Then
                        WriteProperty(FormulaStrings.cmb(), FormulaStrings.cmf())
                    Else
                        WriteProperty(FormulaStrings.cmb(), FormulaStrings.cmg() & objTasksettings.ScheduleSettings.UserName & FormulaStrings.cmh())
                    End If
                End If
            Else
                ' Without a schedule there is no user-name fallback. Unless credentials are saved
                ' for a provider other than Gallio, the row shows the fixed cmi text.
                If objTasksettings.DestinationSite.Provider = Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Gallio Then
                    WriteProperty(FormulaStrings.cmb(), FormulaStrings.cmi())
                Else
                    If objTasksettings.DestinationSite.SaveCredential Then
                        WriteProperty(FormulaStrings.cmb(), FormulaStrings.cmd() & Pelvera.Windows.Application.Text.StringFormat.Quotes(objTasksettings.DestinationSite.UserContextName) & FormulaStrings.cme())
                    Else
                        WriteProperty(FormulaStrings.cmb(), FormulaStrings.cmi())
                    End If
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.cmj(), ex.Message)
        End Try

        EndPropertyTable()

        EndSection()
    End Sub

    ''' <summary>
    ''' The whole section is skipped when the metadata file is empty. In Visual Basic, comparing
    ''' strings with &lt;&gt; treats Nothing as equal to an empty string, so Nothing is skipped as
    ''' well.
    ''' </summary>
    Private Sub WriteMetadataFileSettings(ByVal objTasksettings As TaskSettings)
        Dim sMetadataFile As String = objTasksettings.Lookup.MetadataFile

        If sMetadataFile <> String.Empty Then
            StartSection()

            WriteSectionTitle(FormulaStrings.Ў())

            StartPropertyTable()

            Try
                ' The file name is wrapped in fixed text before being written.
                WriteProperty(FormulaStrings.clu(), FormulaStrings.clv() & sMetadataFile & FormulaStrings.clw())

                ' The sheet row is written only for names ending in either of two suffixes. Both
                ' checks ignore case; the first uses the current culture, because Nothing was
                ' passed as the culture, and the second uses the invariant culture.
                If sMetadataFile.EndsWith(FormulaStrings.р(), True, Nothing) OrElse sMetadataFile.EndsWith(FormulaStrings.с(), True, System.Globalization.CultureInfo.InvariantCulture) Then
                    WriteProperty(FormulaStrings.ekt(), objTasksettings.Lookup.MetadataSheet)
                End If

                ' The reference column and the attachment column are each written only when their
                ' own option flag is set, so the section can end up holding just the file row.
                If objTasksettings.Metadata.ReferenceOption Then
                    WriteProperty(FormulaStrings.clx(), objTasksettings.Metadata.ReferenceColumn)
                End If

                If objTasksettings.Metadata.AttachmentOption Then
                    WriteProperty(FormulaStrings.clp(), objTasksettings.Metadata.AttachmentColumn)
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.clt(), ex.Message)
            End Try

            EndPropertyTable()

            EndSection()
        End If
    End Sub

    Private Sub WriteLookupOptions(ByVal objTasksettings As TaskSettings)

    End Sub

    ''' <summary>
    ''' Always writes both template rows. When a template name is Nothing or empty, the row shows
    ''' the fixed Ω text instead of an empty cell. The closing calls sit outside the Try, so the
    ''' section is closed even when a read throws.
    ''' </summary>
    Private Sub WriteTemplateSettings(ByVal objTasksettings As TaskSettings)

        Try
            StartSection()

            WriteSectionTitle(FormulaStrings.cjh())

            StartPropertyTable()


            If String.IsNullOrEmpty(objTasksettings.Lookup.DomainTemplateName) = False Then
                WriteProperty(FormulaStrings.clr(), objTasksettings.Lookup.DomainTemplateName)
            Else
                WriteProperty(FormulaStrings.clr(), FormulaStrings.Ω())
            End If

            If String.IsNullOrEmpty(objTasksettings.Lookup.UserTemplateName) = False Then
                WriteProperty(FormulaStrings.cls(), objTasksettings.Lookup.UserTemplateName)
            Else
                WriteProperty(FormulaStrings.cls(), FormulaStrings.Ω())
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.clt(), ex.Message)
        End Try

        EndPropertyTable()

        EndSection()
    End Sub

    Private Sub WriteMetadataOptionSettings(ByVal objTasksettings As TaskSettings)
        Dim columns As List(Of String)
        Dim sColumnName As String

        StartSection()

        WriteSectionTitle(FormulaStrings.cli())

        StartPropertyTable()

        Try
            Select Case objTasksettings.Lookup.MetadataOption
                Case MetadataOptions.None
                    WriteProperty(FormulaStrings.ckr(), FormulaStrings.clj())
                Case MetadataOptions.FolderStructure
                    WriteProperty(FormulaStrings.ckr(), FormulaStrings.clk())
                Case MetadataOptions.AddToFileName
                    WriteProperty(FormulaStrings.ckr(), FormulaStrings.cll())
                Case MetadataOptions.FolderStructureAndFileName
                    WriteProperty(FormulaStrings.ckr(), FormulaStrings.clm())
            End Select

            If (objTasksettings.Lookup.MetadataOption = MetadataOptions.AddToFileName) Or (objTasksettings.Lookup.MetadataOption = MetadataOptions.FolderStructureAndFileName) Then
                Dim ColumnBuilder As System.Text.StringBuilder = New System.Text.StringBuilder
                columns = objTasksettings.Lookup.Columns
                For Each sColumnName In columns
                    ColumnBuilder.AppendFormat(FormulaStrings.cln(), sColumnName)
                Next
                ' Drops the first two characters of the joined text. With an empty column list the
                ' builder is empty and the column row is left out.
                If ColumnBuilder.Length > 0 Then
                    ColumnBuilder.Remove(0, 2)
                    WriteProperty(FormulaStrings.clo(), ColumnBuilder.ToString)
                End If
            End If

            If objTasksettings.Metadata.AttachmentOption Then
                WriteProperty(FormulaStrings.clp(), objTasksettings.Metadata.AttachmentColumn)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.clq(), ex.Message)
        End Try

        EndPropertyTable()

        EndSection()
    End Sub

    Private Sub WriteSaveOptions(ByVal objTasksettings As TaskSettings)
    End Sub

    Private Sub WriteSaveLocationOptions(ByVal objTasksettings As TaskSettings)
    End Sub

    ''' <summary>
    ''' Writes the folder-level section for every action type except Move and OnlyUpdate. bHead
    ''' records whether the wrappers were opened, so the Finally block closes them only in that
    ''' case. This holds even when GetActionType or a FolderOptions read throws midway.
    ''' </summary>
    Private Sub WriteLevelOptions(ByVal objTasksettings As TaskSettings)
        Dim bHead As Boolean = False
        Try
            If objTasksettings.GetActionType() <> BaseActionType.Move AndAlso objTasksettings.GetActionType() <> BaseActionType.OnlyUpdate Then
                StartSection()

                WriteSectionTitle(FormulaStrings.cla())

                StartPropertyTable()

                bHead = True

                ' Each row is a two-way choice between fixed texts, driven by one flag. The first
                ' row follows ProcessTopLevelOnly and the second follows
                ' ProcessTopLevelFolderOnly.
                If objTasksettings.FolderOptions.ProcessTopLevelOnly Then
                    WriteProperty(FormulaStrings.clb(), FormulaStrings.clc())
                Else
                    WriteProperty(FormulaStrings.clb(), FormulaStrings.cld())
                End If

                If objTasksettings.FolderOptions.ProcessTopLevelFolderOnly Then
                    WriteProperty(FormulaStrings.cle(), FormulaStrings.clf())
                Else
                    WriteProperty(FormulaStrings.cle(), FormulaStrings.clg())
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.clh(), ex.Message)
        Finally
            If bHead Then
                EndPropertyTable()

                EndSection()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the update-rule section only when rule settings exist and the action is not Move. The
    ''' closing wrappers come from the Finally block, guarded by bHead, so a failure before the
    ''' section opens adds nothing to the document.
    ''' </summary>
    Private Sub WriteUpdateRules(ByVal objTasksettings As TaskSettings)
        Dim objMetadataRuleSettings As MetadataRuleSettings
        Dim objMetadataRules As List(Of UpdateRules)
        Dim bHead As Boolean = False

        Try
            If objTasksettings.UpdateRuleSettings IsNot Nothing AndAlso objTasksettings.GetActionType() <> BaseActionType.Move Then
                objMetadataRuleSettings = objTasksettings.UpdateRuleSettings
                objMetadataRules = objTasksettings.metadataRules

                StartSection()

                WriteSectionTitle(FormulaStrings.ckq())

                StartPropertyTable()

                bHead = True

                ' When conditions apply, every rule's DisplayRule is formatted with cks and joined
                ' in list order into one value cell. For two rules A and B, the cell holds the cks
                ' text for A followed directly by that for B. A second row then records whether
                ' matching rules lead to import. When conditions do not apply, a single row with
                ' ckw is written instead.
                If objMetadataRuleSettings.ApplyImportCondition Then
                    WriteProperty(FormulaStrings.ckr(), FormulaStrings.eks())
                    Dim objRuleConditionsText As New System.Text.StringBuilder

                    For Each objRule As UpdateRules In objMetadataRules
                        objRuleConditionsText.AppendFormat(FormulaStrings.cks(), objRule.DisplayRule)
                    Next

                    WriteProperty(FormulaStrings.ckq(), objRuleConditionsText.ToString)

                    If objMetadataRuleSettings.ImportIfRuleSatisfied Then
                        WriteProperty(FormulaStrings.ckt(), FormulaStrings.cku())
                    Else
                        WriteProperty(FormulaStrings.ckt(), FormulaStrings.ckv())
                    End If
                Else
                    WriteProperty(FormulaStrings.ckr(), FormulaStrings.ckw())
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.ckx(), FormulaStrings.ckz(), ex.Message)
        Finally
            If bHead Then
                EndPropertyTable()

                EndSection()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors WriteUpdateRules, using the delete-rule settings and rule list with the same title,
    ''' labels and row layout. The section is skipped when DeleteRuleSettings is Nothing or the
    ''' action is Copy or Upload, so it does not appear for those two actions.
    ''' </summary>
    Private Sub WriteDeleteRules(ByVal objTasksettings As TaskSettings)
        Dim objDeleteRules As List(Of DeleteRules)
        Dim objMetadataRuleSettings As DeleteRuleSettings
        Dim bHead As Boolean = False

        Try
            If objTasksettings.DeleteRuleSettings IsNot Nothing AndAlso objTasksettings.GetActionType() <> BaseActionType.Copy AndAlso objTasksettings.GetActionType() <> BaseActionType.Upload Then
                objMetadataRuleSettings = objTasksettings.DeleteRuleSettings
                objDeleteRules = objTasksettings.deleteRules

                StartSection()

                WriteSectionTitle(FormulaStrings.ckq())

                StartPropertyTable()

                bHead = True

                ' Same pattern as the update rules. When the flag is on, each rule's DisplayRule
                ' is formatted with cks and appended in order, followed by the satisfied-or-not
                ' row. When it is off, only the ckw row is written.
                If objMetadataRuleSettings.ApplyImportCondition Then
                    WriteProperty(FormulaStrings.ckr(), FormulaStrings.eks())
                    Dim objRuleConditionsText As New System.Text.StringBuilder

                    For Each objRule As DeleteRules In objDeleteRules
                        objRuleConditionsText.AppendFormat(FormulaStrings.cks(), objRule.DisplayRule)
                    Next

                    WriteProperty(FormulaStrings.ckq(), objRuleConditionsText.ToString)

                    If objMetadataRuleSettings.ImportIfRuleSatisfied Then
                        WriteProperty(FormulaStrings.ckt(), FormulaStrings.cku())
                    Else
                        WriteProperty(FormulaStrings.ckt(), FormulaStrings.ckv())
                    End If
                Else
                    WriteProperty(FormulaStrings.ckr(), FormulaStrings.ckw())
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.ckx(), FormulaStrings.cky(), ex.Message)
        Finally
            If bHead Then
                EndPropertyTable()

                EndSection()
            End If
        End Try
    End Sub

    Private Sub WriteItemActionSettings(ByVal objTasksettings As TaskSettings)
        Dim sStandardNotification As String
        Dim sMixedNotification As String = ""
        Dim sAttributeManagement As String = ""
        sStandardNotification = ""
        Dim bHead As Boolean = False

        Try
            If objTasksettings.GetActionType() <> BaseActionType.Move AndAlso objTasksettings.GetActionType() <> BaseActionType.OnlyUpdate Then
                StartSection()

                WriteSectionTitle(FormulaStrings.cke())

                StartPropertyTable()

                bHead = True

                If objTasksettings.GetActionType() = BaseActionType.Upload Then
                    If objTasksettings.Metadata.StandardActionOption Then
                        Select Case objTasksettings.Metadata.ItemAction
                            Case ItemActionOptions.DeleteBeforeUpload
                                sAttributeManagement = FormulaStrings.ckf()
                            Case ItemActionOptions.SmartUpdate, ItemActionOptions.Overwrite
                                sAttributeManagement = FormulaStrings.ҝ()
                            Case ItemActionOptions.UpdateVersionEvenNoChanges
                                sAttributeManagement = FormulaStrings.ұ()
                            Case ItemActionOptions.UploadAsANewVersion
                                sAttributeManagement = FormulaStrings.ң()
                            Case Else
                                sAttributeManagement = FormulaStrings.ckf()
                        End Select
                    End If
                End If
            End If

            WriteProperty(FormulaStrings.ckg(), sAttributeManagement)
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.ckp(), ex.Message)
        Finally
            If bHead Then
                EndPropertyTable()

                EndSection()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes nothing for Move and OnlyUpdate. For the other actions, the layout depends on
    ''' _taskType: the К task type gets an item-action section, and every other type gets a version
    ''' section with a single row. As in the other writers, bHead makes the Finally block close only
    ''' wrappers that were actually opened.
    ''' </summary>
    Private Sub WriteActionSettings(ByVal objTasksettings As TaskSettings)
        Dim bHead As Boolean = False

        Try
            If objTasksettings.GetActionType() <> BaseActionType.Move AndAlso objTasksettings.GetActionType() <> BaseActionType.OnlyUpdate Then

                Dim sAttributeManagement As String

                If _taskType = FormulaStrings.К() Then
                    StartSection()

                    WriteSectionTitle(FormulaStrings.cke())

                    StartPropertyTable()

                    bHead = True

                    ' Only Upload with StandardActionOption writes the item-action row.
                    ' SmartUpdate and Overwrite share one label, and any value not listed falls
                    ' back to the DeleteBeforeUpload text. For example, Upload with Overwrite
                    ' writes ҝ. An Update action always writes the fixed ckh text.
                    If objTasksettings.GetActionType() = BaseActionType.Upload Then
                        If objTasksettings.Metadata.StandardActionOption Then
                            Select Case objTasksettings.Metadata.ItemAction
                                Case ItemActionOptions.DeleteBeforeUpload
                                    sAttributeManagement = FormulaStrings.ckf()
                                Case ItemActionOptions.SmartUpdate, ItemActionOptions.Overwrite
                                    sAttributeManagement = FormulaStrings.ҝ()
                                Case ItemActionOptions.UpdateVersionEvenNoChanges
                                    sAttributeManagement = FormulaStrings.ұ()
                                Case ItemActionOptions.UploadAsANewVersion
                                    sAttributeManagement = FormulaStrings.ң()
                                Case Else
                                    sAttributeManagement = FormulaStrings.ckf()
                            End Select

                            WriteProperty(FormulaStrings.ckg(), sAttributeManagement)
                        End If
                    ElseIf objTasksettings.GetActionType() = BaseActionType.Update Then
                        Dim sAttributeManagement2 As Boolean = objTasksettings.Metadata.MixedActionOption
                        WriteProperty(FormulaStrings.ckg(), FormulaStrings.ckh())
                    End If

                    ' The folder-creation row is written for every action that reaches this
                    ' branch, even when no item-action row came before it. The flag only chooses
                    ' between ckj and ckk.
                    WriteProperty(FormulaStrings.cki(), CStr(IIf(objTasksettings.FolderOptions.CreateUnavailableFolders, FormulaStrings.ckj(), FormulaStrings.ckk())))
                Else
                    StartSection()

                    WriteSectionTitle(FormulaStrings.ckl())

                    StartPropertyTable()

                    bHead = True

                    ' For task types other than К, the single row is ckm when version suppression
                    ' is required and ckn otherwise.
                    If objTasksettings.FileOptions.VersionSuppressRequired Then
                        sAttributeManagement = FormulaStrings.ckm()
                    Else
                        sAttributeManagement = FormulaStrings.ckn()
                    End If

                    WriteProperty(FormulaStrings.ckg(), sAttributeManagement)
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.cko(), ex.Message)
        Finally
            If bHead Then
                EndPropertyTable()

                EndSection()
            End If
        End Try
    End Sub

    Private Sub WriteFileOptions(ByVal objTasksettings As TaskSettings)

    End Sub

    Private Sub WriteMoveOptions(ByVal objTasksettings As TaskSettings)

    End Sub

    ''' <summary>
    ''' The section opens when either column list has entries. File columns are written before
    ''' folder columns, and each group starts with a heading row whose value is empty. The closing
    ''' calls sit after the Try, so a failure while writing rows still closes the section.
    ''' </summary>
    Private Sub WriteMetadataColumns(ByVal objTasksettings As TaskSettings)

        If objTasksettings.FolderMetadataColumns.Count > 0 Or objTasksettings.FileMetadataColumns.Count > 0 Then
            StartSection()

            WriteSectionTitle(FormulaStrings.cjw())

            StartPropertyTable()

            Try
                If objTasksettings.FileMetadataColumns.Count > 0 Then
                    WriteProperty(FormulaStrings.cjx(), "")
                    For Each objFileMetadata As FileMetadata In objTasksettings.FileMetadataColumns
                        ' A non-empty DisplayValue wins over the raw Value. Whichever is chosen
                        ' goes through the same two Replace calls, in order, before it becomes the
                        ' cell text, so the replacement from the first call can itself be affected
                        ' by the second.
                        If String.IsNullOrEmpty(objFileMetadata.DisplayValue) Then
                            WriteProperty(objFileMetadata.ColumnName, objFileMetadata.Value.Replace(FormulaStrings.cjy(), FormulaStrings.cjz()).Replace(FormulaStrings.cka(), FormulaStrings.ckb()))
                        Else
                            WriteProperty(objFileMetadata.ColumnName, objFileMetadata.DisplayValue.Replace(FormulaStrings.cjy(), FormulaStrings.cjz()).Replace(FormulaStrings.cka(), FormulaStrings.ckb()))
                        End If
                    Next
                End If
                If objTasksettings.FolderMetadataColumns.Count > 0 Then
                    WriteProperty(FormulaStrings.ckc(), "")
                    ' Same rules as the file columns: DisplayValue is preferred, and the same two
                    ' replacements are applied in the same order.
                    For Each objFolderMetadata As FolderMetadata In objTasksettings.FolderMetadataColumns
                        If String.IsNullOrEmpty(objFolderMetadata.DisplayValue) Then
                            WriteProperty(objFolderMetadata.ColumnName, objFolderMetadata.Value.Replace(FormulaStrings.cjy(), FormulaStrings.cjz()).Replace(FormulaStrings.cka(), FormulaStrings.ckb()))
                        Else
                            WriteProperty(objFolderMetadata.ColumnName, objFolderMetadata.DisplayValue.Replace(FormulaStrings.cjy(), FormulaStrings.cjz()).Replace(FormulaStrings.cka(), FormulaStrings.ckb()))
                        End If
                    Next
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.ckd(), ex.Message)
            End Try

            EndPropertyTable()

            EndSection()
        End If
    End Sub

    ''' <summary>
    ''' The section appears only when the update items have a content table and the cfy filter
    ''' matches at least one row. The section body is three fixed lines, so the number of matches
    ''' only decides whether the section is shown. The title is written only when the settings
    ''' report the cha task type, and the Finally block closes the wrappers once the Try is entered.
    ''' </summary>
    Private Sub WriteRulesTable(ByVal objTasksettings As TaskSettings)
        If objTasksettings.GetUpdateItems().ContentTable IsNot Nothing Then
            Dim Rules() As DataRow = objTasksettings.GetUpdateItems().ContentTable.Select(FormulaStrings.cfy())
            If Rules.Length > 0 Then
                Try
                    StartSection()

                    If objTasksettings.GetTaskType() = FormulaStrings.cha() Then
                        WriteSectionTitle(FormulaStrings.cfh())
                    End If

                    StartPropertyTable()

                    _documentTextBuilder.AppendLine(FormulaStrings.cjq())
                    _documentTextBuilder.AppendLine(FormulaStrings.cju())
                    _documentTextBuilder.AppendLine(FormulaStrings.cjs())
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.cjv(), ex.Message)
                Finally
                    EndPropertyTable()

                    EndSection()

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same shape as WriteRulesTable, using the cfz filter, the cfj title and a different middle
    ''' line. The section appears only when at least one row matches.
    ''' </summary>
    Private Sub WriteFieldDetails(ByVal objTasksettings As TaskSettings)
        If objTasksettings.GetUpdateItems().ContentTable IsNot Nothing Then
            Dim Rules() As DataRow = objTasksettings.GetUpdateItems().ContentTable.Select(FormulaStrings.cfz())
            If Rules.Length > 0 Then
                Try
                    StartSection()

                    If objTasksettings.GetTaskType() = FormulaStrings.cha() Then
                        WriteSectionTitle(FormulaStrings.cfj())
                    End If

                    StartPropertyTable()

                    _documentTextBuilder.AppendLine(FormulaStrings.cjq())
                    _documentTextBuilder.AppendLine(FormulaStrings.cjr())
                    _documentTextBuilder.AppendLine(FormulaStrings.cjs())
                Catch ex As Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.cjt(), ex.Message)
                Finally
                    EndPropertyTable()

                    EndSection()

                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns a non-empty value only when the destination uses saved credentials; the stored user
    ''' context name is then wrapped in cjm and cjn. Every other credential type returns an empty
    ''' string. A failure while reading the settings is logged and also gives an empty string, so
    ''' the caller never receives a partial value.
    ''' </summary>
    Private Function GetTaskAccountName(ByVal objTasksettings As TaskSettings) As String
        Dim retrievedValue As String = String.Empty
        Try
            Dim destinationSiteCredentialType As SiteCredentialType = objTasksettings.DestinationSite.UserContextType

            If destinationSiteCredentialType = SiteCredentialType.UseSaved Then
                retrievedValue = retrievedValue & FormulaStrings.cjm() & objTasksettings.DestinationSite.UserContextName & FormulaStrings.cjn()
            End If
        Catch ex As Exception
            retrievedValue = String.Empty
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.cjo(), FormulaStrings.cjp(), ex.Message)
        End Try

        Return retrievedValue
    End Function

End Class
End Namespace
