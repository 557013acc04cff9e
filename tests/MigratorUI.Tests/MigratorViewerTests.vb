Imports Pelvera.XPlica.Exporting.Model

' The migrator UI's viewer-side screens (jobs 3-6) that the publish wizard opens: its task name, schedule and
' accounts page (job 6).
Public Class MigratorViewerTests

    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    ' Job 6: the schedule page shows a scheduled task's run account; switching it to "run now" saves the task without its
    ' schedule and hands the choice on to the task manager (as the migrator's own schedule page does).
    <Fact>
    Public Sub SchedulePageShowsTheScheduleAndSavesARunNowChoice()
        Dim settings As New TaskSettings()
        settings.TaskName = "t39r-schedule"
        settings.ScheduleSettings.EnableSchedule = True
        settings.ScheduleSettings.UserName = "DOMAIN\scheduler"
        Try
            Using page As New ExportWizard.AuthenticationSchedulePage("Schedule", settings)
                page.Navigator = New ExportWizardTests.ExportTaskHost(settings)
                page.Load()
                Assert.True(page.ScheduledRunRadio.Checked)
                Assert.Equal("DOMAIN\scheduler", page.ScheduleUserNameTextBox.Text)
                Assert.True(page.TaskNameTextBox.ReadOnly)

                page.ManualRunRadio.Checked = True
                page.Save()
            End Using

            Assert.False(settings.ScheduleSettings.EnableSchedule)
            Assert.Equal("t39r-schedule", settings.TaskName)
            Assert.True(Pelvera.XPlica.TaskManagerBase.RunTaskNow)
        Finally
            Pelvera.XPlica.TaskManagerBase.RunTaskNow = False
        End Try
    End Sub

End Class
