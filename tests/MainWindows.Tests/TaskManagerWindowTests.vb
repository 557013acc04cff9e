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

End Class
