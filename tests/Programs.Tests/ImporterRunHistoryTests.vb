Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Xml.Linq
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.StandIn
Imports Newtonsoft.Json.Linq
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing.ProcessManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The importer task manager (006) over several runs of 002's importer runner: each task row lists its own runs, and a
''' run whose site refused the connection is listed as failed.
''' </summary>
Partial Public Class ImporterRunTests

    ''' <summary>
    ''' A saved task whose entry is a share folder holding the given files, run as ImportReports runs one; with refused,
    ''' the task's site is one that refuses the connection, and the runner makes its own connection to it.
    ''' </summary>
    Private Function RunFolderTask(ByVal taskName As String, ByVal fileNames As String(), ByVal refused As Boolean) As Pelvera.DocKIT.RunTaskResult
        Dim folder As String = Path.Combine(_root, "share", taskName)
        Directory.CreateDirectory(folder)
        For Each name As String In fileNames
            System.IO.File.WriteAllText(Path.Combine(folder, name), name)
        Next
        ' A refusing site: a port of this machine that no server listens on.
        Dim siteUrl As String = _siteUrl
        If refused Then
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            siteUrl = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/sites/noconn"
            probe.Stop()
        End If
        Dim task As New TaskSettings("", TaskTypeValue.DocumentMigration)
        task.TaskName = taskName
        task.Site.URL = siteUrl
        task.Site.Authentication = SPAuthenticationMode.Windows
        task.FolderOptions.CreateUnavailableFolders = True
        Assert.True(task.Save(True))
        System.IO.File.WriteAllLines(task.TaskSettingsCSVFile, New String() { _
            StringResource.SourcePathColumnName & "," & StringResource.DestinationUrlColumnName, _
            """" & folder & """,""" & siteUrl & "/Shared Documents"""})
        Dim runner As New App.Text.MigrationRunners.MigrationTaskRunner(taskName, TaskTypeValue.DocumentMigration, _
            "TEST\admin", CInt(SPAuthenticationMode.Windows), _admin, False, False, False)
        If Not refused Then HandConnection(runner, siteUrl & "/Shared Documents", _admin)
        Dim formRunner As App.Text.AppSupport.ITaskRunner = runner
        Assert.True(formRunner.CreateTaskActivityPersistance(Path.Combine(_root, "run-" & taskName)))
        Return formRunner.RunTask(taskName, False)
    End Function

    Private Shared Function TaskRow(ByVal window As Tasks.MainForm, ByVal taskName As String) As System.Windows.Forms.DataGridViewRow
        Return window.TaskGrid.Rows.Cast(Of System.Windows.Forms.DataGridViewRow)().Single(Function(row) CStr(row.Cells(1).Value) = taskName)
    End Function

    <Fact>
    Public Sub ChoosingATaskRowListsThatTasksRuns()
        Assert.Equal(Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully, RunFolderTask("Memos", New String() {"m1.txt", "m2.txt"}, False))
        Assert.Equal(Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully, RunFolderTask("Letters", New String() {"l1.txt"}, False))

        Using window As New Tasks.MainForm()
            Dim handle As IntPtr = window.Handle
            window.RefreshButton.PerformClick()
            Assert.Equal(2, window.TaskGrid.Rows.Count)
            ' Clicking a task row (its current cell) lists that task's one run: its folder, its files imported.
            For Each chosen As String() In New String()() {New String() {"Letters", "1"}, New String() {"Memos", "2"}}
                window.TaskGrid.CurrentCell = TaskRow(window, chosen(0)).Cells(1)
                Assert.Equal(1, window.LogGrid.Rows.Count)
                Assert.Equal(Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, chosen(0)) & Path.DirectorySeparatorChar, CStr(window.LogGrid.Rows(0).Tag))
                Assert.Equal(chosen(1), CStr(window.LogGrid.Rows(0).Cells("SourceColumn").Value))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ARunWhoseSiteRefusedTheConnectionIsListedAsFailed()
        Assert.Equal(Pelvera.DocKIT.RunTaskResult.Failed, RunFolderTask("NoConn", New String() {"n1.txt"}, True))

        Using window As New Tasks.MainForm()
            Dim handle As IntPtr = window.Handle
            window.RefreshButton.PerformClick()
            Dim run As System.Windows.Forms.DataGridViewRow = window.LogGrid.Rows(0)
            Assert.Equal(Tasks.Resources2.FailedStatusText(), CStr(run.Cells(8).Value))
            Assert.False(CBool(run.Cells(10).Value))
        End Using
    End Sub

End Class
