' The other dialogs of 008's two windows (App.Forms.MainForm, App.TaskTree.MainForm) that their commands open, behind
' the windows' licence checks (the window is built, not shown).
Public Class WindowDialogsTests

    Public Sub New()
        ' What the start (App.Program) sets up before the window.
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(GetType(App.Program).Assembly.Location))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = System.IO.Path.GetTempPath()
        App.Startup.Application.CurrentApplication = New App.Startup.Application()
    End Sub

    <Fact>
    Public Sub TaskHistoryOpensTheTaskHistoryWindow()
        Using window As New App.Forms.MainForm()
            TaskManagerDialogTests.ClickAndAnswer(Of App.Retention.TaskHistoryForm)(window.deleteButton,
                Sub(history) history.Close())
        End Using
    End Sub

    <Fact>
    Public Sub AboutOpensTheAboutDialogWithTheProductName()
        Dim title As String = Nothing
        Using window As New App.TaskTree.MainForm()
            TaskManagerDialogTests.ClickAndAnswer(Of App.Dialogs.LicenseInfoForm)(window.AboutMenuItem,
                Sub(about)
                    title = about.Text
                    about.Close()
                End Sub)
        End Using
        Assert.EndsWith(Pelvera.Windows.Application.Usage.Product.ShortName, title)
    End Sub

End Class
