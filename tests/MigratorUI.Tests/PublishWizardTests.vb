Imports System.IO
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model

' The publish wizard's run of its task (039 ActivityLogExport, App\ExportTasks, TaskWizards), behind the program's
' licence check as the migrator's start (Startup.Migrator.vb) is: the program data root is a folder of this test's own.
Public Class PublishWizardTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _folder)
        Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text).ErrorLogPath = Path.GetTempPath()
    End Sub

    ' The run page (ExportWizard.TaskRunView.RunTask) runs the saved task in-process: Initialize with the task's name and
    ' type, then the modal progress form runs it through 018's runner and closes itself with OK when the run is over.
    <Fact>
    Public Sub ProgressFormRunsTheSavedTaskAndClosesWithItsResult()
        Dim task As TaskSettings = TaskSettings.CreateInstance("PublishRun", "Default")
        Assert.True(task.Save(True, True, False))

        Using progressForm As New ActivityLogExport.ExportProgressForm(task)
            Assert.True(progressForm.Initialize(task.TaskName, task.TaskType))
            Assert.Equal(DialogResult.OK, progressForm.ShowDialog())

            Assert.Equal("PublishRun", progressForm._taskName)
            Assert.False(String.IsNullOrEmpty(progressForm._resultMessage))
            Assert.True(progressForm._endTime >= progressForm._startTime)
            ' The run found the saved task by its name and copied its settings into the run's activity log folder.
            Assert.True(File.Exists(Path.Combine(progressForm._persistenceFolder, "TaskRunUpdation", "XamlFile.xml")))
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
