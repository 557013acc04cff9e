' Part of MainForm that writes a default template file, builds TaskInfo records from saved task
' and scheduler settings, checks licence expiry, draws the two quota gauges, and routes menu,
' button and grid events. Most menu handlers only pass a StringTable action key to RunAction, and
' the others open a modal dialog and dispose it when it closes. UpdateUsageDisplay calls
' UsageHelper.Load before reading any usage figure and formats the attachment size through
' FormatByteSize. OnFormLoad and OnRefreshClick both call it. The grid handlers share form state:
' OnGridMouseDown sets isBusy and OnDefaultAction reads it, SelectingRow suppresses row-change
' reloads, and currentIndex records the current row.
Imports System.IO
Imports System.Xml.Serialization

Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX.UIManagement.Common
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.Windows.Application.Schedule


Namespace Forms

    Partial Public Class MainForm
        Inherits Form
        Implements IFormHost, IFormState, IActivityLogController, ITaskHost, IMainFormView

#Region " Methods "


        ''' <summary>
        ''' Serializes a new TemplateManager to the template file under the application resources
        ''' path, after seeding it with fifteen metadata column and format pairs. Any failure along
        ''' the way is logged under the template source and not rethrown.
        ''' </summary>
        Private Sub ExportTemplates()
            Try
                Dim oTemplateMgr As New TemplateManager
                Dim oListFormat As KeyValuePair(Of String, String)
                ' Dictionary.Add throws on a repeated key, so if two MetadataColumn values were
                ' equal the export would stop at that line and fall into the Catch. The keys must
                ' stay distinct.
                Dim oPivotFormats As New Dictionary(Of String, String)
                oPivotFormats.Add(StringTable.MetadataColumn1(), StringTable.MetadataFormat1())
                oPivotFormats.Add(StringTable.MetadataColumn2(), StringTable.MetadataFormat2())
                oPivotFormats.Add(StringTable.MetadataColumn3(), StringTable.MetadataFormat3())
                oPivotFormats.Add(StringTable.MetadataColumn4(), StringTable.MetadataFormat4())
                oPivotFormats.Add(StringTable.MetadataColumn5(), StringTable.MetadataFormat5())
                oPivotFormats.Add(StringTable.MetadataColumn6(), StringTable.MetadataFormat6())
                oPivotFormats.Add(StringTable.MetadataColumn7(), StringTable.MetadataFormat7())
                oPivotFormats.Add(StringTable.MetadataColumn8(), StringTable.MetadataFormat8())
                oPivotFormats.Add(StringTable.MetadataColumn9(), StringTable.MetadataFormat9())
                oPivotFormats.Add(StringTable.MetadataColumn10(), StringTable.MetadataFormat10())
                oPivotFormats.Add(StringTable.MetadataColumn11(), StringTable.MetadataFormat11())
                oPivotFormats.Add(StringTable.MetadataColumn12(), StringTable.MetadataFormat12())
                oPivotFormats.Add(StringTable.MetadataColumn13(), StringTable.MetadataFormat13())
                oPivotFormats.Add(StringTable.MetadataColumn14(), StringTable.MetadataFormat14())
                oPivotFormats.Add(StringTable.MetadataColumn15(), StringTable.MetadataFormat15())

                ' Each pair becomes one MetadataFormats entry in the manager's
                ' MetadataTypeCustomization collection, with the key as columnType and the value
                ' as defaultFormat.
                For Each oListFormat In oPivotFormats
                    oTemplateMgr.MetadataTypeCustomization.Add(New MetadataFormats() With {.columnType = oListFormat.Key, .defaultFormat = oListFormat.Value})
                Next
                ' The templates folder is created when it is absent, and Directory.CreateDirectory
                ' also creates any missing parent folders. The file path below is built separately
                ' from this folder path.
                If Not Directory.Exists(AppEnvironment.ApplicationResourcesPath() & StringTable.TemplatesFolder()) Then
                    Directory.CreateDirectory(AppEnvironment.ApplicationResourcesPath() & StringTable.TemplatesFolder())
                End If
                Dim templateFileWriter = New System.Xml.Serialization.XmlSerializer(GetType(TemplateManager))
                ' A StreamWriter opened on a path replaces any existing file, so each export
                ' overwrites the previous template file. Using closes the stream even if Serialize
                ' throws.
                Using profileFile As New StreamWriter(AppEnvironment.ApplicationResourcesPath() & StringTable.TemplateFileName())
                    templateFileWriter.Serialize(profileFile, oTemplateMgr)
                    profileFile.Flush()
                End Using
            Catch exc As Exception
                ErrorLogHost.GetLogger().WriteToLog(StringTable.TemplateLogSource(), StringTable.CreateTemplatesMethod(), New Object() {StringTable.ErrorMessageLabel(), exc.Message})
            End Try


        End Sub

        ''' <summary>
        ''' Returns a TaskInfo for one task of a profile. It is filled from TaskSettings when they
        ''' load. When Load returns Nothing it is a placeholder with the profile name in the name
        ''' slot and empty strings elsewhere. It is Nothing when an exception reaches the outer
        ''' Catch, which logs it.
        ''' </summary>
        Private Function BuildTaskInfo(ByVal sProfileName As String, ByVal sTaskName As String) As TaskInfo

            Dim oTaskInfo As TaskInfo = Nothing
            Try
                Dim oTaskSettings As TaskSettings = TaskSettings.Load(sProfileName, sTaskName)
                If oTaskSettings IsNot Nothing Then
                    Dim sCategory As String = String.Empty
                    ' A Nothing category compares equal to String.Empty in Visual Basic, so it is
                    ' normalized to an empty string here.
                    If oTaskSettings.Category <> String.Empty Then
                        sCategory = oTaskSettings.Category
                    End If
                    Dim sDesc As String = oTaskSettings.Description

                    ' Trim is called directly on ListName, so a Nothing list name throws, is
                    ' logged by the outer Catch and makes the method return Nothing.
                    Dim sList As String = oTaskSettings.ListName.Trim()
                    Dim sLis As String = String.Empty
                    If sList <> String.Empty Then
                        sLis = sList
                    End If

                    ' The scheduler block is late-bound: the object is created from the ProgID
                    ' held in StringTable, and every member is reached by name through CallByName.
                    ' A missing member or an unregistered component therefore only shows up at run
                    ' time, where the inner Catch logs it and lets the TaskInfo still be built.
                    Dim oSceduleProp As New List(Of TaskProperty)
                    Dim onjPrgInstall As Object = Nothing
                    Dim oScheduleSettings As Object = Nothing
                    Try
                        onjPrgInstall = CreateObject(StringTable.SchedulerProgId())
                        CallByName(onjPrgInstall, StringTable.SchedulerModeProperty(), CallType.Let, StringTable.SchedulerModeValue())
                        ' "And" does not short-circuit, so IsTaskExists runs even when the
                        ' scheduler object is Nothing.
                        If Not onjPrgInstall Is Nothing And ScheduleTaskSettings.IsTaskExists(sProfileName, True) Then
                            oScheduleSettings = CallByName(onjPrgInstall, StringTable.GetSettingsMethod(), CallType.Get, sProfileName)
                            If Not oScheduleSettings Is Nothing Then
                                Dim oIntervalArgument As Object = Nothing
                                ' The interval result is indexed late-bound, and only its element
                                ' 0 is kept, as text under the repeat-interval key.
                                Dim oInterval As Object = CallByName(oScheduleSettings, StringTable.IntervalMethod(), CallType.Get, oIntervalArgument)
                                oSceduleProp.Add(New TaskProperty(StringTable.RepeatIntervalKey(), CStr(oInterval(0))))
                                oInterval = Nothing
                                oSceduleProp.Add(New TaskProperty(StringTable.TaskActiveKey(), ScheduleTaskSettings.GetEnabledText(oScheduleSettings)))
                                oSceduleProp.Add(New TaskProperty(StringTable.StartTimeKey(), ScheduleTaskSettings.GetStartTimeText(oScheduleSettings)))
                                ' The end time has its own Try, so a failure while reading it is
                                ' logged under the schedule source and the enabled and start-time
                                ' entries already added stay in place.
                                Try
                                    If Not CallByName(oScheduleSettings, StringTable.EndTimeProperty(), CallType.Get) Is Nothing Then
                                        oSceduleProp.Add(New TaskProperty(StringTable.EndTimeKey(), ScheduleTaskSettings.GetEndTimeText(oScheduleSettings)))
                                    End If
                                Catch excNoEndTime As Exception
                                    ErrorLogHost.GetLogger().WriteToLog(StringTable.ScheduleLogSource(), StringTable.GetTaskPropertiesMethod(), New Object() {StringTable.ErrorMessageLabel(), excNoEndTime.Message})
                                End Try
                                oScheduleSettings = Nothing
                            End If
                            onjPrgInstall = Nothing
                        End If
                    Catch ex As Exception
                        ErrorLogHost.GetLogger().WriteToLog(StringTable.ScheduleLogSource(), StringTable.GetTaskPropertiesMethod(), ex.Message)
                    Finally
                        oScheduleSettings = Nothing
                        onjPrgInstall = Nothing
                    End Try

                    Dim newFilePath As String = oTaskSettings.ExportPath
                    ' The export file path joins FilePath, the path separator, FilePattern and the
                    ' file extension, in that order.
                    newFilePath = oTaskSettings.FilePath & StringTable.PathSeparator() & oTaskSettings.FilePattern & StringTable.FileExtension()
                    oTaskInfo = New TaskInfo(oTaskSettings.TaskName, sDesc, sLis, oTaskSettings.ExportMode, oTaskSettings.Destination, newFilePath, oTaskSettings.RunStartTime, sCategory)
                    Return oTaskInfo
                End If

                ' Reached only when TaskSettings.Load returned Nothing.
                oTaskInfo = New TaskInfo(sProfileName, "", "", "", "", "", "", "")
                Return oTaskInfo
            Catch exc As Exception
                ErrorLogHost.GetLogger().WriteToLog(StringTable.AppName(), StringTable.BuildTaskInfoMethod(), exc.Message)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Skipped for corporate-evaluation and no-evaluation installs. For every other evaluation
        ''' type, a fresh AppEnvironment is asked whether the licence has expired; if it has, the
        ''' section-nine action runs and the form is repainted.
        ''' </summary>
        Private Sub CheckActivation()
            If (ProductInfo.EvaluationType = EvalTypeEnum.CorporateEval Or ProductInfo.EvaluationType = EvalTypeEnum.NoEval) Then
                Return
            End If

            Dim oEnvironment As AppEnvironment = Nothing
            Try
                oEnvironment = New AppEnvironment()
                If oEnvironment.IsLicenseExpired() Then
                    RunAction(StringTable.SectionNineAction(), "")
                    Me.Refresh()
                End If
            Catch exc As Exception
                ErrorLogHost.GetLogger().WriteToLog(StringTable.AppName(), StringTable.CheckActivationMethod(), exc.Message)
            Finally
                If (oEnvironment IsNot Nothing) Then
                    oEnvironment.GetNotificationWindow().Dispose()
                    oEnvironment = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Fills two gauges and their labels, with the branch chosen by ProductInfo.LicenseType.
        ''' pgwworkbooks shows attachment bytes against the quota in MB. pgWAQuota shows
        ''' licenseStorage against the attachment quota; licenseStorage starts as QuotaByWorkbook
        ''' and becomes the day count since installation once the licence has expired.
        ''' </summary>
        Private Sub UpdateUsageDisplay()

            ' UsageHelper is loaded before any of its values below are read.
            UsageHelper.Load()

            Dim licenseStorage As Integer
            Dim licenseAttachments As Double
            Dim attachmentMS As String

            Dim usageQuotaMB As Double = LicenseValidator.QuotaUsage()

            Dim stringQuotaMB As String = String.Empty
            ' Quotas of 1024 MB or more are shown in GB rounded to one decimal, so 1536 becomes
            ' 1.5 and 2048 becomes 2 with the GB suffix. Smaller quotas keep their MB value
            ' unrounded with the MB suffix.
            If usageQuotaMB >= 1024 Then
                stringQuotaMB = Math.Round((usageQuotaMB / 1024), 1) & StringTable.GBSuffix()
            Else
                stringQuotaMB = usageQuotaMB & StringTable.MBSuffix()
            End If


            Dim totalAttachments As Double = 0.0

            licenseStorage = CInt(ProductInfo.QuotaByWorkbook)

            licenseAttachments = CDbl(ProductInfo.QuotaByAttachment)
            ' An empty or missing attachment size leaves the total at zero. A non-numeric one
            ' makes Double.Parse throw out of this method.
            If Not String.IsNullOrEmpty(UsageHelper.GetAttachmentSize()) Then
                totalAttachments = Double.Parse(UsageHelper.GetAttachmentSize())
            End If

            ' The deleted size is subtracted before formatting. For example, a total of 5368709120
            ' minus a deleted size of 1073741824 leaves 4294967296, which FormatByteSize shows as
            ' 4 with the GB unit.
            totalAttachments -= UsageHelper.GetDeletedDataSize()
            attachmentMS = FormatByteSize(CStr(totalAttachments))


            lblStorage.Text = StringTable.StorageSpaceText()
            lblAttachments.Text = StringTable.StorageSpaceText()

            Dim evalType As String = ProductInfo.LicenseType
            If evalType = StringTable.LicenseTypeRelease() Then

                If ProductInfo.LicenseExpired Then
                    ' Once expired, licenseStorage is the number of days since installation plus
                    ' one, so an install today gives 1 and one from ten days ago gives 11. This
                    ' branch parses the date with the current culture.
                    Dim oDateDiff As TimeSpan = DateTime.Today.Date.Subtract(DateTime.Parse(UsageHelper.InstalledDate()))
                    licenseStorage = oDateDiff.Days + 1
                End If

                ' A quota of -1 is handled as a special value: the gauge is set to 5 of 100 and
                ' the label keeps the plain storage text.
                If usageQuotaMB = -1 Then
                    pgwworkbooks.Maximum = 100
                    pgwworkbooks.Value = 5
                    lblStorage.Text = StringTable.StorageSpaceText()
                Else
                    pgwworkbooks.Maximum = usageQuotaMB
                    ' totalAttachments is in bytes, and dividing by 1048576 (1024^2) gives
                    ' MB to match the quota, so 3221225472 becomes 3072.
                    pgwworkbooks.Value = totalAttachments / 1048576
                    lblStorage.Text = StringTable.UsageQuotaPrefix() & attachmentMS & StringTable.SpaceBeforeSlash() & stringQuotaMB & StringTable.SpaceAfterSlash()
                End If
                ' pgWAQuota shows licenseStorage minus one out of the attachment quota. Before
                ' expiry, that value comes from QuotaByWorkbook.
                pgWAQuota.Maximum = licenseAttachments
                pgWAQuota.Value = licenseStorage - 1

                lblAttachments.Text = StringTable.LicenseQuotaPrefix() & licenseStorage & StringTable.SpaceBeforeSlash() & licenseAttachments & StringTable.SpaceAfterSlash()

            ElseIf evalType = StringTable.LicenseTypeTrial() OrElse evalType = StringTable.LicenseTypeCorporate() Then
                If ProductInfo.LicenseExpired Then

                    ' ProductInfo.InstallDate is used when it is set, and the date from
                    ' UsageHelper otherwise. Both are parsed with the invariant culture, unlike in
                    ' the release branch.
                    If (Not String.IsNullOrEmpty(ProductInfo.InstallDate)) Then
                        Dim oDateDiff As TimeSpan = DateTime.Today.Date.Subtract(DateTime.Parse(ProductInfo.InstallDate, System.Globalization.CultureInfo.InvariantCulture))
                        licenseStorage = oDateDiff.Days + 1
                    Else
                        Dim evalDateDiff As TimeSpan = DateTime.Today.Date.Subtract(DateTime.Parse(UsageHelper.InstalledDate(), System.Globalization.CultureInfo.InvariantCulture))
                        licenseStorage = evalDateDiff.Days + 1
                    End If
                End If
                If usageQuotaMB = -1 Then
                    pgwworkbooks.Maximum = 100
                    pgwworkbooks.Value = 5

                    lblStorage.Text = StringTable.StorageSpaceText()
                Else
                    pgwworkbooks.Maximum = usageQuotaMB
                    pgwworkbooks.Value = totalAttachments / 1048576
                    lblStorage.Text = StringTable.UsageQuotaPrefix() & attachmentMS & StringTable.SpaceBeforeSlash() & stringQuotaMB & StringTable.SpaceAfterSlash()
                End If
                pgWAQuota.Maximum = licenseAttachments
                pgWAQuota.Value = licenseStorage - 1
                lblAttachments.Text = StringTable.LicenseQuotaPrefix() & licenseStorage & StringTable.SpaceBeforeSlash() & licenseAttachments & StringTable.SpaceAfterSlash()
            ElseIf evalType = StringTable.LicenseTypeUnlimited() OrElse evalType = StringTable.LicenseTypeSite() Then
                pgwworkbooks.Value = 5
                pgWAQuota.Value = 5
                pgwworkbooks.Maximum = 100
                pgWAQuota.Maximum = 100
                lblStorage.Text = StringTable.StorageSpaceText()
                lblAttachments.Text = StringTable.StorageSpaceText()
            Else
                pgwworkbooks.Value = pgwworkbooks.Maximum
                pgWAQuota.Value = pgWAQuota.Maximum
                lblStorage.Text = StringTable.QuotaExceededText()
                lblAttachments.Text = StringTable.QuotaExceededText()
            End If

            ' A gauge at or over its maximum is drawn red with a percent symbol and a bold 8-point
            ' font. Otherwise the symbol is turned off and the colour reset, but a font set on an
            ' earlier full pass is left as it is.
            If pgwworkbooks.Value >= pgwworkbooks.Maximum Then
                pgwworkbooks.ForeColor = Color.Red
                pgwworkbooks.PercentSymbol = True
                pgwworkbooks.Font = New Font(StringTable.QuotaFontName(), 8, FontStyle.Bold)
            Else
                pgwworkbooks.PercentSymbol = False
                pgwworkbooks.ForeColor = Color.DodgerBlue
            End If


            If pgWAQuota.Value >= pgWAQuota.Maximum Then
                pgWAQuota.ForeColor = Color.Red
                pgWAQuota.PercentSymbol = True
                pgWAQuota.Font = New Font(StringTable.QuotaFontName(), 8, FontStyle.Bold)
            Else
                pgWAQuota.PercentSymbol = False
                pgWAQuota.ForeColor = Color.RoyalBlue
            End If
        End Sub

        ''' <summary>
        ''' Turns a byte count given as text into one-decimal binary units. For example, 1572864
        ''' gives 1.5 with the MB unit and 1023 stays in bytes. Text that does not parse gives 0
        ''' with an empty unit, because myMetric and convertValue keep their initial values.
        ''' </summary>
        Private Shared Function FormatByteSize(ByVal myStorageSpace As String) As String
            Dim myMetric As Double = 0.0
            Dim sizeText As String = String.Empty
            Dim convertValue As String = String.Empty
            If (Double.TryParse(myStorageSpace, myMetric)) Then

                ' The thresholds are powers of 1024 checked from the largest down, so each value
                ' takes the largest unit it reaches. Negative values fall through to bytes.
                If (myMetric >= 1099511627776) Then
                    myMetric = myMetric / 1099511627776
                    convertValue = StringTable.ByteSizeTB()
                ElseIf (myMetric >= 1073741824) Then
                    myMetric = myMetric / 1073741824
                    convertValue = StringTable.ByteSizeGB()
                ElseIf (myMetric >= 1048576) Then
                    myMetric = myMetric / 1048576
                    convertValue = StringTable.ByteSizeMB()
                ElseIf (myMetric >= 1024) Then
                    myMetric = myMetric / 1024
                    convertValue = StringTable.ByteSizeKB()
                Else
                    convertValue = StringTable.ByteSizeBytes()
                End If
            End If
            sizeText = [String].Concat(Math.Round(myMetric, 1).ToString(), StringTable.ByteSizeSeparator(), convertValue)
            Return sizeText

        End Function


#End Region

#Region " Toolstrip Menu Clicks "

        ''' <summary>
        ''' Each section handler passes a StringTable action key to RunAction. Only the section-five
        ''' and support handlers also pass an argument; the rest pass an empty string.
        ''' </summary>
        Private Sub OnSectionOneClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionOneAction(), "")
        End Sub

        Private Sub OnSectionTwoClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionTwoAction(), "")
        End Sub

        Private Sub OnSectionThreeClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionThreeAction(), "")
        End Sub

        Private Sub OnSectionFourClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionFourAction(), "")
        End Sub

        Private Sub OnSectionFiveClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionFiveAction(), StringTable.SectionFiveArgument())
        End Sub

        Private Sub OnSectionSixClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionSixAction(), "")
        End Sub

        Private Sub OnSectionSevenClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionSevenAction(), "")
        End Sub

        Private Sub OnSectionEightClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionEightAction(), "")
        End Sub

        Private Sub OnSectionNineClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionNineAction(), "")
        End Sub

        Private Sub OnSectionTenClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionTenAction(), "")
        End Sub

        ''' <summary>
        ''' Each dialog is shown modally over this form and disposed by Using when it closes.
        ''' </summary>
        Private Sub OpenBlankDialog(ByVal sender As Object, ByVal e As EventArgs)
            Using oAbout As AboutDialog = New AboutDialog(String.Empty)
                oAbout.ShowDialog(Me)
            End Using
        End Sub

        Private Sub OpenSecondDialog(ByVal sender As Object, ByVal e As EventArgs)
            Using spai As ProductInfoDialog = New ProductInfoDialog()
                spai.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>
        ''' The default dialog is replaced by one built from the saved proxy settings when the
        ''' settings file exists and reads back as non-Nothing. The default instance is disposed
        ''' before the replacement is created.
        ''' </summary>
        Private Sub OpenProxySettings(ByVal sender As Object, ByVal e As EventArgs)

            Dim proxyDialog As ProxySettingsDialog = New ProxySettingsDialog()

            If (File.Exists(AppEnvironment.ApplicationResourcesPath() & StringTable.ProxySettingsFileName())) Then
                Dim proxySettings As HttpProxySettings = New HttpProxySettings()
                proxySettings = XmlFileReader(Of HttpProxySettings).Read(AppEnvironment.ApplicationResourcesPath() & StringTable.ProxySettingsFileName())
                If Not proxySettings Is Nothing Then
                    proxyDialog.Dispose()
                    proxyDialog = New ProxySettingsDialog(proxySettings)
                End If
            End If

            ' This dialog is not held in a Using block, so it is disposed explicitly after the
            ' modal call returns.
            proxyDialog.ShowDialog(Me)
            proxyDialog.Dispose()

        End Sub

        Private Sub OpenOptionsDialog(ByVal sender As Object, ByVal e As EventArgs)
            Using oOptions As OptionsDialog = New OptionsDialog()
                oOptions.ShowDialog(Me)
            End Using
        End Sub

        Private Sub OpenReportDialog(ByVal sender As Object, ByVal e As EventArgs)
            Using oReport As ReportDialog = New ReportDialog()
                oReport.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>
        ''' This one handler serves the delete, move-up and preview buttons, and each of them opens
        ''' the history dialog.
        ''' </summary>
        Private Sub OpenHistoryDialog(ByVal sender As Object, ByVal e As EventArgs) Handles deleteButton.Click, moveUpButton.Click, previewButton.Click
            Using oHistory As HistoryDialog = New HistoryDialog()
                oHistory.ShowDialog(Me)
            End Using
        End Sub

        Private Sub OnSectionEleven(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionElevenAction(), "")
        End Sub

        Private Sub OnSectionTwelve(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SectionTwelveAction(), "")
        End Sub

        Private Sub OnSupportClick(ByVal sender As Object, ByVal e As EventArgs)
            RunAction(StringTable.SupportAction(), StringTable.SupportArgument())
        End Sub


        ''' <summary>
        ''' The help file is looked for beside the executable, and the status text is cleared first.
        ''' A missing file produces a warning box titled with the assembly name.
        ''' </summary>
        Private Sub ShowHelpFile(ByVal sender As Object, ByVal e As EventArgs)
            Dim strHelpFile As String = System.Windows.Forms.Application.StartupPath & StringTable.HelpFileName()
            OnProcessStatusUpdate("")
            If (File.Exists(strHelpFile)) Then
                Help.ShowHelp(Me, strHelpFile)
            Else
                MessageBox.Show(StringTable.HelpFileMissingMessage(), ProductInfo.AssemblyName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Sub

        ''' <summary>
        ''' oldInstallLocation is read before the banner is applied and the form is refreshed. The
        ''' task list is reloaded only when a second read of the installation folder differs from
        ''' it, compared without regard to case.
        ''' </summary>
        Private Sub OnFormLoad(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

            Dim oldInstallLocation As String = AppEnvironment.GetInstallationFolder()
            FormStyler.ApplyBanner(Me, My.Resources.AboutLogo, False)
            Me.Refresh()

            ' Or evaluates both sides, and either an expired licence or the no-evaluation type
            ' counts as expired.
            Dim isEvalPeriodExpired As Boolean = ProductInfo.LicenseExpired Or ProductInfo.EvaluationType = EvalTypeEnum.NoEval

            ' A blank or missing licence type also ends the application. Application.Exit returns
            ' to this method, so the title, the task list check and the usage display below still
            ' run before the message loop stops.
            If (isEvalPeriodExpired Or (ProductInfo.LicenseType Is Nothing OrElse ProductInfo.LicenseType.Trim() = "")) Then
                OnProcessStatusUpdate(StringTable.ExitingMessage())
                System.Windows.Forms.Application.Exit()
            End If
            Me.Text = ProductInfo.GenerateStatusBarText()

            If String.Equals(oldInstallLocation, AppEnvironment.GetInstallationFolder(), StringComparison.InvariantCultureIgnoreCase) = False Then
                LoadTaskList()
            End If
            UpdateUsageDisplay()

        End Sub

        ''' <summary>
        ''' Usage is refreshed before the task list is reloaded.
        ''' </summary>
        Private Sub OnRefreshClick(ByVal sender As Object, ByVal e As EventArgs) Handles refreshButton.Click
            UpdateUsageDisplay()
            LoadTaskList()
        End Sub

        ''' <summary>
        ''' Close is requested first. The application exits only if knownRows is empty afterwards;
        ''' otherwise the status returns to the ready message and the process keeps running.
        ''' </summary>
        Private Sub OnExitClick(ByVal sender As Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem1.Click
            OnProcessStatusUpdate(StringTable.ExitingMessage())
            Me.Close()
            If (knownRows.Count = 0) Then
                System.Windows.Forms.Application.Exit()
            Else
                OnProcessStatusUpdate(StringTable.ReadyMessage())
            End If
        End Sub

        ''' <summary>
        ''' While SelectingRow is set, row changes are ignored, so code that moves the selection
        ''' does not trigger a reload. Otherwise the row index is stored in currentIndex before
        ''' LoadSelectedRowDetails runs.
        ''' </summary>
        Private Sub OnGridRowChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim currentDataGridViewRow As DataGridViewRow = Nothing
            Try
                If Not SelectingRow Then
                    currentDataGridViewRow = gridView.CurrentRow
                    If (currentDataGridViewRow IsNot Nothing) Then
                        currentIndex = currentDataGridViewRow.Index
                        LoadSelectedRowDetails()
                    End If
                End If

            Catch exc As Exception
                ErrorLogHost.GetLogger().WriteToLog(StringTable.AppName(), StringTable.GridRowChangedMethod(), exc.Message)
            Finally
                ' SetDefaultButton runs on every path, including ignored changes and logged
                ' failures.
                SetDefaultButton()
            End Try

        End Sub

        ''' <summary>
        ''' The section-seven action runs only when the last grid mouse-down was a left click and
        ''' the cancel button is enabled.
        ''' </summary>
        Private Sub OnDefaultAction(ByVal sender As Object, ByVal e As EventArgs)
            If isBusy And cancelButton.Enabled Then
                RunAction(StringTable.SectionSevenAction(), "")
            End If
        End Sub

        Private Sub OnGridKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            ' Only a bare Enter, with no Alt, Control or Shift, triggers the action. Marking the
            ' key handled keeps the grid from acting on the same key.
            If (e.KeyCode = Keys.Return And Not e.Alt And Not e.Control And Not e.Shift And cancelButton.Enabled) Then
                RunAction(StringTable.SectionSevenAction(), "")
                e.Handled = True
            End If
        End Sub

        Private Sub OnGridMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' Any button other than the left one resets isBusy to False, so a right click cancels
            ' a pending default action.
            isBusy = e.Button = System.Windows.Forms.MouseButtons.Left
        End Sub

        ''' <summary>
        ''' When a row is expanding, or has one item or none, its items are cleared and the
        ''' delete-task context menu is shown. ActiveWatcher shows it while expanding and
        ''' SecondaryWatcher otherwise. The cursor is reset to the default on every path.
        ''' </summary>
        Private Sub OnItemDrop(ByVal sender As Object, ByVal e As ItemDropEventArgs)


            If (expandingRow Or e.Row.Items.Count <= 1) Then
                e.Row.Items.Clear()

                If expandingRow Then
                    ActiveWatcher.ShowContextMenu(Me, StringTable.DeleteTaskAction(), e.Row)
                Else
                    SecondaryWatcher.ShowContextMenu(Me, StringTable.DeleteTaskAction(), e.Row)
                End If

            End If
            System.Windows.Forms.Cursor.Current = Cursors.Default

        End Sub

        ''' <summary>
        ''' Builds a context menu on a right click, but only while the colour combo's selected
        ''' option carries the task-properties action name.
        ''' </summary>
        Private Sub OnGridContextMenu(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                Dim selectedOption As ColorOption = CType(ColorComboBox.SelectedItem, ColorOption)
                If selectedOption.ActionName = StringTable.TaskPropertiesAction() Then
                    ' HitTest returns -1 for points outside any row, so right clicks on headers or
                    ' empty space do nothing.
                    Dim selectedRowIndex As Integer = ActivityGrid.HitTest(e.X, e.Y).RowIndex
                    If selectedRowIndex <> -1 Then
                        ' Right-clicking an unselected row replaces the selection with that row
                        ' alone. Right-clicking a row that is already selected keeps a multi-row
                        ' selection intact.
                        If Not ActivityGrid.GridRows(selectedRowIndex).Selected Then
                            ActivityGrid.ClearSelection()
                            ActivityGrid.GridRows(selectedRowIndex).Selected = True
                        End If

                        If ActivityGrid.SelectedRows.Count > 0 Then
                            ' The status cell holds a Bitmap whose Tag carries the active flag,
                            ' and the last entry of SelectedRows is the one checked. A Tag of
                            ' Nothing converts to False, so no menu is shown.
                            Dim isActive As Boolean = CBool(CType(ActivityGrid.SelectedRows(ActivityGrid.SelectedRows.Count - 1).Cells(StringTable.StatusColumnName()).Value, System.Drawing.Bitmap).Tag)
                            If (isActive) Then
                                Dim rowMenu As New ContextMenuStrip()
                                Dim itemName As String
                                ' Adds one menu item per grid row, named from the Name column and
                                ' showing the row's image unscaled. Every item is wired to
                                ' OnMenuItemClick.
                                For Each row As ColorRow In ActivityGrid.Items
                                    Dim itemIcon As Image = row.GetImage()

                                    itemName = CStr(row.Cells(StringTable.NameColumnName()).Value)

                                    Dim menuItem As ToolStripMenuItem = New ToolStripMenuItem(itemName, itemIcon, AddressOf OnMenuItemClick)
                                    menuItem.ImageScaling = ToolStripItemImageScaling.None
                                    rowMenu.Items.Add(menuItem)
                                Next

                                ' Any menu left on the row from an earlier right click is disposed
                                ' before the new one is attached, so repeated clicks do not pile
                                ' up menus.
                                If ActivityGrid.SelectedRows(ActivityGrid.SelectedRows.Count - 1).ContextMenuStrip IsNot Nothing Then
                                    ActivityGrid.SelectedRows(ActivityGrid.SelectedRows.Count - 1).ContextMenuStrip.Dispose()
                                End If
                                ActivityGrid.SelectedRows(ActivityGrid.SelectedRows.Count - 1).ContextMenuStrip = rowMenu
                                rowMenu.Show(System.Windows.Forms.Cursor.Position)

                            End If
                        End If

                    End If
                End If

            End If
        End Sub

#End Region

    End Class
End Namespace
