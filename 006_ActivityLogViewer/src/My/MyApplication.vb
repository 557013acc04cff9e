Namespace My
    ' Start of the task manager window: product information and the error log, then the main window
    ' (whose OnShown runs the licence check).
    Partial Friend Class MyApplication

        ''' <summary>Column-mapping page that is open while the main window first gets the focus.</summary>
        Public Property ColumnMappingPage As Form

        Private Sub Application_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath))
            Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
            writer.ProductName = Pelvera.Windows.Application.Usage.Product.ShortName
            writer.ProductLongName = Pelvera.Windows.Application.Usage.Product.FullName
            writer.ProductVersion = Pelvera.Windows.Application.Usage.Product.Version
            writer.ErrorLogPath = Core.AppSession.GetAppDataFolder()
        End Sub

    End Class
End Namespace
