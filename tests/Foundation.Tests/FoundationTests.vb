Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports TextReader = Pelvera.Windows.Application.Data.TextReader
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Windows.Application.UI
Imports Xunit

' The log file name and the dialogs are process-wide state, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FoundationTests
    Implements IDisposable

    Private ReadOnly _folder As String
    Private ReadOnly _previousDirectory As String

    Public Sub New()
        _folder = Path.Combine(Path.GetTempPath(), "foundation-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        ' The log file name comes from the string table and is relative: keep it in the test folder.
        _previousDirectory = Environment.CurrentDirectory
        Environment.CurrentDirectory = _folder
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "Foundation"
        writer.ProductLongName = "Foundation Tests"
        writer.ProductVersion = "1.0"
        writer.ErrorLogPath = _folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.CurrentDirectory = _previousDirectory
        Try
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub

    Private ReadOnly Property LogFile() As String
        Get
            Return Path.Combine(_folder, ErrorLog.ActiveErrorLogWriter.ErrorLogFile)
        End Get
    End Property

#Region " Job 1: error log "

    <Fact>
    Public Sub WriteToLog_AppendsAnEntryToTheLogFile()
        Dim writer As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
        Dim linesBefore As Integer = File.ReadAllLines(LogFile).Length

        Assert.True(writer.WriteToLog("FoundationTests", "WriteToLog", "first entry"))
        Assert.True(writer.WriteToLog("FoundationTests", "WriteToLog", New InvalidOperationException("second entry")))

        Assert.Equal(linesBefore + 2, File.ReadAllLines(LogFile).Length)
    End Sub

#End Region

#Region " Job 2: CSV metadata through the text reader "

    <Fact>
    Public Sub GetCSVMetadataTable_ReadsHeaderAndQuotedFields()
        Dim csv As String = Path.Combine(_folder, "metadata.csv")
        File.WriteAllText(csv, "Name,Title,Tags" & Environment.NewLine &
                               "a.txt,First,""red,blue""" & Environment.NewLine &
                               "b.txt,""Say """"hi"""""",green" & Environment.NewLine)
        Dim message As String = Nothing

        Dim count As Integer = TextReader.GetFileLinesCount(csv, message)
        Dim table As DataTable = TextReader.GetCSVMetadataTable(csv, ",", 1, count, message)

        Assert.Equal(String.Empty, message)
        Assert.Equal(New String() {"Name", "Title", "Tags"}, table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal(2, table.Rows.Count)
        Assert.Equal("red,blue", table.Rows(0)("Tags"))
        Assert.Equal("Say ""hi""", table.Rows(1)("Title"))
        Assert.Equal("green", table.Rows(1)("Tags"))
    End Sub

    <Fact>
    Public Sub GetCSVMetadataTable_IntoCallersTable_FillsShortRowsFromTheSecondColumn()
        Dim csv As String = Path.Combine(_folder, "short.csv")
        File.WriteAllText(csv, "Name,Title,Tags" & Environment.NewLine & "a.txt,First" & Environment.NewLine & "b.txt,Second,x")
        Dim table As New DataTable()
        Dim message As String = Nothing

        TextReader.GetCSVMetadataTable(csv, ",", table, message)

        Assert.Equal(2, table.Rows.Count)
        Assert.Equal(DBNull.Value, table.Rows(0)("Name"))
        Assert.Equal("a.txt", table.Rows(0)("Title"))
        Assert.Equal("First", table.Rows(0)("Tags"))
        Assert.Equal("x", table.Rows(1)("Tags"))
    End Sub

    <Fact>
    Public Sub GetCSVMetadataTable_HeaderNamingAColumnThreeTimes_KeepsEveryColumnAndRow()
        Dim csv As String = Path.Combine(_folder, "repeated.csv")
        File.WriteAllText(csv, "Tag,Tag,Tag" & Environment.NewLine & "a,b,c" & Environment.NewLine)
        Dim message As String = Nothing

        Dim table As DataTable = TextReader.GetCSVMetadataTable(csv, ",", 1, TextReader.GetFileLinesCount(csv, message), message)

        Assert.Equal(3, table.Columns.Count)
        Assert.Equal("c", table.Rows(0)(2))
    End Sub

    <Fact>
    Public Sub GetCSVMetadataTable_TabDelimitedRowStartingWithAnEmptyField_KeepsItsColumns()
        Dim tsv As String = Path.Combine(_folder, "tabs.txt")
        File.WriteAllText(tsv, "Name" & vbTab & "Title" & Environment.NewLine & vbTab & "First" & Environment.NewLine)
        Dim message As String = Nothing

        Dim table As DataTable = TextReader.GetCSVMetadataTable(tsv, vbTab, 1, TextReader.GetFileLinesCount(tsv, message), message)

        Assert.Equal("First", table.Rows(0)("Title"))
    End Sub

    <Fact>
    Public Sub GetCSVMetadataTable_ReaderAskedForTheSameRowTwice_Returns()
        Dim csv As String = Path.Combine(_folder, "rows.csv")
        File.WriteAllText(csv, "Name,Title" & Environment.NewLine & "a.txt,First" & Environment.NewLine & "b.txt,Second" & Environment.NewLine)
        Dim reader As New TextReader()
        Dim message As String = Nothing
        reader.InitializeReader(csv)
        Try
            reader.GetCSVMetadataTable(csv, ",", 0, message)
            reader.GetCSVMetadataTable(csv, ",", 1, message)

            Dim again As Tasks.Task(Of DataTable) = Tasks.Task.Run(Function() reader.GetCSVMetadataTable(csv, ",", 1, message))

            Assert.True(again.Wait(5000))
            Assert.Equal(1, again.Result.Rows.Count)
        Finally
            reader.CloseReader()
        End Try
    End Sub

    <Fact>
    Public Sub GetCSVMetadataTable_MissingFile_ReportsTheErrorAndLogsIt()
        Dim message As String = Nothing
        Dim linesBefore As Integer = File.ReadAllLines(LogFile).Length

        Dim table As DataTable = TextReader.GetCSVMetadataTable(Path.Combine(_folder, "missing.csv"), ",", 1, 10, message)

        Assert.NotEqual(String.Empty, message)
        Assert.Equal(0, table.Rows.Count)
        Assert.Equal(linesBefore + 1, File.ReadAllLines(LogFile).Length)
    End Sub

#End Region

#Region " Job 4: macro builder "

    Private Shared Function Fields() As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{"Title", "Document title"}, {"Author", "Created by"}}
    End Function

    Private Shared Function Find(Of T As Control)(ByVal form As Form, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub MacroBuilderDialog_InsertsTwoFieldsIntoResult()
        Using dialog As New MacroBuilderDialog("Build the file name", String.Empty, Fields())
            dialog.Show()
            Windows.Forms.Application.DoEvents()
            Dim view As ListView = Find(Of ListView)(dialog, "MacrotionaryView")
            Dim insert As Button = Find(Of Button)(dialog, "InsertButton")

            view.Items(0).Focused = True
            insert.PerformClick()
            view.Items(1).Focused = True
            insert.PerformClick()
            Find(Of Button)(dialog, "OKButton").PerformClick()

            ' The view is sorted, so Author comes first; each field is wrapped in the product's
            ' macro braces (My.Resources).
            Dim texts As New Resources.ResourceManager("ik", GetType(MacroBuilderDialog).Assembly)
            Dim open As String = texts.GetString("resDollarBrace")
            Dim close As String = texts.GetString("resCloseBrace")
            Assert.Equal(open & "Author" & close & open & "Title" & close, dialog.Result)
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub MacroBuilderDialog_EmptyResultIsRefusedWhenItCannotBeEmpty()
        Using dialog As New MacroBuilderDialog("Build the file name", "   ", Fields())
            dialog.CanResultBeEmpty = False
            dialog.Show()
            Windows.Forms.Application.DoEvents()
            Dim shownMessage As String = Nothing
            ' The refusal is a modal message box: close it from a timer on the UI thread.
            Using closer As New Windows.Forms.Timer()
                closer.Interval = 100
                AddHandler closer.Tick, Sub()
                                            For Each open As Form In Windows.Forms.Application.OpenForms.Cast(Of Form)().ToArray()
                                                If open IsNot dialog Then
                                                    shownMessage = open.Text
                                                    open.Close()
                                                End If
                                            Next
                                        End Sub
                closer.Start()
                Find(Of Button)(dialog, "OKButton").PerformClick()
                closer.Stop()
            End Using

            ' The message box carries the product name as its caption.
            Assert.Equal("Foundation", shownMessage)
            Assert.Equal(DialogResult.None, dialog.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub MacroBuilderDialog_EmptyResultIsAcceptedWhenItCanBeEmpty()
        Using dialog As New MacroBuilderDialog("Build the file name", String.Empty, Fields())
            dialog.CanResultBeEmpty = True
            dialog.Show()
            Windows.Forms.Application.DoEvents()

            Find(Of Button)(dialog, "OKButton").PerformClick()

            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.Equal(String.Empty, dialog.Result)
        End Using
    End Sub

#End Region

#Region " Job 5: schedule "

    <Fact>
    Public Sub SaveScheduleSettings_StoresTheJobInTheScheduler()
        Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, _folder)
        ScheduleTaskSettings.AssociateProductScheduleHandle("VSSSCHEDULEMGR.JobScheduler", "VSSSCHEDULEMGRLIB_1286")
        ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = Path.Combine(_folder, "TaskRunner.exe")
        Try
            Dim settings As New ScheduleTaskSettings("Nightly export", 1)
            settings.EnableSchedule = True
            settings.ScheduleRunType = ScheduleTaskRunType.RunWeekly
            settings.WeeksInterval = 2
            settings.SelectedWeekDays = "MON,FRI"
            settings.StartDate = New Date(2030, 1, 15).ToShortDateString()
            settings.StartTime = "22:30"
            settings.IsRepeated = True
            settings.RepeatedDuration = 60
            settings.RepeatedCount = 240

            settings.SaveScheduleSettings()

            ' Load it back through a new scheduler object, which reads the scheduler's store.
            Dim scheduler As Object = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            scheduler.Connect = "VSSSCHEDULEMGRLIB_1286"
            Dim job As Object = scheduler.GetTask("Nightly export")
            Dim trigger As Object = job.GetTrigger(1)
            Dim weeks As Object = Nothing, days As Object = Nothing
            trigger.GetWeekly(weeks, days)
            Dim duration As Object = Nothing, interval As Object = Nothing, stopAtEnd As Object = Nothing
            trigger.GetRepetitionPattern(duration, interval, stopAtEnd)

            Assert.Equal(CInt(ScheduleTaskRunType.RunWeekly), CInt(trigger.Type))
            Assert.Equal(2, CInt(weeks))
            Assert.Equal("MON,FRI", CStr(days))
            Assert.Equal("22:30", CStr(trigger.StartTime))
            Assert.Equal(60, CInt(duration))
            Assert.Equal(240, CInt(interval))
            Assert.Contains(ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath, CStr(job.Comment))
            Assert.Contains("Nightly export", CStr(job.Parameters))
        Finally
            ScheduleTaskSettings.ResetToDefaultScheduleHandle()
            Environment.SetEnvironmentVariable(VSSSCHEDULEMGR.JobScheduler.StoreVariable, Nothing)
        End Try
    End Sub

#End Region

#Region " Job 6: progress dialog "

    <Fact>
    Public Sub ProcessStatusUpdater_ShowsProgressAndClosesOnCancel()
        Dim updater As New ProcessStatusUpdater(True)
        Dim shownText As String = Nothing
        Dim shownPercent As Integer = -1
        Dim cancelled As Boolean = False

        AddHandler updater.ProcessStart,
            Sub(sender As Object, e As ProcessStartEventArgs)
                updater.CanCancel = True
                updater.OnProcessStatusUpdate("Copying files", 40)
                Dim dialog As Form = updater.UpdaterUI
                dialog.Invoke(Sub()
                                  Dim label As Label = dialog.Controls.Cast(Of Control)().SelectMany(Function(c) AllControls(c)).OfType(Of Label)().First()
                                  Dim bar As ProgressBar = dialog.Controls.Cast(Of Control)().SelectMany(Function(c) AllControls(c)).OfType(Of ProgressBar)().First()
                                  shownText = label.Text
                                  shownPercent = bar.Value
                                  dialog.Controls.Cast(Of Control)().SelectMany(Function(c) AllControls(c)).OfType(Of Button)().First().PerformClick()
                              End Sub)
                Dim waited As Integer = 0
                While Not updater.IsCancelRequested AndAlso waited < 5000
                    Thread.Sleep(20)
                    waited += 20
                End While
                cancelled = updater.IsCancelRequested
            End Sub

        updater.StartProcess(Nothing, "copy", Nothing)

        Assert.Equal("Copying files", shownText)
        Assert.Equal(40, shownPercent)
        Assert.True(cancelled)
        Assert.Null(updater.UpdaterUI)
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return New Control() {parent}.Concat(parent.Controls.Cast(Of Control)().SelectMany(Function(c) AllControls(c)))
    End Function

    <Fact>
    Public Sub QuotingKeepsTheValueAndDoublesItsOwnQuotes()
        ' A filter or a delimited log cell built through the project's format resources keeps its value.
        Assert.Equal("'O''Neil'", Pelvera.Windows.Application.Text.StringFormat.Quotes("O'Neil"))
        Assert.Equal("""say """"hi""""""", Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes("say ""hi"""))
    End Sub

#End Region

End Class
