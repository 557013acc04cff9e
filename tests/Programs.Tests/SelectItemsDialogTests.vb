Imports System.Reflection
Imports Pelvera.Dockit
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' Job 5 of the importer: picking the items of a task in 027's SelectItemsDialog. The dialog is shown for a task and its
''' destination web (Shown builds the source roots and the destination tree), a folder typed into the source path box
''' becomes a favourite, the destination is typed, and Add puts the folder into the task's items under the library
''' found for that destination; closing stops its enumeration.
''' </summary>
Public Class SelectItemsDialogTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "select-items-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_root)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As DateTime = DateTime.Now.AddSeconds(20)
        While Not condition() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub PickedFolderGoesIntoTheTaskUnderTheChosenLibrary()
        Dim source As String = Path.Combine(_root, "share", "Reports")
        Directory.CreateDirectory(source)
        System.IO.File.WriteAllText(Path.Combine(source, "summary.txt"), "the summary")
        Const siteUrl As String = "http://127.0.0.1/sites/importer"
        Dim library As New RemoteList() With {.Title = "Shared Documents", .ID = Guid.NewGuid(), .Url = siteUrl & "/Shared Documents"}
        Dim web As New Web() With {.Url = siteUrl}
        web.Lists.Add(library)
        ' A file-system import task (the type whose items are keyed by source and destination), its items kept in memory.
        Dim task As New TaskSettings("", Res.TASK_COMMAND_LINE)
        task.TaskName = "PickItems"
        task.Site.URL = siteUrl
        task.IsPagewiseWork = True

        Using dialog As New SelectItemsDialog()
            dialog.Tasksettings = task
            dialog.Web = web
            dialog.Show()
            Dim destinationTree As TreeView = Find(Of TreeView)(dialog, "DestinationTreeView")
            WaitFor(Function() destinationTree.Nodes.Count > 0)
            ' Shown: the destination web and its library, the source roots.
            Assert.Equal(library.Title, destinationTree.Nodes(0).Nodes(0).Text)
            Dim sourceTree As TreeView = Find(Of TreeView)(dialog, "SourceTreeView")
            Assert.NotEmpty(sourceTree.Nodes)

            ' The source folder typed and entered: a favourite of the task, selected.
            Dim pathBox As TextBox = Find(Of TextBox)(dialog, "SourcePathTextBox")
            pathBox.Text = source
            GetType(Control).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(pathBox, New Object() {New KeyEventArgs(Keys.Enter)})
            Assert.Equal(source, CStr(sourceTree.SelectedNode.Tag))
            Assert.Contains(source, task.DockitFavorites.FavoritesLocation())

            ' The destination chosen and typed (a folder of the library), then Add.
            destinationTree.SelectedNode = destinationTree.Nodes(0).Nodes(0)
            Find(Of TextBox)(dialog, "DestinationURLTextBox").Text = library.Url & "/2024"
            Find(Of Button)(dialog, "Add_Button").PerformClick()
            WaitFor(Function() task.ItemsToImport.ContentTable.Rows.Count > 0)

            Dim item As DataRow = task.ItemsToImport.ContentTable.Rows(0)
            Assert.Equal(source, CStr(item(3)))
            Assert.Equal(library.Url & "/2024", CStr(item(4)))
            Assert.Equal(library.ID.ToString(), CStr(item(11)))
            Assert.Equal(library.Title, CStr(item(12)))
            dialog.Close()
        End Using
    End Sub

End Class
