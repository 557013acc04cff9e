Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.StandIn
Imports System.Reflection
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 3 of the list updater: a copy-and-move task, saved as 022's AllListUpdatingWizard pages save it (lookup file
''' with its reference column, update options), run by the runner program (002) as ListUpdaterRunTests runs a batch
''' task: each file of the source folder arrives in the library with its lookup row's columns and leaves the folder.
''' </summary>
Public Class FolderActionsRunTests
    Implements IDisposable

    Private Const SiteUrl As String = "http://127.0.0.1/sites/folders"
    Private Const TaskName As String = "MoveFolderFiles"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "folder-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Path.Combine(_root, "store"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("SP_STANDIN_ROOT", Nothing)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>
    ''' Hands the form's list runner the connection it makes to its list once 032's request-parity check (hidden key
    ''' values) has let it through: HttpRequestManager's plain constructor with Windows sign-in.
    ''' </summary>
    Friend Shared Sub HandConnection(ByVal progress As App.Text.MigrationProgressForm, Optional ByVal credentials As System.Net.NetworkCredential = Nothing)
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim manager As HttpRequestManager = CType(GetType(HttpRequestManager).GetConstructor(flags, Nothing, Type.EmptyTypes, Nothing).Invoke(Nothing), HttpRequestManager)
        GetType(HttpRequestManager).GetField("_credentials", flags).SetValue(manager, credentials)
        GetType(HttpRequestManager).GetField("_provider", flags).SetValue(manager, StsProvider.Default)
        GetType(HttpRequestManager).GetField("_authenticationMode", flags).SetValue(manager, Pelvera.SharePoint.Remoting.AuthenticationManagement.AuthenticationMode.Windows)
        Dim runner As Object = GetType(App.Text.MigrationProgressForm).GetField("_taskRunner", flags).GetValue(progress)
        GetType(Pelvera.Dockit.AllList.Updating.ProcessManagement.TaskRunnerBase).GetField("_destinationRequestManager", flags).SetValue(runner, manager)
    End Sub

    <Fact>
    Public Sub ProgressFormMovesTheFolderFilesIntoTheLibraryWithTheirLookupRows()
        Dim web = SiteStore.EnsureWeb(SiteUrl, "Folders", "TEST\admin")
        SiteStore.CreateList(web, "Docs", 101)
        Using context As New ClientContext(SiteUrl)
            context.Web.Lists.GetByTitle("Docs").Fields.AddFieldAsXml("<Field Type=""Text"" DisplayName=""Status"" Name=""Status"" />", True, AddFieldOptions.DefaultValue)
            context.ExecuteQuery()
        End Using
        Dim source As String = Path.Combine(_root, "source")
        Directory.CreateDirectory(source)
        IO.File.WriteAllText(Path.Combine(source, "plan.txt"), "the plan")
        IO.File.WriteAllText(Path.Combine(source, "notes.txt"), "some notes")
        Dim lookupFile As String = Path.Combine(_root, "lookup.csv")
        IO.File.WriteAllText(lookupFile, "CSV_ID,Title,Status" & vbCrLf & "1,notes.txt,Draft" & vbCrLf & "2,plan.txt,Approved" & vbCrLf)

        Dim task As TaskSettings = TaskSettings.CreateInstance("", "AllListUpdatingBatchMode")
        task.TaskName = TaskName
        task.ActionType = Pelvera.DocKIT.AllList.BaseActionType.CopyAndMoveFolderFilesToDocLibrary
        task.SourcePath = source
        task.DestinationSite.URL = SiteUrl
        task.DestinationSite.TargetLibraryUrl = "Docs"
        ' MetadataLookupView.Save: the lookup file is also the batch file, keyed by its reference column.
        task.Lookup.MetadataFile = lookupFile
        task.BatchOptions.BatchFileName = lookupFile
        task.Metadata.ReferenceOption = True
        task.Metadata.ReferenceColumn = "Title"
        ' UpdateOptionsView.Save: "Create a new item".
        task.Metadata.StandardActionOption = True
        task.Metadata.ItemAction = ItemActionOptions.None
        Assert.True(task.Save(True))

        App.Text.Startup._taskName = TaskName
        App.Text.Startup.LoadTaskSettings()
        App.Text.Startup._userName = "TEST\alice"
        App.Text.Startup._credentials = Nothing
        App.Text.Startup._startTime = Date.Now
        App.Text.Startup._logFolder = Path.Combine(_root, "run")
        Dim progress As New App.Text.MigrationProgressForm()
        HandConnection(progress)
        ListUpdaterRunTests.RunToTheEnd(progress)

        Using context As New ClientContext(SiteUrl)
            For Each expected As String() In {New String() {"plan.txt", "the plan", "Approved"}, New String() {"notes.txt", "some notes", "Draft"}}
                Dim file As Microsoft.SharePoint.Client.File = context.Web.GetFileByServerRelativeUrl("/sites/folders/Docs/" & expected(0))
                Dim content As ClientResult(Of Stream) = file.OpenBinaryStream()
                Dim item As ListItem = file.ListItemAllFields
                context.Load(item)
                context.ExecuteQuery()
                Using reader As New StreamReader(content.Value)
                    Assert.Equal(expected(1), reader.ReadToEnd())
                End Using
                Assert.Equal(expected(2), CStr(item("Status")))
            Next
        End Using
        Assert.Empty(Directory.GetFiles(source))
    End Sub

End Class
