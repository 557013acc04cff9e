' Missing viewer of a run's activity log, written from its callers (history form, task manager).
Imports System.IO

''' <summary>An activity log file.</summary>
Public Class ActivityLogFile
    Implements IActivityLogViewer

    Public Sub New(ByVal logPath As String)
        Me.LogPath = logPath
    End Sub

    Public ReadOnly Property LogPath As String

    Public Function ReadText() As String
        Return If(File.Exists(LogPath), File.ReadAllText(LogPath), "")
    End Function
End Class

''' <summary>Shows the run that the controller points at and its activity log; next/previous move through the runs.</summary>
Public Class ActivityLogViewerForm
    Inherits Form

    Private ReadOnly controller As IActionHandler
    Private ReadOnly details As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill}
    Private ReadOnly previousButton As New Button With {.Text = "<", .Dock = DockStyle.Left}
    Private ReadOnly nextButton As New Button With {.Text = ">", .Dock = DockStyle.Right}

    Public Sub New(ByVal controller As IActionHandler, ByVal viewer As IActivityLogViewer)
        Me.controller = controller
        Dim buttons As New Panel With {.Dock = DockStyle.Bottom, .Height = 28}
        buttons.Controls.Add(previousButton)
        buttons.Controls.Add(nextButton)
        Controls.Add(details)
        Controls.Add(buttons)
        AddHandler previousButton.Click, Sub() If controller.DoPrevious() Then ShowRun(New ActivityLogFile(controller.ActivityLogPath))
        AddHandler nextButton.Click, Sub() If controller.DoNext() Then ShowRun(New ActivityLogFile(controller.ActivityLogPath))
        ShowRun(TryCast(viewer, ActivityLogFile))
    End Sub

    Private Sub ShowRun(ByVal log As ActivityLogFile)
        Text = controller.TaskName
        details.Text = String.Join(Environment.NewLine, controller.StartTime, controller.EndTime, controller.ElapsedTime, controller.Remarks, If(log Is Nothing, "", log.ReadText()))
        previousButton.Enabled = controller.CanMovePrevious()
        nextButton.Enabled = controller.CanMoveNext()
        controller.SetFlagAsRead()
    End Sub
End Class
