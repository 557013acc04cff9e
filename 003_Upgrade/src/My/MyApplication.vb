' Starts the application and reports its errors. The startup handler sets the working folder and
' UI options, fills in product info through InitProd, then cancels startup if the license check
' returns a message or InitLogWriter fails. InitProd comes first because the license message and
' the log writer both read the product names it sets. IsAlreadyRunning looks for other instances
' by process name, and the exception handlers show each error and log it when an active log writer
' exists.
Imports Pelvera
Imports Upgrade.StringTable

Namespace My
    Partial Friend Class MyApplication

        Private m_logWriter As Pelvera.Windows.Application.Logging.IErrorLogWriter

        Friend _isStarted As Boolean = False

        Private Sub Application_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
        End Sub

        Private Sub Application_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            ' Relative file paths used later in the session resolve against the user's desktop
            ' folder.
            Environment.CurrentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

            System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
            System.Windows.Forms.Application.EnableVisualStyles()

            InitProd()

            Dim userName As String = DocKIT.Manager.GetCurrentUserNameOfInteractiveUser()
            Dim serverName As String = DocKIT.Manager.GetCatalogServerName

            ' A non-empty string from the license check is the error text to show, while an empty
            ' or Nothing result lets startup continue. Setting e.Cancel ends the application
            ' before the main form opens.
            If Not String.IsNullOrEmpty(DocKIT.Manager.CheckLicenseFileForRunTime()) Then
                MessageBox.Show(Pelvera.Windows.Application.Usage.Product.ShortName & Н() + DocKIT.Manager.CheckLicenseFileForRunTime(), Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                e.Cancel = True
                Return
            End If

            If Not InitLogWriter() Then
                e.Cancel = True
                Return
            End If

        End Sub

#Region "InitLogWriter"
        ''' <summary>
        ''' Fills the shared product info from the running executable's version resource. If that
        ''' read throws, the info is built from the fixed StringTable values З(), Л() and М()
        ''' instead, so product names are set before InitLogWriter or the license message read them.
        ''' </summary>
        Private Sub InitProd()

            Dim versionInfo As System.Diagnostics.FileVersionInfo = Nothing

            Try
                versionInfo = DirectCast(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.ExecutablePath), System.Diagnostics.FileVersionInfo)
            Catch e As Exception
                versionInfo = Nothing
            End Try

            If versionInfo IsNot Nothing Then
                Pelvera.Windows.Application.Usage.Product.InitializeProductInfo(versionInfo)
            Else
                Pelvera.Windows.Application.Usage.Product.InitializeProductInfo( _
                        З(), _
                        З(), _
                        Л(), _
                        М())
            End If

        End Sub

        ''' <summary>
        ''' Creates a text-format error log writer, copies the product short name, long name and
        ''' version into it, enables signaling under the name К(), and points it at the manager's
        ''' error log path. Any exception along the way is shown in a message box and makes the
        ''' result False, which the startup handler turns into a cancelled start.
        ''' </summary>
        Private Function InitLogWriter() As Boolean
            Dim flag As Boolean = False
            Try

                m_logWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
                m_logWriter.ProductName = Pelvera.Windows.Application.Usage.Product.ShortName

                m_logWriter.ProductLongName = Pelvera.Windows.Application.Usage.Product.FullName

                m_logWriter.ProductVersion = Pelvera.Windows.Application.Usage.Product.Version

                m_logWriter.GatewaySignalName = К()
                m_logWriter.EnableSignaling = True

                m_logWriter.ErrorLogPath = DocKIT.Manager.ErrorLogPath
                flag = True
            Catch ex As Exception
                flag = False
                MessageBox.Show(ex.Message, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Return flag
        End Function

#End Region

        ''' <summary>
        ''' Reports whether a process named З() or И() exists, and the first name found ends the
        ''' search early. Any failure while listing processes, InvalidOperationException included,
        ''' is logged and counted as already running, so the result is True whenever the check
        ''' cannot be completed.
        ''' </summary>
        Public Function IsAlreadyRunning() As Boolean

            Dim isOpen As Boolean = False
            Dim processesInstancelist() As Process = Nothing

            Try
                processesInstancelist = Process.GetProcessesByName(З())
                If Not processesInstancelist Is Nothing AndAlso processesInstancelist.Length > 0 Then
                    isOpen = True
                    Return isOpen
                End If

                processesInstancelist = Nothing

                processesInstancelist = Process.GetProcessesByName(И())

                If Not processesInstancelist Is Nothing AndAlso processesInstancelist.Length > 0 Then
                    isOpen = True
                End If

            Catch ex As InvalidOperationException
                isOpen = True
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(В(), Й(), ex.Message)
            Catch ex As Exception
                isOpen = True
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(В(), Й(), ex.Message)
            End Try

            Return isOpen

        End Function

        ''' <summary>
        ''' Unhandled exceptionlar gosterilir ve loglanir
        ''' </summary>
        Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
            Try
                Dim ex As Exception = e.Exception
                MessageBox.Show(Д() & ex.Message, Е(), _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                ' The writer is checked because it may not exist yet. The surrounding Try keeps a
                ' failure while reporting from raising a new exception out of this handler.
                If Not Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter Is Nothing Then
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(В(), Ж(), ex)
                End If
            Catch ex As Exception
            End Try
        End Sub


        Private Sub Application_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Try
                Dim ex As Exception = e.Exception
                MessageBox.Show(Б() & ex.Message, dy(), _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                If Not Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter Is Nothing Then
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(В(), Г(), ex)
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class
End Namespace
