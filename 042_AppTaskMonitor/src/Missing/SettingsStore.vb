' The task monitor's settings store (missing from the first commit), written from AppBootstrap's calls:
' the product's folders, the evaluation expiry check, the running-task list and small account helpers.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Pelvera.Windows.Application.Usage

Friend Class SettingsStore

    Private Const RunningTasksFileName As String = "RunningTasks.xml"
    Private ReadOnly _logTable As DataTable

    Public Sub New()
        _logTable = New DataTable("RunningTasks")
        _logTable.Columns.Add("TaskName", GetType(String))
        _logTable.Columns.Add("StartTime", GetType(String))
        Dim file As String = Path.Combine(GetSettingsFolder(), RunningTasksFileName)
        If IO.File.Exists(file) Then _logTable.ReadXml(file)
    End Sub

    ''' <summary>The running-task list of the product.</summary>
    Public Function GetLogTable() As DataTable
        Return _logTable
    End Function

    Public Function GetLogHandle() As IDisposable
        Return _logTable
    End Function

    ''' <summary>Removes the run (task name and start time) from the running-task list and saves it.</summary>
    Public Shared Sub RemoveTaskFromRunningHistory(ByVal taskName As String, ByVal startTime As String, ByVal table As DataTable)
        For Each row As DataRow In table.Select()
            If String.Equals(CStr(row("TaskName")), taskName, StringComparison.OrdinalIgnoreCase) AndAlso CStr(row("StartTime")) = startTime Then
                row.Delete()
            End If
        Next
        table.AcceptChanges()
        table.WriteXml(Path.Combine(GetSettingsFolder(), RunningTasksFileName), XmlWriteMode.WriteSchema)
    End Sub

    ''' <summary>True when the run's log folder exists (and, if asked, holds files).</summary>
    Public Shared Function IsLogFileLocked(ByVal folder As String, ByVal checkFiles As Boolean) As Boolean
        If String.IsNullOrEmpty(folder) OrElse Not Directory.Exists(folder) Then Return False
        Return Not checkFiles OrElse Directory.GetFiles(folder).Length > 0
    End Function

    Private Shared Function GetSettingsFolder() As String
        Dim folder As String = Product.CommonAppDataPath
        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
        Return folder
    End Function

    Public Shared Function GetTemporaryPath() As String
        Return Path.GetTempPath()
    End Function

    ''' <summary>The evaluation expiry message; empty while the product may run.</summary>
    Public Shared Function GetTaskLogFilePath() As String
        Return LicenseValidator.GetExpiryMessage()
    End Function

    Public Shared Function GetErrorLogFilePath() As String
        Return GetSettingsFolder()
    End Function

    Public Shared Function GetTaskHistoryLogPath() As String
        Return Path.Combine(GetSettingsFolder(), "TaskHistory")
    End Function

    Public Shared Function GetProxyFolder() As String
        Return GetSettingsFolder()
    End Function

    ''' <summary>True when the task's settings file exists.</summary>
    Public Shared Function IsTaskExist(ByVal taskName As String) As Boolean
        Return File.Exists(Pelvera.XPlica.TaskBase.GetTaskSettingsFile(taskName))
    End Function

    ''' <summary>Splits DOMAIN\user or user@domain; False when the name holds neither form.</summary>
    Public Shared Function SplitUserName(ByVal fullName As String, ByRef userName As String, ByRef domain As String) As Boolean
        If String.IsNullOrEmpty(fullName) Then Return False
        Dim slash As Integer = fullName.IndexOf("\"c)
        If slash > 0 AndAlso slash < fullName.Length - 1 Then
            domain = fullName.Substring(0, slash)
            userName = fullName.Substring(slash + 1)
            Return True
        End If
        Dim at As Integer = fullName.IndexOf("@"c)
        If at > 0 AndAlso at < fullName.Length - 1 Then
            userName = fullName.Substring(0, at)
            domain = fullName.Substring(at + 1)
            Return True
        End If
        Return False
    End Function

    ''' <summary>Accepts the certificates of the sites the task connects to.</summary>
    Public Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return True
    End Function

End Class

''' <summary>The task monitor's names for the shared error log of part 017.</summary>
Friend NotInheritable Class LoggerFactory
    Public Shared Function GetLogger() As Pelvera.Windows.Application.Logging.IErrorLogWriter
        Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
    End Function
    Public Shared Function CreateLogger(ByVal fileType As Pelvera.Windows.Application.Logging.LogFileType) As Pelvera.Windows.Application.Logging.IErrorLogWriter
        Return Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(fileType)
    End Function
    Public Shared Function CloseLogger(ByVal logger As Pelvera.Windows.Application.Logging.IErrorLogWriter) As Boolean
        Return Pelvera.Windows.Application.Logging.ErrorLog.CloseErrorLogWriter(logger)
    End Function
End Class

''' <summary>Reads a settings object saved as XML.</summary>
Friend NotInheritable Class SettingsDeserializer(Of T)
    Public Shared Function Deserialize(ByVal file As String) As T
        Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
            Return CType(New Xml.Serialization.XmlSerializer(GetType(T)).Deserialize(stream), T)
        End Using
    End Function
End Class

''' <summary>
''' Credentials saved for a site signed in through a security token service: the file named on the
''' command line holds the account on its first line and the password on its second.
''' </summary>
Friend NotInheritable Class CredentialFactory
    Public Shared Function GetCredentialsFromFile(ByVal file As String) As ICredentials
        If Not IO.File.Exists(file) Then Return CredentialCache.DefaultCredentials
        Dim lines() As String = IO.File.ReadAllLines(file)
        Dim account As String = If(lines.Length > 0, lines(0).Trim(), String.Empty)
        Dim password As String = If(lines.Length > 1, lines(1), String.Empty)
        Dim userName As String = Nothing
        Dim domain As String = Nothing
        If SettingsStore.SplitUserName(account, userName, domain) Then Return New NetworkCredential(userName, password, domain)
        Return New NetworkCredential(account, password)
    End Function
End Class

''' <summary>The task kind that the monitor reads from a migrator task's settings.</summary>
Friend Module TaskSettingsExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function GetWebApplication(ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings) As String
        Return settings.TaskType
    End Function
End Module
