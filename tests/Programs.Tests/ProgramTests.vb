Imports App.SiteActivity
Imports Pelvera.Dockit.UIManagement
Imports Microsoft.SharePoint.Client.StandIn
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The jobs of the three programs behind their licence checks: the runner's (002) and the task monitor's
''' (042) run history, and the site-activity helper's (004) service.
''' </summary>
Public Class ProgramTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "programs-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _previousStoreRoot As String = Environment.GetEnvironmentVariable("SP_STANDIN_ROOT")

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "Programs.Tests"
        writer.ProductLongName = "Program tests"
        writer.ProductVersion = "1.0"
        writer.ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", _previousStoreRoot)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    <Fact>
    Public Sub RunnerKeepsOneHistoryRowPerRun()
        App.Text.Startup._taskName = "Nightly"
        App.Text.Startup._taskTitle = "Nightly update"
        App.Text.Startup._userName = "TEST\alice"
        App.Text.Startup._startTime = New Date(2024, 3, 1, 22, 0, 0)
        App.Text.Startup._logFolder = Path.Combine(_root, "runner")
        Directory.CreateDirectory(App.Text.Startup._logFolder)

        App.Text.Startup.SaveTaskHistory("In progress")
        App.Text.Startup.SaveTaskHistory("Completed", True)

        Dim history As New DataSet()
        history.ReadXml(Directory.GetFiles(App.Text.Startup._logFolder)(0))
        Dim rows As DataRowCollection = history.Tables(0).Rows
        Assert.Equal(1, rows.Count)
        Assert.Equal("Completed", rows(0)("Remarks"))
        Assert.Equal("TEST\alice", rows(0)("DestinationDomainUserName"))
    End Sub

    <Fact>
    Public Sub TaskMonitorKeepsOneHistoryRowPerRun()
        App.TaskMonitor.AppBootstrap.TaskName = "Move library"
        App.TaskMonitor.AppBootstrap.TaskKind = "LibraryExport"
        App.TaskMonitor.AppBootstrap.SourceUserName = "TEST\alice"
        App.TaskMonitor.AppBootstrap.DestinationUserName = "TEST\bob"
        App.TaskMonitor.AppBootstrap.StartTime = New Date(2024, 3, 1, 23, 0, 0)
        App.TaskMonitor.AppBootstrap.OutputFolder = Path.Combine(_root, "monitor")
        Directory.CreateDirectory(App.TaskMonitor.AppBootstrap.OutputFolder)

        App.TaskMonitor.AppBootstrap.RecordTaskHistory("Running")
        App.TaskMonitor.AppBootstrap.RecordTaskHistory("Succeeded", True)

        Dim history As New DataSet()
        history.ReadXml(Directory.GetFiles(App.TaskMonitor.AppBootstrap.OutputFolder)(0))
        Dim rows As DataRowCollection = history.Tables(0).Rows
        Assert.Equal(1, rows.Count)
        Assert.Equal("Succeeded", rows(0)("Remarks"))
        Assert.Equal("TEST\alice", rows(0)("SourceDomainUserName"))
        Assert.Equal("TEST\bob", rows(0)("DestinationDomainUserName"))
    End Sub

    <Fact>
    Public Sub SiteActivityServiceRecordsSignInOutcomes()
        Dim siteUrl As String = "http://127.0.0.1:8181/sites/test"
        SiteStore.EnsureWeb(siteUrl, "Test Site")
        Dim service As New SiteActivityService()

        Assert.True(service.IsActive(siteUrl))
        Dim activity As FederatedSiteActivity = service.GetSiteActivity(siteUrl.ToUpperInvariant())
        Assert.Equal(SiteStatus.PersistentConnectivity, activity.IsActive)
        Assert.Equal(siteUrl, activity.LoginUrl)

        Assert.False(service.IsActive("http://127.0.0.1:8181/sites/missing"))
        Assert.Equal(SiteStatus.Inactive, service.GetSiteActivity("http://127.0.0.1:8181/sites/missing").IsActive)
        Assert.Equal(2, service.GetAllSiteActivities().Count)

        Assert.True(service.DeleteSiteActivity(siteUrl))
        Assert.False(service.DeleteSiteActivity(siteUrl))
        Dim unknown As FederatedSiteActivity = service.GetSiteActivity(siteUrl)
        Assert.Equal(SiteStatus.NotYetVerified, unknown.IsActive)
        Assert.Equal(Date.MinValue, unknown.VerifiedTimeUtc)
    End Sub

    <Fact>
    Public Sub SiteActivityServiceAnswersFalseForASiteWithoutUrl()
        Dim service As New SiteActivityService()
        Assert.False(service.IsActive(Nothing))
        Assert.False(service.IsAlive(Nothing, "http://127.0.0.1:8181/login"))
        Assert.Equal(SiteStatus.Inactive, service.GetAllSiteActivities()(String.Empty).IsActive)
    End Sub

End Class
