Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement

' Job 4 of the migrator UI (039): the re-import of a run's failed entries from the start (starts/ListUpdater,
' Startup.Migrator.vb: "reimport <task> <task type> <history folder>"), behind its licence check (Startup.Run). The run's
' records are written as 018's runner writes them (035 XMLWriter: one Item per source entry, its totals and then its
' counts). The program data root is a folder of this test's own.
Public Class ReimportFailedItemsTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", _folder)
        ' Task settings read their schedule from the scheduler; its jobs stay in the test's folder.
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", _folder)
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    ' The list shows the entries with errors or unprocessed content (not the one the run completed); unticking one and
    ' OK saves the task's re-import file with the other only, and marks the task a re-import.
    <Fact>
    Public Sub ReimportListsTheFailedEntriesAndOkSavesTheTicked()
        Dim task As TaskSettings = TaskSettings.CreateInstance("ReimportJob4", "Default")
        Assert.True(task.Save(True, True, False))
        Dim historyPath As String = Path.Combine(_folder, "History")
        Directory.CreateDirectory(historyPath & task.HistoryFolderName)
        Dim records As String = historyPath & task.HistoryFolderName & task.ReimportCsvFileName
        Pelvera.XPlica.XMLWriter.CreateXML(records, 1, "http://src/sites/a", "http://dst/sites/a", 2048, 1, 2, 10, "Web", "")
        Pelvera.XPlica.XMLWriter.UpdateXML(records, 1, "", "", 0, 0, 0, 1, 0, 0, 0, 2, 0, 3, 0, 7, 0, 1024)
        Pelvera.XPlica.XMLWriter.CreateXML(records, 2, "http://src/sites/b", "http://dst/sites/b", 512, 1, 1, 5, "Web", "")
        Pelvera.XPlica.XMLWriter.UpdateXML(records, 2, "", "", 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0, 5, 0, 512)
        Pelvera.XPlica.XMLWriter.CreateXML(records, 3, "http://src/sites/c", "http://dst/sites/c", 256, 0, 1, 4, "List", "")
        Pelvera.XPlica.XMLWriter.UpdateXML(records, 3, "", "", 0, 0, 0, 0, 0, 0, 0, 1, 0, 1, 0, 2, 0, 128)
        ' The run's error log, which OK copies into the task's re-import staging area.
        File.WriteAllText(historyPath & task.HistoryFolderName & task.ReimportActivityErrorsFileName, String.Empty)

        Dim listed As New List(Of String)
        Dim errors As String = Nothing
        ' A message over the dialog (OK's save failed) is closed, so that the test fails instead of waiting.
        Dim closer As New Timer With {.Interval = 500}
        AddHandler closer.Tick, Sub()
                                    For Each message As Form In Application.OpenForms.Cast(Of Form)().Where(Function(open) Not TypeOf open Is ReImportFilter AndAlso Not TypeOf open Is Pelvera.Windows.Application.UI.ProcessStatusDialog).ToArray()
                                        message.Close()
                                    Next
                                End Sub
        ' The dialog is modal: once it is up, the test works it from a timer of the same message loop.
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   ' The dialog loads its list behind a progress dialog of its own: the test waits for it.
                                   Dim filter As ReImportFilter = Application.OpenForms.OfType(Of ReImportFilter)().SingleOrDefault()
                                   If filter Is Nothing OrElse Not filter.Visible OrElse Application.OpenForms.OfType(Of Pelvera.Windows.Application.UI.ProcessStatusDialog)().Any() Then Return
                                   timer.Stop()
                                   Try
                                       Dim grid As DataGridView = DirectCast(filter.Controls.Find("ItemsDataGridView", True)(0), DataGridView)
                                       For Each row As DataGridViewRow In grid.Rows
                                           listed.Add(CStr(row.Cells("Source").Value))
                                       Next
                                       errors = CStr(grid.Rows(0).Cells("Errors").Value)
                                       ' A click on the third entry's box unticks it (the grid's own click handler).
                                       Dim onClick As MethodInfo = GetType(DataGridView).GetMethod("OnCellContentClick", BindingFlags.Instance Or BindingFlags.NonPublic)
                                       onClick.Invoke(grid, {New DataGridViewCellEventArgs(grid.Columns("DoesInclude").Index, 1)})
                                       closer.Start()
                                       DirectCast(filter.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                   Finally
                                       If filter.DialogResult = DialogResult.None Then filter.DialogResult = DialogResult.Abort
                                   End Try
                               End Sub
        ' Mono's image cell can't format an Icon (the rows' view icon, ReImportFilter.vb:274-276): painting that cell
        ' throws, which would end the message loop; the rows themselves stay.
        Dim paintFailure As Threading.ThreadExceptionEventHandler = Sub(sender, e) If Not TypeOf e.Exception Is InvalidCastException Then Throw e.Exception
        AddHandler Application.ThreadException, paintFailure
        timer.Start()
        Dim saved As Boolean = ListUpdater.Startup.Run({"reimport", "ReimportJob4", "Default", historyPath})
        timer.Dispose()
        closer.Dispose()
        RemoveHandler Application.ThreadException, paintFailure

        Assert.Equal({"http://src/sites/a", "http://src/sites/c"}, listed)
        Assert.Equal("0/0/3", errors)
        Assert.True(saved)
        Dim reimportFile As String() = File.ReadAllLines(task.TaskSettingsReimportCSVFile)
        Assert.Equal(2, reimportFile.Length)
        Assert.Contains("http://src/sites/a", reimportFile(1))
        Assert.True(TaskSettings.CreateInstance("ReimportJob4", "Default").CreatedThroughReimportFeature)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PELVERA_SCHEDULER_STORE", Nothing)
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
