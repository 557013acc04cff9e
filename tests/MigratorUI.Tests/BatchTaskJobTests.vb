Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement

' Job 2 of the migrator UI (039), a batch task from a CSV batch file, from the start (starts/ListUpdater,
' Startup.Migrator.vb) behind its licence check: "migrate <task> BatchTask" → TaskWizardManager → LibraryTaskWizard,
' whose navigator for "BatchTask" is Wizards.Navigators.BatchTaskNavigator; its first page is Wizards.Views.BatchFileView.
' The program data root is a folder of this test's own.
Public Class BatchTaskJobTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", "batch-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _workingDirectory As String = Environment.CurrentDirectory

    Public Sub New()
        Directory.CreateDirectory(_folder)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _folder)
        ' Stored credential profiles (the CredentialManagement stand-in's file) stay in the test's folder too.
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Path.Combine(_folder, "credentials.xml"))
        ' The user's data folder (035 TaskManagerBase.CommonUserDataPath, under the local application data folder), where
        ' the batch file page sets the working directory back after its file dialog: one of this test's own, made as an
        ' installed program has it.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(_folder, "user"))
        Directory.CreateDirectory(Pelvera.XPlica.TaskManagerBase.CommonUserDataPath)
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    ''' <summary>
    ''' Answers the batch file page's file dialog (Mono's own dialog form, from a timer of its message loop): the file's
    ''' full path in its name box, then its Open button.
    ''' </summary>
    Private Shared Function FileDialogUser(ByVal dialog As OpenFileDialog, ByVal fileName As String) As Timer
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim dialogTimer As New Timer With {.Interval = 200}
        AddHandler dialogTimer.Tick, Sub()
                                         Dim nameBox As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox)
                                         If nameBox Is Nothing OrElse Not nameBox.Visible Then Return
                                         dialogTimer.Stop()
                                         nameBox.Text = fileName
                                         CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
                                     End Sub
        Return dialogTimer
    End Function

    ' The batch file page reads a CSV batch file (018's ExportItemsDataFile, as text: the SourcePath/DestinationPath
    ' header, the rows counted) and shows the count; Next walks the batch navigator's pages to the task page. Finish
    ' stops there on the schedule start's format (TaskSettingsBatchView.vb:1491, a placeholder of the string table): the
    ' test answers its message and begins past it with Finish's own save of the wizard's task (LibraryTaskWizard.vb:58),
    ' which is read back with its batch file.
    <Fact>
    Public Sub CsvBatchFileIsCountedAndTheTaskIsSavedWithIt()
        Dim batchFile As String = Path.Combine(_folder, "batch.csv")
        File.WriteAllLines(batchFile, {"SourcePath,DestinationPath",
                                       "http://src/sites/a/Docs,http://dst/sites/a/Docs",
                                       "http://src/sites/a/Tasks,http://dst/sites/a/Tasks",
                                       "http://src/sites/b/Docs,http://dst/sites/b/Docs"})
        Dim pages As New List(Of String)
        Dim status As String = Nothing
        Dim extracted, finishStopped, savedPastTheStop As Boolean
        Dim failure As Exception = Nothing
        Dim dialogTimer As Timer = Nothing
        ' Finish's message (its catch, LibraryTaskWizard.vb:64-66) is answered by this timer.
        Dim messages As New List(Of String)
        Dim messageTimer As New Timer With {.Interval = 300}
        AddHandler messageTimer.Tick, Sub()
                                          Dim box As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                          If box Is Nothing Then Return
                                          messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
                                          box.Controls.OfType(Of Button)().First().PerformClick()
                                      End Sub
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Dim wizard As Wizards.LibraryTaskWizard = Application.OpenForms.OfType(Of Wizards.LibraryTaskWizard)().Single()
                                   Try
                                       Dim panel As Control = wizard.Controls.Find("ContainerPanel", True)(0)
                                       Dim shownPage As Func(Of Control) = Function() panel.Controls.Cast(Of Control)().Single(Function(c) c.Visible)
                                       Dim page As Wizards.Views.BatchFileView = CType(shownPage(), Wizards.Views.BatchFileView)
                                       pages.Add(page.GetType().Name)
                                       ' Browse: the file dialog opens in the test's folder (else in the desktop folder,
                                       ' which may not exist here).
                                       page.BatchDescriptorFileSelectorDialog.InitialDirectory = _folder
                                       dialogTimer = FileDialogUser(page.BatchDescriptorFileSelectorDialog, batchFile)
                                       dialogTimer.Start()
                                       DirectCast(wizard.Controls.Find("cmdBrowse", True)(0), Button).PerformClick()
                                       status = wizard.Controls.Find("StatusLabel", True)(0).Text
                                       extracted = wizard.Controls.Find("cmdViewExtractedMetadata", True)(0).Enabled
                                       Dim nextButton As Button = DirectCast(wizard.Controls.Find("NextButton", True)(0), Button)
                                       While nextButton.Enabled AndAlso pages.Count < 10
                                           nextButton.PerformClick()
                                           pages.Add(shownPage().GetType().Name)
                                       End While
                                       wizard.Controls.Find("txtExportTaskName", True)(0).Text = "BatchJob2"
                                       wizard.Controls.Find("SourceProfileList", True)(0).Text = "TEST\source-admin"
                                       wizard.Controls.Find("SourcePasswordTextBox", True)(0).Text = "source-pw"
                                       wizard.Controls.Find("DestinationProfileList", True)(0).Text = "TEST\target-admin"
                                       wizard.Controls.Find("DestinationPasswordTextBox", True)(0).Text = "target-pw"
                                       messageTimer.Start()
                                       DirectCast(wizard.Controls.Find("FinishButton", True)(0), Button).PerformClick()
                                       messageTimer.Stop()
                                       finishStopped = wizard.DialogResult = DialogResult.None AndAlso messages.Count = 1
                                       savedPastTheStop = CType(wizard.Navigator, ITaskContext).TaskSettings.Save(True, True, False)
                                   Catch ex As Exception
                                       failure = ex
                                   Finally
                                       If wizard.DialogResult = DialogResult.None Then wizard.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        timer.Start()
        Try
            ListUpdater.Startup.Run({"migrate", "BatchJob2", "BatchTask"})
        Catch ex As ArgumentException
            ' Closing the wizard: Mono's ComboBox disposal measures its text with a disposed font (GDI+ InvalidParameter,
            ' ComboBox.Dispose → Control.ChangeParent → TextBoxTextRenderer.MeasureText), after the task was saved.
        End Try
        ' Messages the closed windows (the file dialog, the message box, the wizard) left in the queue are handled here,
        ' not by the next test's window.
        Dim settled As DateTime = DateTime.Now.AddMilliseconds(500)
        While DateTime.Now < settled
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        timer.Dispose()
        messageTimer.Dispose()
        If dialogTimer IsNot Nothing Then dialogTimer.Dispose()

        Assert.Null(failure)
        Assert.Equal({"BatchFileView", "WebPageSettingsView", "LookupFileView", "MappingView", "ConditionPageView", "TaskSettingsBatchView"}, pages)
        Assert.True(extracted)
        Assert.Matches("^3\D", status)
        Assert.True(finishStopped)
        Assert.True(savedPastTheStop)
        Dim saved As TaskSettings = TaskSettings.GetTaskLevelSetting("BatchJob2", "BatchTask")
        Assert.Equal("BatchJob2", saved.TaskName)
        Assert.Equal(batchFile, saved.BatchOptions.BatchFileName)
        Assert.Equal("TEST\source-admin", saved.SourceSite.UserContextName)
        Assert.Equal("TEST\target-admin", saved.DestinationSite.UserContextName)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        Environment.SetEnvironmentVariable("CREDENTIAL_STORE_PATH", Nothing)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Nothing)
        Environment.CurrentDirectory = _workingDirectory
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
