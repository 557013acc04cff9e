Imports Core

' The task manager window of the importer (006 Tasks.MainForm), behind its licence check: the runs
' of a task listed in its log grid and the navigation that the activity-log viewer uses.
Public Class TaskManagerWindowTests

    Public Sub New()
        ' The start sets up the error log before the window; the window's handlers write to it.
        Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
        writer.ErrorLogPath = IO.Path.GetTempPath()
    End Sub

    Private Shared Function NewWindowWithRuns(ByVal ParamArray startTimes As String()) As Tasks.MainForm
        Dim window As New Tasks.MainForm()
        Dim handle As IntPtr = window.LogGrid.Handle
        For Each startTime As String In startTimes
            Dim row As New DataGridViewRow()
            row.CreateCells(window.LogGrid, Nothing, startTime, "end " & startTime, "1:00", "", "", "", "remarks " & startTime, "", Nothing, True)
            row.Tag = "log " & startTime
            ' Unread runs are shown bold.
            row.DefaultCellStyle.Font = New Font(window.LogGrid.Font, FontStyle.Bold)
            window.LogGrid.Rows.Add(row)
        Next
        Return window
    End Function

    <Fact>
    Public Sub SelectingARunLoadsItsValuesAndNextMovesTowardTheFirstRow()
        Using window As Tasks.MainForm = NewWindowWithRuns("08:00", "09:00", "10:00")
            Dim host As IActionHost = window
            window.LogGrid.CurrentCell = window.LogGrid.Rows(2).Cells(1)

            Assert.Equal("10:00", host.StartTime)
            Assert.Equal("remarks 10:00", host.Remarks)
            Assert.Equal("log 10:00", CType(window, IActivityLogDialog).ActivityLogPath)
            Assert.True(host.Unlock)
            Assert.True(host.Unread)

            Assert.True(host.CanMoveNext())
            Assert.True(host.DoNext())
            Assert.Equal("09:00", host.StartTime)
            Assert.True(host.DoNext())
            Assert.Equal("08:00", host.StartTime)
            Assert.False(host.CanMoveNext())
            Assert.False(host.DoNext())
        End Using
    End Sub

    <Fact>
    Public Sub SettingABlankAnnotationUsesTheCurrentUser()
        Using window As New Tasks.MainForm()
            Dim handle As IntPtr = window.TaskGrid.Handle
            Dim row As New DataGridViewRow()
            row.CreateCells(window.TaskGrid, Nothing, "task", "", Nothing)
            row.Tag = New FileEntry()
            window.TaskGrid.Rows.Add(row)
            window.TaskGrid.Rows(0).Selected = True

            window.Annotation = "  "

            Assert.EndsWith(Environment.UserName, window.Annotation)
            Assert.Equal(window.Annotation, CType(window.TaskGrid.Rows(0).Tag, FileEntry).Annotation)
        End Using
    End Sub

    ''' <summary>Runs code on the first open dialog of a type once the window's command has shown it modally.</summary>
    Private Shared Sub OnDialogShown(Of T As Form)(ByVal action As Action(Of T))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms
                                       If TypeOf open Is T AndAlso open.Visible Then
                                           timer.Stop()
                                           Try
                                               action(CType(open, T))
                                           Finally
                                               open.Close()
                                           End Try
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function FindControl(ByVal parent As Control, ByVal name As String) As Control
        Return parent.Controls.Find(name, True)(0)
    End Function

    <Fact>
    Public Sub ViewingARunOpensTheActivityLogDialogOnItAndItsNextButtonMovesToTheEarlierRun()
        Using window As Tasks.MainForm = NewWindowWithRuns("08:00", "09:00", "10:00")
            window.LogGrid.CurrentCell = window.LogGrid.Rows(2).Cells(1)
            Dim shownStart As String = Nothing
            Dim shownRemarks As String = Nothing
            Dim startAfterNext As String = Nothing
            OnDialogShown(Of SharePointConnection.ActivityLogDialog)(
                Sub(dialog)
                    ' The dialog fills its header when it is first activated; under Xvfb no window manager
                    ' activates it, so the activation is raised here.
                    GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, New Object() {EventArgs.Empty})
                    shownStart = FindControl(dialog, "txtStartTime").Text
                    shownRemarks = FindControl(dialog, "txtRemarks").Text
                    CType(FindControl(dialog, "cmdNext"), Button).PerformClick()
                    startAfterNext = FindControl(dialog, "txtStartTime").Text
                End Sub)

            window.DoAction(Tasks.Resources2.Action06())

            Assert.Equal("10:00", shownStart)
            Assert.Equal("remarks 10:00", shownRemarks)
            Assert.Equal("09:00", startAfterNext)
            ' The dialog marks the run it showed as read: its row is no longer bold.
            Assert.False(window.LogGrid.Rows(1).InheritedStyle.Font.Bold)
        End Using
    End Sub

End Class
