' The screen of a task's last validation run (missing from the first commit), written as a plain dialog from its one
' caller, the results viewer's settings page link (TaskActivityViewer.GridLinksAndIcons.vb, NAVIGATE_PREVALIDATE_VIEW): it shows the task,
' the time of the run and the validation record that the runner leaves (TaskRunner's TaskValidation.xml: the task's
' activities, then each library's), read from ActivityLogPath.
Imports System.IO
Imports System.Xml.Linq
Imports Pelvera.Dockit.Importing.Model

Namespace Pelvera.Dockit.UIManagement.Dialogs

    Public Class PrevalidationViewer
        Inherits Form

        Private ReadOnly _runLabel As New Label With {.Dock = DockStyle.Top, .Height = 24, .Name = "RunLabel"}
        Private ReadOnly _activityGridView As New DataGridView With {.Dock = DockStyle.Fill, .Name = "ActivityGridView", .ReadOnly = True,
            .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}

        Public Property TaskName As String
        Public Property TaskType As String
        ''' <summary>The task's items, as the validation read them.</summary>
        Public Property PagewiseReader As IReadPage
        Public Property ItemsToImportMode As Boolean
        ''' <summary>The validation record of the run.</summary>
        Public Property ActivityLogPath As String
        Public Property lastRun As DateTime

        Public Sub New()
            Text = "Prevalidation"
            Size = New Size(640, 420)
            _activityGridView.Columns.Add("Library", "Library")
            _activityGridView.Columns.Add("Activity", "Activity")
            _activityGridView.Columns.Add("Value", "Value")
            Controls.Add(_activityGridView)
            Controls.Add(_runLabel)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            _runLabel.Text = TaskName & " - " & lastRun.ToString()
            If String.IsNullOrEmpty(ActivityLogPath) OrElse Not File.Exists(ActivityLogPath) Then Return
            Dim record As XElement = XElement.Load(ActivityLogPath)
            For Each activity As XElement In record.Elements("Activity")
                _activityGridView.Rows.Add(String.Empty, CStr(activity.Attribute("Name")), activity.Value)
            Next
            For Each library As XElement In record.Elements("Library")
                For Each activity As XElement In library.Elements("Activity")
                    _activityGridView.Rows.Add(CStr(library.Attribute("Name")), CStr(activity.Attribute("Name")), activity.Value)
                Next
            Next
        End Sub

    End Class

End Namespace
