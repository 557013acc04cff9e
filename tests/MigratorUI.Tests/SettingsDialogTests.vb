Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.XPlica

' The classes open windows and share the program data folder: run them one after the other.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Job 6 of the migrator UI (039): the proxy and agent settings dialogs save what the task runner (018's TaskRunnerCore)
' reads back from the configuration folder. The program data root is a folder of this test's own.
Public Class SettingsDialogTests

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(Path.GetTempPath(), "MigratorUI.Tests"))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    Private Shared Function Find(Of TControl As Control)(ByVal owner As Form, ByVal name As String) As TControl
        Return DirectCast(owner.Controls.Find(name, True)(0), TControl)
    End Function

    <Fact>
    Public Sub ProxySettingsOkSavesTheManualProxyTheRunnerReads()
        Dim file As String = Path.Combine(TaskManagerBase.ConfigFolderPath, "HttpProxySettings.xml")
        If IO.File.Exists(file) Then IO.File.Delete(file)

        Using dialog As New MetadataViewer.ProxySettingsForm()
            dialog.Show()
            Find(Of RadioButton)(dialog, "ManualProxyRadioButton").Checked = True
            Find(Of TextBox)(dialog, "ProxyAddressTextBox").Text = "proxy.test.local"
            Find(Of TextBox)(dialog, "ProxyPortTextBox").Text = "3128"
            Find(Of TextBox)(dialog, "ProxyExceptionTextBox").Text = "intranet.local"
            Find(Of RadioButton)(dialog, "defaultCredentialRadioButton").Checked = True
            Find(Of Button)(dialog, "OK_Button").PerformClick()
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using

        Dim saved As HttpProxySettings = XmlSerializationManager(Of HttpProxySettings).Deserialize(file)
        Assert.Equal(ProxyKind.Manual, saved.Kind)
        Dim proxy As System.Net.WebProxy = saved.GetWebProxy()
        Assert.Equal(New Uri("http://proxy.test.local:3128"), proxy.Address)
        Assert.Contains("intranet.local", proxy.BypassList(0))
        Assert.True(proxy.UseDefaultCredentials)
    End Sub

    <Fact>
    Public Sub AgentSettingsSaveKeepsTheProxyAndShowsTheAgentsAgain()
        Dim file As String = AppHost.AccountSettingsStore.GetSettingsFolder() & ExportWizard.Strings2.GetProxySettingsFileName()
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Directory.CreateDirectory(AppHost.AccountSettingsStore.GetSettingsFolder())
        XmlSerializationManager(Of HttpProxySettings).Serialize(New HttpProxySettings With {.Kind = ProxyKind.Manual, .Address = "proxy.test.local", .Port = "3128"}, file)

        Using dialog As New MetadataViewer.SharePointSettingsForm()
            dialog.Show()
            Find(Of TextBox)(dialog, ExportWizard.Strings2.GetSourceServerTextBoxName()).Text = "source.test.local"
            Find(Of TextBox)(dialog, ExportWizard.Strings2.GetSourcePortTextBoxName()).Text = "8081"
            Find(Of TextBox)(dialog, ExportWizard.Strings2.GetTargetServerTextBoxName()).Text = "target.test.local"
            Find(Of TextBox)(dialog, ExportWizard.Strings2.GetTargetPortTextBoxName()).Text = "8082"
            Find(Of Button)(dialog, ExportWizard.Strings2.GetSaveButtonName()).PerformClick()
        End Using

        Dim saved As HttpProxySettings = XmlSerializationManager(Of HttpProxySettings).Deserialize(file)
        Assert.Equal("8082", saved.TargetAgentPort)
        Assert.Equal("proxy.test.local", saved.Address)
        Using dialog As New MetadataViewer.SharePointSettingsForm()
            dialog.Show()
            Assert.Equal("source.test.local", Find(Of TextBox)(dialog, ExportWizard.Strings2.GetSourceServerTextBoxName()).Text)
            Assert.Equal("8081", Find(Of TextBox)(dialog, ExportWizard.Strings2.GetSourcePortTextBoxName()).Text)
        End Using
    End Sub

    ' What the agent settings dialog saves is what the runner reads into the batch options it reaches 040's agent with
    ' (TaskRunnerCore.BeginExportProcess.cs:67-77, at the start of its run). No first-commit window opens the dialog: it is opened directly.
    <Fact>
    Public Sub AgentSettingsSaveIsWhatTheRunnerTakesIntoTheBatchOptions()
        ' Server names of this run alone: a file left by another run under either name can't pass.
        Dim run As String = Guid.NewGuid().ToString("N")
        Using dialog As New MetadataViewer.SharePointSettingsForm()
            dialog.Show()
            Find(Of TextBox)(dialog, ExportWizard.Strings2.GetSourceServerTextBoxName()).Text = "source-" & run
            Find(Of TextBox)(dialog, ExportWizard.Strings2.GetSourcePortTextBoxName()).Text = "9091"
            Find(Of TextBox)(dialog, ExportWizard.Strings2.GetTargetServerTextBoxName()).Text = "target-" & run
            Find(Of TextBox)(dialog, ExportWizard.Strings2.GetTargetPortTextBoxName()).Text = "9092"
            Find(Of Button)(dialog, ExportWizard.Strings2.GetSaveButtonName()).PerformClick()
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using

        ' The runner as 018's tests create it, with the task settings its run loads; its run step (internal) reads the file.
        Dim runner As New Exporting.ProcessManagement.TaskRunnerCore("", "", False, False, False, Nothing, Nothing, _
            Global.Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Default, _
            Global.Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Default, Nothing, Nothing)
        Dim task As Exporting.Model.TaskSettings = Exporting.Model.TaskSettings.CreateInstance("", "")
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        GetType(Exporting.ProcessManagement.TaskRunnerCore).GetField("_taskSettings", flags).SetValue(runner, task)
        Try
            GetType(Exporting.ProcessManagement.TaskRunnerCore).GetMethod("BeginExportProcess", flags).Invoke(runner, Nothing)
        Catch ex As Reflection.TargetInvocationException
            ' After the read the run counts the rows of the task's batch file, which this task has none of.
        End Try

        Assert.Equal("source-" & run, task.BatchOptions.SourceServerName)
        Assert.Equal("9091", task.BatchOptions.SourcePortAddress)
        Assert.Equal("target-" & run, task.BatchOptions.DestinationServerName)
        Assert.Equal("9092", task.BatchOptions.DestinationPortAddress)
    End Sub

End Class
