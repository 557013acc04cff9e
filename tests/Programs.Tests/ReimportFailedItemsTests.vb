Imports System.Reflection
Imports System.Xml.Linq
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing.ProcessManagement
Imports Pelvera.Windows.Application.Logging
Imports Names = Pelvera.Dockit.Importing.Model.LocalizableString

''' <summary>
''' Job 7 of the importer, the re-import of a run's failed items: 027's re-import filter (ReImportFilter) on a saved task
''' and the folder of its earlier run lists the items of the run's item index (010's OldTaskSettings.ReimportItems), an
''' item is unticked, and OK saves the choice with the task (its re-import list and file, the copied activity file).
''' </summary>
Public Class ReimportFailedItemsTests
    Implements IDisposable

    Private Const TaskName As String = "ReimportShare"
    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "reimport-items-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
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

    ''' <summary>An entry of the run's item index, with the attributes ItemsToReimport.Read reads.</summary>
    Private Shared Function Change(ByVal index As Integer, ByVal source As String, ByVal destination As String, ByVal modified As Integer, ByVal notFound As Integer) As XElement
        Return New XElement(Names.ItemIndexChangesElementName,
            New XAttribute(Names.ImportLogSourceIndex, index),
            New XAttribute(Names.ItemIndexSourceAttributeName, source),
            New XAttribute(Names.ItemIndexDestinationAttributeName, destination),
            New XAttribute(Names.ItemIndexChangeIndexAttributeName, index),
            New XAttribute(Names.ItemIndexFileIndexAttributeName, 1),
            New XAttribute(Names.ItemIndexModifiedAttributeName, modified),
            New XAttribute(Names.ItemIndexRemovedAttributeName, 0),
            New XAttribute(Names.ItemIndexRenamedAttributeName, 0),
            New XAttribute(Names.ItemIndexAddedAttributeName, 0),
            New XAttribute(Names.ItemIndexErrorNotFoundAttributeName, notFound),
            New XAttribute(Names.ItemIndexErrorCheckedOutAttributeName, 0),
            New XAttribute(Names.ReImportEntryResultAttributeName, "Failed"),
            New XAttribute(Names.ReImportEntryRemarksAttributeName, "not found"),
            New XAttribute(Names.ImportLogFileSize, 2),
            New XAttribute(Names.ItemIndexCreationTimeAttributeName, 0),
            New XAttribute(Names.ItemIndexErrorTypeAttributeName, ""),
            New XAttribute(Names.ItemIndexCommentsAttributeName, ""),
            New XAttribute(Names.ItemIndexErrorDescription, ""))
    End Function

    <Fact>
    Public Sub UntickedItemIsLeftOutOfTheSavedReimport()
        Dim created As New TaskSettings("", TaskTypeValue.DocumentMigration)
        created.TaskName = TaskName
        Assert.True(created.Save(True))
        ' The earlier run's folder: its item index and activity files.
        Dim history As String = Path.Combine(Pelvera.DMS.TaskManager.TaskHistoryFolderPath, TaskName)
        Directory.CreateDirectory(history)
        Dim share As String = Path.Combine(_root, "share")
        Directory.CreateDirectory(share)
        Dim reports As String = Path.Combine(share, "reports.txt")
        System.IO.File.WriteAllText(reports, "reports")
        Dim minutes As String = Path.Combine(share, "minutes.txt")
        System.IO.File.WriteAllText(minutes, "minutes")
        Dim library As String = "http://127.0.0.1/sites/importer/Shared Documents"
        Call New XElement("Items", Change(1, reports, library, 2, 1), Change(2, minutes, library, 1, 3)).Save(Path.Combine(history, "ItemDetails.xml"))
        System.IO.File.WriteAllText(Path.Combine(history, "ReimportActivity.csv"), "Index,Status" & vbCrLf & "2,Failed" & vbCrLf)
        System.IO.File.WriteAllText(Path.Combine(history, "ReimportErrorActivity.csv"), "Index,Status" & vbCrLf)

        Dim task As New TaskSettings(TaskName, TaskTypeValue.DocumentMigration)
        Dim result As DialogResult
        Dim listed As New List(Of String)
        Using filter As New Pelvera.Dockit.UIManagement.ReImportFilter(task, history)
            Dim control = Function(name As String) CType(filter.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(filter), Control)
            Dim grid As DataGridView = CType(control("ItemsDataGridView"), DataGridView)
            ' The window is modal: a timer drives it once its items are listed, and ends it if they never are.
            Dim driver As New Timer With {.Interval = 200}
            Dim started As DateTime = DateTime.Now
            AddHandler driver.Tick,
                Sub()
                    If grid.Rows.Count < 2 Then
                        If DateTime.Now - started > TimeSpan.FromSeconds(20) Then
                            driver.Stop()
                            filter.DialogResult = DialogResult.Abort
                        End If
                        Return
                    End If
                    driver.Stop()
                    For Each row As DataGridViewRow In grid.Rows
                        listed.Add(row.Cells("SettingsColumn").Value & "=" & row.Cells("Errors").Value)
                    Next
                    ' A click on the second item's tick, as the grid raises it; then OK.
                    GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic) _
                        .Invoke(grid, New Object() {New DataGridViewCellEventArgs(grid.Columns("DoesIncludeColumn").Index, 1)})
                    CType(control("cmdOK"), Button).PerformClick()
                End Sub
            driver.Start()
            ' Mono's grid can't paint the rows' view icon (an Icon in an image column that doesn't take icons): the
            ' paint's error goes to the program's handler, as 006's start sets one, instead of ending the window.
            Dim paintErrors As New List(Of Exception)
            Dim onThreadException As Threading.ThreadExceptionEventHandler = Sub(o, e) paintErrors.Add(e.Exception)
            AddHandler Application.ThreadException, onThreadException
            result = filter.ShowDialog()
            RemoveHandler Application.ThreadException, onThreadException
        End Using

        Assert.Equal(New String() {reports & "=1", minutes & "=3"}, listed)
        Assert.Equal(DialogResult.OK, result)
        Dim included = task.ReimportItems.ReimportTable.Rows.Cast(Of DataRow)().ToDictionary(Function(row) CStr(row(Names.ImportLogSourcePath)), Function(row) CBool(row(Names.ImportLogDoesInclude)))
        Assert.True(included(reports))
        Assert.False(included(minutes))
        Assert.Equal(3, System.IO.File.ReadAllLines(task.TaskSettingsReimportCSVFile).Length)
        Assert.True(System.IO.File.Exists(task.TaskSettingReimportActivityFile))
        Assert.True(New TaskSettings(TaskName, TaskTypeValue.DocumentMigration).CreatedThroughReimportFeature)
    End Sub

End Class
