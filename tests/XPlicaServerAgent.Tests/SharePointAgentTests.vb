Imports System.IO.Compression

''' <summary>
''' The server agent's jobs, run against the program started as README says (one agent for the whole class: it keeps a
''' single instance per machine).
''' </summary>
Public Class SharePointAgentTests
    Implements IClassFixture(Of AgentProcess)

    Private ReadOnly agent As AgentProcess

    Public Sub New(ByVal agent As AgentProcess)
        Me.agent = agent
    End Sub

    Private Function WriteSiteFile(ByVal site As String, ByVal relativePath As String, ByVal content As String) As String
        Dim file As String = Path.Combine(site, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, content)
        Return file
    End Function

    <Fact>
    Public Sub AgentStartsAndAnswersOnSPHost()
        ' The migrator UI probes the agent with this call; its empty password is no encrypted one.
        Assert.StartsWith("DError: ", agent.CreateClient().UpdateUserNameAndPassword("XPLICA", "", ""))
    End Sub

    <Fact>
    Public Sub ExportRequestRunsMigratorAndItsMessageCanBeReadAndUpdated()
        WriteSiteFile(agent.SiteFolder, "Shared Documents/budget.xlsx", "budget")
        WriteSiteFile(agent.SiteFolder, "default.aspx", "home")
        Dim package As String = Path.Combine(agent.WorkFolder, "finance-export.zip")
        Dim client As ISharePointAgent = agent.CreateClient()

        Dim id As String = client.CreateExportRequest(AgentProcess.SiteUrl, "Site", "False", package, "True", "True", "True", agent.Port.ToString(), "False")

        Assert.True(Guid.TryParse(id, Nothing), id)
        Dim message As String = agent.WaitForMessage(id, Function(m) m.StartsWith("Export completed"))
        Assert.Equal("Export completed: 2 items in " & package, message)
        Using archive As ZipArchive = ZipFile.OpenRead(package)
            Assert.Equal({"Shared Documents/budget.xlsx", "default.aspx"}, archive.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n, StringComparer.Ordinal))
        End Using
        Assert.True(client.UpdateExportRequest(id, "Package sent to the target farm"))
        Assert.Equal("Package sent to the target farm", client.GetExportRequestMessage(id))
    End Sub

    <Fact>
    Public Sub UnknownRequestIsReportedAsSuch()
        Dim client As ISharePointAgent = agent.CreateClient()
        Dim id As String = Guid.NewGuid().ToString()

        Assert.Equal("Error: No export process is identified...", client.GetExportRequestMessage(id))
        Assert.Equal("Error: No export process is identified...", client.GetExportRequestMessage(id))
        Assert.False(client.UpdateExportRequest(Guid.NewGuid().ToString(), "anything"))
    End Sub

    <Fact>
    Public Sub ImportRequestReadsThePackageBackIntoTheSite()
        Dim source As String = Path.Combine(agent.WorkFolder, "import-source")
        WriteSiteFile(source, "Lists/Tasks/1_.000", "task one")
        WriteSiteFile(source, "Pages/welcome.aspx", "welcome")
        Dim package As String = Path.Combine(agent.WorkFolder, "import.zip")
        ZipFile.CreateFromDirectory(source, package)
        Dim target As String = Path.Combine(agent.StoreRoot, "sp.test", "sites", "import")
        Directory.CreateDirectory(target)

        Dim id As String = agent.CreateClient().CreateImportRequest("http://sp.test:8080/sites/import", package, "False", "True", "True", "Keep", "Sv", "Site", agent.Port.ToString(), "False")

        Assert.True(Guid.TryParse(id, Nothing), id)
        Assert.Equal("Import completed: 2 items", agent.WaitForMessage(id, Function(m) m.StartsWith("Import completed")))
        Assert.Equal("task one", IO.File.ReadAllText(Path.Combine(target, "Lists", "Tasks", "1_.000")))
        Assert.Equal("welcome", IO.File.ReadAllText(Path.Combine(target, "Pages", "welcome.aspx")))
    End Sub

    <Fact>
    Public Sub StopMigrationStopsTheRunningImportAndTheAgentComesBack()
        Dim source As String = Path.Combine(agent.WorkFolder, "large-source")
        For i As Integer = 1 To 300
            WriteSiteFile(source, "Documents/file" & i & ".txt", "content " & i)
        Next
        Dim package As String = Path.Combine(agent.WorkFolder, "large.zip")
        ZipFile.CreateFromDirectory(source, package)
        Dim target As String = Path.Combine(agent.StoreRoot, "sp.test", "sites", "large")
        Directory.CreateDirectory(target)
        Dim client As ISharePointAgent = agent.CreateClient()

        Dim id As String = client.CreateImportRequest("http://sp.test:8080/sites/large", package, "False", "True", "True", "Keep", "Sv", "Site", agent.Port.ToString(), "False")
        Try
            client.StopMigration(id)
        Catch ex As Exception
            ' The agent closes its host while it answers this call: the reply comes back empty (Mono's client then
            ' fails on it) or not at all.
        End Try

        Assert.True(agent.WaitUntilAnswering(TimeSpan.FromSeconds(60)), "The agent did not come back after StopMigration")
        Threading.Thread.Sleep(3000)
        Dim imported As Integer = If(Directory.Exists(Path.Combine(target, "Documents")), Directory.GetFiles(Path.Combine(target, "Documents")).Length, 0)
        Assert.InRange(imported, 0, 299)
        Threading.Thread.Sleep(2000)
        Assert.Equal(imported, If(Directory.Exists(Path.Combine(target, "Documents")), Directory.GetFiles(Path.Combine(target, "Documents")).Length, 0))
        Assert.Equal("Error: No export process is identified...", agent.CreateClient().GetExportRequestMessage(id))
    End Sub

    <Fact>
    Public Sub CalculateMemorySpaceNeededReportsTheSiteSize()
        Dim site As String = Path.Combine(agent.StoreRoot, "sp.test", "sites", "hr")
        WriteSiteFile(site, "Shared Documents/policy.docx", New String("x"c, 1500))
        WriteSiteFile(site, "Lists/Staff/1_.000", New String("y"c, 250))

        Dim id As String = agent.CreateClient().CalculateMemorySpaceNeeded("http://sp.test:8080/sites/hr", agent.Port.ToString(), "Site", "True")

        Assert.True(Guid.TryParse(id, Nothing), id)
        Assert.Equal("1750", agent.WaitForMessage(id, Function(m) m <> "Processing your request..."))
    End Sub

    <Fact>
    Public Sub UpdateUserNameAndPasswordStoresTheAccountAndAnEmptyUserRunsUnderTheAgentsAccount()
        Dim client As ISharePointAgent = agent.CreateClient()

        ' The log is the machine's (Mono's common application data folder), which agents of other runs write too: the
        ' account's name is this run's own.
        Dim account As String = "svc-migration-" & agent.Port
        Assert.Equal("Updated", client.UpdateUserNameAndPassword(account, AgentProcess.EncryptPassword("S3cret!"), "CONTOSO"))
        Assert.Contains(ReadAgentLog(), Function(l) l.Contains("updateUsernameAndPassword") AndAlso l.EndsWith(vbTab & account))

        Assert.Equal("Updated", client.UpdateUserNameAndPassword("", AgentProcess.EncryptPassword("S3cret!"), ""))
        WriteSiteFile(Path.Combine(agent.StoreRoot, "sp.test", "sites", "own"), "a.txt", "12345")
        Dim id As String = client.CalculateMemorySpaceNeeded("http://sp.test:8080/sites/own", agent.Port.ToString(), "Site", "True")
        Assert.Equal("5", agent.WaitForMessage(id, Function(m) m <> "Processing your request..."))
    End Sub

    <Fact>
    Public Sub SecondStartKeepsASingleInstance()
        Dim secondPort As Integer = AgentProcess.FreePort()
        Dim second As Process = agent.Start(secondPort)
        Try
            Assert.False(AgentProcess.WaitUntilAnswering(secondPort, TimeSpan.FromSeconds(10)), "A second agent started")
            Assert.True(agent.WaitUntilAnswering(TimeSpan.FromSeconds(5)))
        Finally
            If Not second.HasExited Then
                second.Kill()
            End If
        End Try
    End Sub

    Private Function ReadAgentLog() As String()
        Dim logFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "XPlica6x", "XPlicaQuickMigratorAgent", "XPlicaServerAgentErrorLog.txt")
        Using reader As New StreamReader(New FileStream(logFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return reader.ReadToEnd().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

End Class
