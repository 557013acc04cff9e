Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Pelvera.Windows.Application.Data
Imports Pelvera.XPlica.UIManagement

' Job 3 of the migrator UI (039) from the start (starts/ListUpdater, Startup.Migrator.vb: "activity <task> <task type>
' <run's activity log folder>"), behind its licence check (Startup.Run): the task activity viewer of a run in its window
' Dialogs.ActivityLogViewerDialog, and its Save command (OpenXml). The run's statistics file is written under the names
' the viewer reads it by (placeholders: no runner of the first commit writes it under these).
Public Class MigratorActivityViewerStartTests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "MigratorUI.Tests", Guid.NewGuid().ToString("N"))

    Private ReadOnly _workingDirectory As String = Environment.CurrentDirectory

    Public Sub New()
        ' Save sets the working directory to the user's data folder (035 TaskManagerBase.CommonUserDataPath): one of this
        ' test's own, made as an installed program has it.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(_folder, "user"))
        Directory.CreateDirectory(Pelvera.XPlica.TaskManagerBase.CommonUserDataPath)
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = Path.GetTempPath()
    End Sub

    ' The window shows the named run with a tab per activity page; Save writes the run's statistics (one row per source,
    ' then the totals) to the workbook's first sheet.
    <Fact>
    Public Sub ActivityVerbShowsTheRunAndSavesItsStatisticsToAWorkbook()
        Dim runFolder As String = Path.Combine(_folder, "ActivityJob3", "Run1")
        Directory.CreateDirectory(runFolder)
        Dim statistics As New XElement("Items")
        For Each source As String In {"http://src/sites/a", "http://src/sites/b"}
            Dim item As New XElement("Item", New XAttribute(XMLValues.Source, source), New XAttribute(XMLValues.Destination, source.Replace("src", "dst")))
            For Each count As String In {XMLValues.RecordsCreated, XMLValues.RecordsUpdated, XMLValues.RecordsUnchanged, XMLValues.DocumentsCreated, XMLValues.DocumentsUpdated, XMLValues.DocumentsUnchanged,
                                         XMLValues.FoldersCreated, XMLValues.FoldersUpdated, XMLValues.FoldersUnChanged, XMLValues.WebPartsCreated, XMLValues.WebPartsUpdated, XMLValues.WebPartsUnChanged}
                item.Add(New XAttribute(count, "1"))
            Next
            statistics.Add(item)
        Next
        statistics.Save(Path.Combine(runFolder, XPlicaTaskConstants.TaskStatisticsResultFileName))
        Dim workbook As String = Path.Combine(_folder, "activity.xlsx")

        Dim taskName As String = Nothing
        Dim tabs As String() = Nothing
        Dim ticks As Integer = 0
        Dim saved As String = Nothing
        Dim dialogTimer As New Timer With {.Interval = 200}
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       Dim window As Pelvera.XPlica.UIManagement.Dialogs.ActivityLogViewerDialog = Application.OpenForms.OfType(Of Pelvera.XPlica.UIManagement.Dialogs.ActivityLogViewerDialog)().FirstOrDefault()
                                       If window Is Nothing Then Return
                                       ticks += 1
                                       If ticks = 1 Then
                                           ' No window manager under Xvfb: the window's activation (which loads it) is raised here.
                                           GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(window, New Object() {EventArgs.Empty})
                                           Return
                                       End If
                                       ' A page loads behind the window's progress dialog: wait until it is gone.
                                       If Application.OpenForms.OfType(Of Pelvera.Windows.Application.UI.ProcessStatusDialog)().Any() AndAlso ticks < 50 Then Return
                                       timer.Stop()
                                       Try
                                           taskName = window.txtTaskName.Text
                                           tabs = window.TaskActivityPageContainer.TabPages.Cast(Of TabPage)().Select(Function(page) page.Text).ToArray()
                                           ' The Save command: its file dialog (Mono's own dialog form) answered from a timer of its
                                           ' message loop with the workbook's path, then its Save button.
                                           Dim dialog As SaveFileDialog = window.ActivitySaveFileDialog
                                           dialog.InitialDirectory = _folder
                                           AddHandler dialogTimer.Tick, Sub()
                                                                            Dim nameBox As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog), ComboBox)
                                                                            If nameBox Is Nothing OrElse Not nameBox.Visible Then Return
                                                                            dialogTimer.Stop()
                                                                            nameBox.Text = workbook
                                                                            CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog), Button).PerformClick()
                                                                        End Sub
                                           dialogTimer.Start()
                                           window.SaveButton.PerformClick()
                                           saved = dialog.FileName
                                       Finally
                                           window.DialogResult = DialogResult.Cancel
                                       End Try
                                   End Sub
            timer.Start()
            Assert.True(ListUpdater.Startup.Run({"activity", "ActivityJob3", "Default", runFolder}))
        End Using
        dialogTimer.Dispose()

        Assert.Equal("ActivityJob3", taskName)
        Assert.Equal(8, tabs.Length)
        Dim errorMessage As String = Nothing
        Assert.Equal(workbook, saved)
        Dim sheet As DataTable = OpenXmlManager.GetExtractedMetadataTable(workbook, OpenXmlManager.Getsheets(workbook)(0), errorMessage)
        Dim sources As String() = sheet.Rows.Cast(Of DataRow)().Select(Function(row) CStr(row(0))).ToArray()
        Assert.Contains("http://src/sites/a", sources)
        Assert.Contains("http://src/sites/b", sources)
        Assert.Contains("http://dst/sites/b", sheet.Rows.Cast(Of DataRow)().Select(Function(row) CStr(row(1))))
        ' No run folder, no window.
        Assert.False(ListUpdater.Startup.Run({"activity", "ActivityJob3", "Default", Path.Combine(_folder, "NoRun")}))
        ' No folder argument, no window either (not the wizard for a new task): a window that opens is closed and noted.
        Dim opened As Boolean
        Using guard As New Timer With {.Interval = 500}
            AddHandler guard.Tick, Sub()
                                       For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                           opened = True
                                           form.DialogResult = DialogResult.Abort
                                       Next
                                   End Sub
            guard.Start()
            Assert.False(ListUpdater.Startup.Run({"activity", "ActivityJob3", "Default"}))
            Assert.False(ListUpdater.Startup.Run({"reimport", "ActivityJob3", "Default"}))
        End Using
        Assert.False(opened)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Nothing)
        Environment.CurrentDirectory = _workingDirectory
        If Directory.Exists(_folder) Then Directory.Delete(_folder, True)
    End Sub

End Class
