Imports System.IO
Imports System.Net
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica
Imports My
Imports App.SiteActivity

Namespace Launcher
    Partial Friend Class AppHost

        Inherits Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

        Public Host As App.SiteActivity.ServiceHostController

        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Public Sub New()
            MyBase.New(Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            ' A second launch hands its command line to the running instance and exits, so only
            ' one process ever hosts the pipe service.
            Me.IsSingleInstance = True
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = False
            Me.ShutDownStyle =
           Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = My.Forms.ProgressForm
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            Environment.CurrentDirectory = Application.StartupPath
            AddHandler Application.ThreadException, AddressOf Me.OnThreadException
            Control.CheckForIllegalCrossThreadCalls = False

            Application.EnableVisualStyles()

            Dim strLocalApplicationDataPath As String = WebSsoOptionFileAccessLayer.GetLocalApplicationDataPath
            LoadProductBuildVersion()

            ' Any non-empty expiry message cancels startup. This runs before logging is set up, so
            ' an expired key leaves no log entry.
            If Not String.IsNullOrEmpty(WebSsoOptionFileAccessLayer.GetProductKeyExpiryMessage()) Then
                e.Cancel = True
                Exit Sub
            End If

            ' Logging must be configured before the proxy and host steps, because their catch
            ' blocks write through errorLogWriter.
            If Me.InitializeLogFiles() = False Then
                e.Cancel = True
                Exit Sub
            End If

            Try

                ' This applies process-wide. It is set before the proxy is read and the host
                ' starts, so every later HTTPS request uses it.
                ServicePointManager.ServerCertificateValidationCallback = AddressOf WebSsoOptionFileAccessLayer.ValidateRemoteCertificate

                Try
                    ' Without the settings file, the default proxy is kept and given the current
                    ' user's network credentials.
                    If Directory.Exists(WebSsoOptionFileAccessLayer.GetInstallationPath()) AndAlso _
                        File.Exists(WebSsoOptionFileAccessLayer.GetInstallationPath() & ResourceTable.Ύ()) Then
                        Dim objHttpProxySettings As HttpProxySettings = XmlSerializationManager(Of HttpProxySettings).Deserialize(WebSsoOptionFileAccessLayer.GetInstallationPath() & ResourceTable.Ύ())
                        Net.WebRequest.DefaultWebProxy =
                        CType(objHttpProxySettings.GetWebProxy(), Net.IWebProxy)
                    Else
                        System.Net.WebRequest.DefaultWebProxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
                    End If

                    ' If reading the proxy file throws, this is never reached and Host stays
                    ' Nothing. Shutdown allows for that.
                    Me.Host = New App.SiteActivity.ServiceHostController
                    Me.Host.Start()
                Catch ex As Exception
                    errorLogWriter.WriteToLog(ResourceTable.Ώ(), ResourceTable.ΐ(), ex.Message)
                    System.Net.WebRequest.DefaultWebProxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
                End Try
            Catch ex As Exception
                errorLogWriter.WriteToLog(ResourceTable.Ώ(), ResourceTable.Α(), ex.Message)
            End Try


        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Try
                Dim exException As Exception = e.Exception
                ' Failures while logging are swallowed, so reporting an unhandled exception cannot
                ' raise another.
                If GetErrorLogWriter() IsNot Nothing Then
                    GetErrorLogWriter().WriteToLog(ResourceTable.Έ(), ResourceTable.Ό(), exException)
                End If
            Catch exLog As Exception
            End Try
        End Sub

        Private Sub LoadProductBuildVersion()
            Dim objFileVersionInfo As FileVersionInfo = Nothing

            Try
                objFileVersionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
            Catch ex As Exception
                objFileVersionInfo = Nothing
            End Try

            ' When version info cannot be read, four empty strings are passed so the product
            ' fields are still set.
            If objFileVersionInfo IsNot Nothing Then
                Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(objFileVersionInfo)
            Else
                Pelvera.Windows.Application.Usage.Product.InitializeProductInfo("", "", "", "")
            End If

        End Sub

        ''' <summary>
        ''' This returns False instead of throwing on any exception, so the caller can cancel
        ''' startup.
        ''' </summary>
        Private Function InitializeLogFiles() As Boolean
            Dim blnIsSucceeded As Boolean = False
            Try

                errorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)

                errorLogWriter.ProductName = Pelvera.Windows.Application.Usage.Product.ShortName
                errorLogWriter.ProductLongName = Pelvera.Windows.Application.Usage.Product.FullName
                errorLogWriter.ProductVersion = Pelvera.Windows.Application.Usage.Product.Version

                errorLogWriter.GatewaySignalName = ResourceTable.Ί()
                errorLogWriter.EnableSignaling = True
                errorLogWriter.ErrorLogPath = WebSsoOptionFileAccessLayer.GetLogDirectory
                blnIsSucceeded = True
            Catch ex As Exception
                blnIsSucceeded = False
            End Try
            Return blnIsSucceeded
        End Function

        Private Sub OnThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
            Try
                Dim exException As Exception = e.Exception
                If GetErrorLogWriter() IsNot Nothing Then
                    GetErrorLogWriter().WriteToLog(ResourceTable.Έ(), ResourceTable.Ή(), exException)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub MyApplication_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown
            Try
                ' Host is stopped before MxKNos runs, so Stop's own log writes come first. Errors
                ' are ignored so that shutdown still completes.
                If Host IsNot Nothing Then
                    Host.Stop()
                    Host = Nothing
                End If

                ErrorLog.CloseErrorLogWriter(errorLogWriter)
            Catch ex As Exception

            End Try
        End Sub

    End Class
End Namespace
