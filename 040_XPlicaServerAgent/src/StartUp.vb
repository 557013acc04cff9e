' Starts the server agent as a Windows Forms program: it sets up the error log, checks that the
' SharePoint server assembly is installed, reads an optional port argument, and then runs the
' agent form as a single instance. The module fields carry state between these steps:
' CreateLogFile fills errorLogWriter and appDataPath, and ParseCommandLineOptions fills port. Both
' values are then passed to the agent form. Because the other steps write to errorLogWriter,
' CreateLogFile has to run before any of them.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading
Imports Pelvera.Office.Application.Logging

Module StartUp
    ''' <summary>
    ''' Created in CreateLogFile and used by every later step in Main and ParseCommandLineOptions,
    ''' so it is Nothing until that call succeeds.
    ''' </summary>
    Public errorLogWriter As IErrorLogWriter
    Dim logPath As String = String.Empty
    ''' <summary>
    ''' Stays empty unless the command line holds exactly one argument after the program path.
    ''' </summary>
    Dim port As String = String.Empty
    ''' <summary>
    ''' This method gets the system's application data path.
    ''' </summary>
    Declare Function SHGetFolderPath Lib "shell32.dll" _
                     Alias "SHGetFolderPath" _
                    (ByVal hwndOwner As IntPtr, _
                     ByVal nFolder As Integer, _
                     ByVal hToken As IntPtr, _
                     ByVal dwFlags As UInt32, _
                     <Out()> ByVal pswPath As System.Text.StringBuilder) As Int32

    ''' <summary>
    ''' On success, pszPath receives a pointer to a Unicode string, which CreateLogFile reads with
    ''' Marshal.PtrToStringUni.
    ''' </summary>
    Declare Function SHGetKnownFolderPath Lib "shell32.dll" (<MarshalAs(UnmanagedType.LPStruct)> rfid As Guid, ByVal dwFlags As UInteger, ByVal hToken As IntPtr, ByRef pszPath As IntPtr) As Integer
    ''' <summary>
    ''' Stays empty when the XML config file sits beside the executable; otherwise it holds the
    ''' per-machine data folder that CreateLogFile computed.
    ''' </summary>
    Dim appDataPath As String = String.Empty


    ''' <summary>
    ''' This is the main start up point of the server agnet.
    ''' Loading of all the modules of the server agent starts from here
    ''' </summary>
    ''' <remarks>This is the main entry point</remarks>
    <STAThread()>
    Sub Main()
        Try
            Dim createLogFileSuccess As Boolean = CreateLogFile()
            'If error log initialized, proceed.
            If createLogFileSuccess = False Then
                ' Without a log writer, later failures could not be recorded, so the process ends
                ' here.
                Environment.[Exit](Environment.ExitCode)
            End If
            ' The 12, 14 and 15 hives are probed in that order and the first one found wins; when
            ' none exists, spPath holds the last path tried, which goes into the log.
            ' The setting SharePointCommonFilesFolder (relative to the program's folder) can stand for Common Files.
            Dim commonFilesFolder As String = Configuration.ConfigurationManager.AppSettings("SharePointCommonFilesFolder")
            If String.IsNullOrEmpty(commonFilesFolder) Then
                commonFilesFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
            Else
                ' A relative setting is resolved against the executable's folder, so a value of
                ' Common under a startup folder of App gives App\Common. A rooted value replaces
                ' the start folder entirely, because Path.Combine keeps the second path when it is
                ' rooted.
                commonFilesFolder = Path.Combine(Application.StartupPath, commonFilesFolder)
            End If
            Dim spPath As String = System.IO.Path.Combine(commonFilesFolder, "Microsoft Shared\web server extensions\12\ISAPI\Microsoft.SharePoint.Dll")

            'check if sharepoint 2007 file exists
            If IO.File.Exists(spPath) = False Then
                'check if sharepoint 2010 file exists
                spPath = System.IO.Path.Combine(commonFilesFolder, "Microsoft Shared\web server extensions\14\ISAPI\Microsoft.SharePoint.Dll")
                If IO.File.Exists(spPath) = False Then
                    'check if sharepoint 2013 file exists
                    spPath = System.IO.Path.Combine(commonFilesFolder, "microsoft shared\web server extensions\15\ISAPI\Microsoft.SharePoint.Dll")
                    If IO.File.Exists(spPath) = False Then

                        ' spPath here is the last path probed, the hive-15 one.
                        errorLogWriter.WriteToLog("StartUp", "SubMain", "Unable to find SharePoint components. XPlica Server Agent requires SharePoint 2013/ SharePoint 2010/ SharePoint 2007 components. Please install SharePoint components to continue. XPlica Quick Migrator Agent will abort now. Path:" & spPath)
                        MessageBox.Show("Unable to find SharePoint components. XPlica Server Agent requires SharePoint 2013/ SharePoint 2010/ SharePoint 2007 components. Please install SharePoint components to continue. XPlica Quick Migrator Agent will abort now.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Environment.[Exit](Environment.ExitCode)
                    End If
                End If
            End If


            Dim parseCommandStatus As Boolean = ParseCommandLineOptions()
            If parseCommandStatus = False Then
                'do not start the agent
                errorLogWriter.WriteToLog("StartUp", "SubMain", "Error in parsing commandline options")
                ' Exit Try only leaves this block; the Finally section below still runs.
                Exit Try
            Else
                'start the agent
            End If
        Catch ex As Exception
            errorLogWriter.WriteToLog("StartUp", "SubMain", "Error: " & ex.Message)
        Finally
            ' This section runs after normal completion, after Exit Try, and after a caught
            ' exception.
            Dim createdNew As Boolean
            Dim saMutex As NamedMutex = New NamedMutex(True, "XPlica Server Agent 2007", createdNew)
            Try
                If createdNew Then
                    ' port and appDataPath are the module fields filled by the steps above.
                    ' Application.Run blocks until the form's message loop ends, so the mutex is
                    ' closed only afterwards.
                    Application.Run(New XPlicaSPServerAgent(port, appDataPath))
                    Exit Try
                Else
                    ' DefaultDesktopOnly shows the box on the active desktop even though this
                    ' instance has no form of its own.
                    If MessageBox.Show("Another instance is already running", "XPlica Server Agent 2007", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly) = Windows.Forms.DialogResult.OK Then
                        Application.Exit()
                    End If
                End If
                Exit Try
            Catch ex As Exception
            Finally
                ' Runs on both paths, so the handle is released when the agent exits or when a
                ' second instance gives up.
                saMutex.Close()
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Works out the per-machine data folder, records it in appDataPath when there is no XML config
    ''' file, and builds the text error log writer. It returns False only if one of the catches
    ''' below fires; each catch shows its own message box. On success it also rotates an oversized
    ''' log file.
    ''' </summary>
    Private Function CreateLogFile() As Boolean

        Dim initializeLogFileSuccess As Boolean = False
        Try
            Dim XMLConfigPath As String = Path.Combine(Application.StartupPath, "XPlicaBulkMigratorAgentConfig.xml")
            ' 260 characters is the classic Windows MAX_PATH buffer that SHGetFolderPath fills.
            Dim pszPath As New System.Text.StringBuilder(260)
            Dim Flags As Int32
            Flags = &H2E
            Dim processPath As IntPtr
            Dim pathid As New Guid("ED4824AF-DCE4-45A8-81E2-FC7965083634") ' FOLDERID_ProgramData
            Dim myAppPath As String = String.Empty
            ' This branch selects the folder API: the runtime on non-NT platforms, the
            ' known-folder call on NT major version 6 and above, and the older CSIDL call for
            ' version 5 and below.
            If Environment.OSVersion.Platform <> PlatformID.Win32NT Then
                ' shell32.dll is Windows only; elsewhere the runtime gives the common application data folder.
                myAppPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "XPlica6x")
            ElseIf Environment.OSVersion.Version.Major > 5 Then
                SHGetKnownFolderPath(pathid, 0, IntPtr.Zero, processPath)
                Dim applicationdirectory As String = Marshal.PtrToStringUni(processPath)
                myAppPath = Path.Combine(applicationdirectory, "XPlica6x")
            Else
                SHGetFolderPath(IntPtr.Zero, Flags, IntPtr.Zero, 0, pszPath)
                myAppPath = Path.Combine(pszPath.ToString, "XPlica6x")
            End If
            ' Only the absence of the config file sets appDataPath; when the file exists, the
            ' agent receives an empty string.
            If File.Exists(XMLConfigPath) Then
            Else
                appDataPath = myAppPath
            End If


            errorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
            errorLogWriter.ProductName = "XPlicaServerAgent"
            errorLogWriter.ProductLongName = "XPlica Server Agent"
            errorLogWriter.ProductVersion = "6.9"
            ' The log folder is a subfolder under the same data folder, whichever branch above
            ' produced it.
            errorLogWriter.ErrorLogPath = System.IO.Path.Combine(myAppPath, "XPlicaQuickMigratorAgent")
            initializeLogFileSuccess = True
        Catch ex As FileOpenFailedException
            MessageBox.Show("XPlicaQuickMigratorAgent is unable to proceed." & vbCrLf & vbCrLf & "The following error occurred while opening error log file:" & vbCrLf & ex.Message & vbCrLf & vbCrLf & " Please run the application as an administrator", "XPlicaQuickMigratorAgent", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As HeaderCheckingFailedException
            MessageBox.Show("XPlicaQuickMigratorAgent is unable to proceed." & vbCrLf & vbCrLf & "The following error occurred while retrieving log file header information:" & vbCrLf & ex.Message & vbCrLf & vbCrLf & " Please run the application as an administrator", "XPlicaQuickMigratorAgent", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show("XPlicaQuickMigratorAgent is unable to proceed." & vbCrLf & vbCrLf & "The following error occurred while creating error log file:" & vbCrLf & ex.Message & vbCrLf & vbCrLf & " Please run the application as an administrator", "XPlicaQuickMigratorAgent", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' The size check runs only when a writer exists, because it reads the writer's file and
        ' path properties.
        If initializeLogFileSuccess Then
            'check if the log file exceeded the 25 mb size limit
            Dim logFileSizeLimit As Long = 26240000 '25 mb
            Dim errorLogFileInfo As FileInfo = Nothing
            Try
                If (File.Exists(errorLogWriter.ErrorLogFile)) Then
                    errorLogFileInfo = New FileInfo(errorLogWriter.ErrorLogFile)
                    'errorLogFileInfo.Length -- gives the size of the error log file in bytes, ie; the number of bytes currently present in the error log file
                    If errorLogFileInfo.Length >= logFileSizeLimit Then
                        ' size of the error log file exceeded 25 mb. back it up now.
                        If Directory.Exists(errorLogWriter.ErrorLogPath & "\Backup") = False Then
                            Directory.CreateDirectory(errorLogWriter.ErrorLogPath & "\Backup")
                        End If
                        ' The backup name comes from the current local time in MM_dd_yyyy_HH_mm_ss
                        ' form. Any file of 26,240,000 bytes or more is moved, so the writer's
                        ' next entry begins a fresh file.
                        errorLogFileInfo.MoveTo(errorLogWriter.ErrorLogPath & "\Backup\" & String.Format("{0:MM_dd_yyyy_HH_mm_ss}", DateTime.Now) + ".txt")
                    End If
                End If
            Catch ex As Exception
                ' A failed backup is logged through the writer itself and does not change the True
                ' result.
                errorLogWriter.WriteToLog("MyApplication", "InitializeProductErrorLogWriter", "Backing up log file", ex.Message)
            Finally
                errorLogFileInfo = Nothing
            End Try
        End If
        Return initializeLogFileSuccess
    End Function

    ''' <summary>
    ''' Environment.GetCommandLineArgs puts the program path first, so a length of 2 means one user
    ''' argument. For agent.exe 8080 the loop skips element 0 and sets port to 8080; with zero
    ''' arguments, or with two or more, port stays empty. The function still returns True in those
    ''' cases.
    ''' </summary>
    Private Function ParseCommandLineOptions() As Boolean
        Try
            If Environment.GetCommandLineArgs().Length = 2 Then

                Dim arg As String
                Dim count As Boolean = True
                For Each arg In Environment.GetCommandLineArgs()
                    arg = arg.Trim

                    ' count is True only on the first pass, which makes the loop skip the program
                    ' path.
                    If count Then
                        count = False
                    Else
                        port = arg.Trim
                    End If

                Next
            End If
            Return True
        Catch ex As Exception
            errorLogWriter.WriteToLog("StartUp", "ParseCommandLineOptions", ex.Message)

            Return False
        End Try
    End Function
End Module
