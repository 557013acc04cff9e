Imports System.Net
Imports System.Net.Sockets
Imports Pelvera.Office.Application.Text

''' <summary>
''' Starts XPlicaServerAgent.exe the way README does (mono, MONO_IOMAP=all, the port as its only argument) over a
''' SharePoint stand-in store of its own, and talks to it through a WCF client built from ISharePointAgent.
''' </summary>
Public NotInheritable Class AgentProcess
    Implements IDisposable

    Public Const SiteUrl As String = "http://sp.test:8080/sites/finance"

    Public ReadOnly Port As Integer
    Public ReadOnly StoreRoot As String
    Public ReadOnly WorkFolder As String
    Private ReadOnly agentProcess As Process

    Public Sub New()
        Port = FreePort()
        WorkFolder = Path.Combine(Path.GetTempPath(), "XPlicaServerAgentTests_" & Guid.NewGuid().ToString("N"))
        StoreRoot = Path.Combine(WorkFolder, "store")
        Directory.CreateDirectory(StoreRoot)
        agentProcess = Start(Port)
        ' A start that ends at once without answering (seen when the display was not ready, or a
        ' leftover instance held the single-instance lock) is tried once more.
        If agentProcess.WaitForExit(5000) Then
            Threading.Thread.Sleep(5000)
            agentProcess = Start(Port)
        End If
        If Not WaitUntilAnswering(TimeSpan.FromSeconds(60)) Then
            StopAgent()
            Throw New InvalidOperationException("The agent did not answer on port " & Port & If(agentProcess.HasExited, " (it ended with exit code " & agentProcess.ExitCode & ")", "") & "; its output is in " & WorkFolder)
        End If
    End Sub

    Public Shared ReadOnly Property AgentExe() As String
        Get
            ' CodeBase: the test runner may run a shadow copy of this assembly.
            Return Path.Combine(Path.GetDirectoryName(New Uri(GetType(AgentProcess).Assembly.CodeBase).LocalPath), "XPlicaServerAgent.exe")
        End Get
    End Property

    ''' <summary>
    ''' The folder that stands for the site in the SharePoint stand-in store.
    ''' </summary>
    Public ReadOnly Property SiteFolder() As String
        Get
            Return Path.Combine(StoreRoot, "sp.test", "sites", "finance")
        End Get
    End Property

    Public Function Start(ByVal agentPort As Integer) As Process
        Dim info As New ProcessStartInfo("mono", """" & AgentExe & """ " & agentPort)
        info.UseShellExecute = False
        info.WorkingDirectory = WorkFolder
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        info.EnvironmentVariables("SP_STANDIN_ROOT") = StoreRoot
        ' The single-instance lock (stubs/NamedMutex) is a file in the temp folder: a folder of this run's own keeps an
        ' agent that another test run on the machine holds from refusing this one ("Another instance is already running").
        info.EnvironmentVariables("TMPDIR") = WorkFolder
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Dim started As Process = Process.Start(info)
        Dim output As String = Path.Combine(WorkFolder, "agent-" & agentPort & ".log")
        AddHandler started.OutputDataReceived, Sub(sender, e) AppendOutput(output, e.Data)
        AddHandler started.ErrorDataReceived, Sub(sender, e) AppendOutput(output, e.Data)
        started.BeginOutputReadLine()
        started.BeginErrorReadLine()
        Return started
    End Function

    Private Shared Sub AppendOutput(ByVal file As String, ByVal line As String)
        If line IsNot Nothing Then
            SyncLock GetType(AgentProcess)
                IO.File.AppendAllText(file, line & Environment.NewLine)
            End SyncLock
        End If
    End Sub

    Public Function CreateClient() As ISharePointAgent
        Return CreateClient(Port)
    End Function

    Public Shared Function CreateClient(ByVal agentPort As Integer) As ISharePointAgent
        Dim factory As New ChannelFactory(Of ISharePointAgent)(New BasicHttpBinding(), New EndpointAddress("http://127.0.0.1:" & agentPort & "/SPHost"))
        Return factory.CreateChannel()
    End Function

    Public Function WaitUntilAnswering(ByVal timeout As TimeSpan) As Boolean
        Return WaitUntilAnswering(Port, timeout)
    End Function

    Public Shared Function WaitUntilAnswering(ByVal agentPort As Integer, ByVal timeout As TimeSpan) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While watch.Elapsed < timeout
            Try
                ' A short timeout: a call that the closing host accepted but never answers must not use up the wait.
                Dim binding As New BasicHttpBinding() With {.SendTimeout = TimeSpan.FromSeconds(5), .ReceiveTimeout = TimeSpan.FromSeconds(5)}
                Dim factory As New ChannelFactory(Of ISharePointAgent)(binding, New EndpointAddress("http://127.0.0.1:" & agentPort & "/SPHost"))
                factory.CreateChannel().UpdateExportRequest(Guid.NewGuid().ToString(), String.Empty)
                Return True
            Catch ex As Exception
                ' Refused, reset, or (while the host closes) an empty reply, which Mono's WCF client fails on.
                Threading.Thread.Sleep(500)
            End Try
        End While
        Return False
    End Function

    ''' <summary>
    ''' Polls the request's message until it satisfies done.
    ''' </summary>
    Public Function WaitForMessage(ByVal id As String, ByVal done As Func(Of String, Boolean)) As String
        Dim message As String = Nothing
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While watch.Elapsed < TimeSpan.FromSeconds(60)
            message = CreateClient().GetExportRequestMessage(id)
            If done(message) Then
                Return message
            End If
            Threading.Thread.Sleep(300)
        End While
        Return message
    End Function

    ''' <summary>
    ''' A password as the migrator UI sends it: encrypted with the agent's key.
    ''' </summary>
    Public Shared Function EncryptPassword(ByVal password As String) As String
        Return Cryptographer.RijndaelEncrypt(password, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", 1000, "IV_PLACEHOLDER16", 256)
    End Function

    Public Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim free As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return free
    End Function

    Private Sub StopAgent()
        Try
            If Not agentProcess.HasExited Then
                agentProcess.Kill()
                agentProcess.WaitForExit(10000)
            End If
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopAgent()
        Try
            Directory.Delete(WorkFolder, True)
        Catch ex As IOException
        End Try
    End Sub

End Class
