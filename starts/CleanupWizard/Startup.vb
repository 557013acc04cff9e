' The uninstall-cleanup wizard's start, written: the uninstaller that hosts part 009's pages is not in the first
' commit. It hands on what that host would, the product whose files are cleaned up:
'     CleanupWizard.exe <product folder>
' and shows 009's options page, then its progress page, in CleanupWizardForm.
Imports Pelvera.Windows.Application.Logging

Module Startup

    <STAThread()> Public Sub Main(ByVal arguments() As String)
        Application.EnableVisualStyles()
        ' The progress page reports from its worker thread.
        Control.CheckForIllegalCrossThreadCalls = False
        If arguments.Length = 0 OrElse String.IsNullOrEmpty(arguments(0)) Then
            MessageBox.Show("CleanupWizard.exe <product folder>", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The folders below Pelvera\<product folder> that the cleanup removes (009's Utilities.ApplicationPaths).
        Licensing.ProductInfo.ProductFolder = arguments(0)
        Dim log As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        log.ProductName = arguments(0)
        log.ErrorLogPath = IO.Path.GetTempPath()
        Application.Run(New CleanupWizardForm())
    End Sub

End Module
