' The publish wizard form's members that no file holds, written from TaskWizardForm itself: the navigator it
' declares and never creates (created on Load for the task its Context names: App\ExportTasks\ExportTaskView,
' WebCopyTaskView or BulkWebTaskView by the task's type, over the task's settings and the form's page panel), the
' Finish handler its constructor adds (the task saved once the navigator accepts the finish step), and the title of
' its help message.
Namespace TaskWizards

Partial Public Class TaskWizardForm

    ''' <summary>
    ''' Finish: the dialog closes with OK once the navigator accepts the finish step (the page validates and saves).
    ''' </summary>
    Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Navigator.Navigate(WizardNavigationTypes.Finish) Then
            ' Saved with its schedule and filters, as the migrator's task wizard saves its task (LibraryTaskWizard).
            taskSettings.Save(True, True, False)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' The task the Context names (saved, or new of its type) is edited in the page panel by the navigator of its type,
    ''' chosen as the migrator's task wizard chooses its own (LibraryTaskWizard.OnLoad): "Default" the export task
    ''' navigator (and the export-via-CSV type, the one whose task has the items table that this navigator's content page
    ''' edits: 018 ExportItemsDataFile), "BatchTask" the web copy navigator, any other type the bulk navigator; the first
    ''' page is shown.
    ''' </summary>
    Private Sub TaskWizardForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        taskSettings = Pelvera.XPlica.Exporting.Model.TaskSettings.CreateInstance(Context.TaskName, Context.TaskType)
        Select Case Context.TaskType
            Case "Default", Pelvera.XPlica.Exporting.XPlicaListManagement15.XPlicaTaskType.ExportOperationViaCSV
                Navigator = New App.ExportTasks.ExportTaskView(ContainerPanel, taskSettings)
            Case "BatchTask"
                Navigator = New App.ExportTasks.WebCopyTaskView(ContainerPanel, taskSettings)
            Case Else
                Navigator = New App.ExportTasks.BulkWebTaskView(ContainerPanel, taskSettings)
        End Select
        Navigator.StartNavigation()
    End Sub

End Class

End Namespace

Namespace MessageResourcesNamespace

    Partial Friend NotInheritable Class MessageResources

        Public Shared ReadOnly Property HelpTitle() As String
            Get
                Return NameOf(HelpTitle)
            End Get
        End Property

    End Class

End Namespace
