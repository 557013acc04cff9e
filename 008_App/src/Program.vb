' Start of the two main windows of this part (their starts are missing): the launcher
' (App.Forms.MainForm) and, with the argument "tasks", the list-exporter task manager
' (App.TaskTree.MainForm), and with "run <task>" the task runner of the windows' Run command. Product information and the error log are set up first; each window's
' OnShown then runs its licence check.
Public Module Program

    Public Sub Main(ByVal args As String())
        Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath))
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ProductName = Pelvera.Windows.Application.Usage.Product.ShortName
        writer.ProductLongName = Pelvera.Windows.Application.Usage.Product.FullName
        writer.ProductVersion = Pelvera.Windows.Application.Usage.Product.Version
        writer.ErrorLogPath = AppPaths.GetAllUsersApplicationDataFolderPath()
        ' "run <task>": the task runner the windows' Run command starts (TaskRunCommand); the exit code is the result.
        If args.Length > 1 AndAlso String.Equals(args(0), TaskRunCommand.Verb, StringComparison.OrdinalIgnoreCase) Then
            Environment.ExitCode = CInt(TaskRunCommand.Run(args(1)))
            Return
        End If
        System.Windows.Forms.Application.EnableVisualStyles()
        If args.Length > 0 AndAlso String.Equals(args(0), "tasks", StringComparison.OrdinalIgnoreCase) Then
            ' The task manager registers itself under its name on the running application.
            Startup.Application.CurrentApplication = New Startup.Application()
            System.Windows.Forms.Application.Run(New TaskTree.MainForm())
        Else
            System.Windows.Forms.Application.Run(New Forms.MainForm())
        End If
    End Sub

End Module
