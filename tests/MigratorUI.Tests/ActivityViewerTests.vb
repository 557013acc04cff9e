Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.XPlica.UIManagement

' Job 3 of the migrator UI (039): the activity log dialog shows a task's run (its controller) and one tab per activity
' page of the migrator's viewer. The run is locked, so the pages are initialized and not read: their logs are Access
' databases (OLE DB), which Mono lacks.
Public Class ActivityViewerTests

    Public Sub New()
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    <Fact>
    Public Sub ActivatedDialogShowsTheRunAndATabPerActivityPage()
        Dim controller As New TaskValidationActivityController("Lists", "Default", "2026-01-01 10:00", "2026-01-01 10:05", "00:05:00", "done", IO.Path.GetTempPath())
        controller.Unlock = False
        Dim viewer As New TaskActivityViewer("Lists", "Default")
        Using dialog As New Pelvera.XPlica.UIManagement.Dialogs.ActivityLogViewerDialog(controller, viewer)
            dialog.Show()
            ' The display has no window manager, so the window is never activated: raise it as activation does.
            GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, New Object() {EventArgs.Empty})

            Assert.Equal("Lists", dialog.Controls.Find("txtTaskName", True)(0).Text)
            Assert.Equal("00:05:00", dialog.Controls.Find("txtElapsedTime", True)(0).Text)
            Dim tabs As TabControl = DirectCast(dialog.Controls.Find("TaskActivityPageContainer", True)(0), TabControl)
            Assert.NotEmpty(tabs.TabPages)
            Assert.All(tabs.TabPages.Cast(Of TabPage)(), Sub(tab) Assert.IsAssignableFrom(Of Pelvera.XPlica.Controls.IActivityPageView)(tab.Controls(0)))
            Assert.False(tabs.Enabled)
        End Using
    End Sub

End Class
