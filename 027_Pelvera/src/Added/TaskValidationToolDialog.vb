' The task validation window ReImportFilter opens from its Validate button (a check run of the re-import task before it
' runs), which no file holds: the built check window SharePointConnection.TaskProgressForm under the name and members
' ReImportFilter calls – the task's saved settings opened as its content source, InitializeTaskValidator = StartTask,
' and the run's name, type, start and end, result text and check folder.
Namespace Pelvera.Dockit.UIManagement
    Public Class TaskValidationToolDialog
        Inherits SharePointConnection.TaskProgressForm

        Public Sub New(ByVal settings As Pelvera.Dockit.Importing.Model.TaskSettings)
            MyBase.New(New ImportModel.ContentSource(settings.TaskName, settings.TaskType))
        End Sub

        ''' <summary>Starts the check of the task; False when it can't run (already running, or sign-in cancelled).</summary>
        Public Function InitializeTaskValidator(ByVal taskName As String, ByVal taskType As String) As Boolean
            Return StartTask(taskName, taskType)
        End Function

        Public ReadOnly Property TaskName As String
            Get
                Return m_taskName
            End Get
        End Property

        Public ReadOnly Property TaskType As String
            Get
                Return m_operationType
            End Get
        End Property

        Public ReadOnly Property StartTime As DateTime
            Get
                Return m_prepExecuteStartTime
            End Get
        End Property

        ''' <summary>The time of the run's last status (its result).</summary>
        Public ReadOnly Property EndTime As DateTime
            Get
                Return m_checkSumExecuteStartTime
            End Get
        End Property

        ''' <summary>The run's result text.</summary>
        Public ReadOnly Property TaskRunningRemarks As String
            Get
                Return m_errorMessage
            End Get
        End Property

        ''' <summary>The folder the check wrote its activity to.</summary>
        Public ReadOnly Property HistoryPath As String
            Get
                Return m_checkSumFolder
            End Get
        End Property
    End Class
End Namespace
