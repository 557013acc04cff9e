' The per-run activity dialog (ItemImport.TaskActivityForm) starts each page load and save through a status reporter
' of its own version: StatusChanged(owner, event name, page) runs the work behind the status dialog and raises
' ProcessChanged with the name and the page on the dialog's worker; StartCancel asks the viewer to cancel the page
' that was loading when the user cancelled. Its viewer also hosts the status reporter, the export and the log folder
' (IProcessStatusHost). Written from the form's calls (TaskActivityForm.vb:14-63, 113-122, 252-268, 375-410).
Namespace ItemImport

    Partial Public Class TaskActivityForm

        ''' <summary>Runs the activity dialog's page work behind the status dialog.</summary>
        Public Class ProcessStatusReporter
            Inherits WizardViews.StatusDialogController

            Public Event ProcessChanged(ByVal sender As Object, ByVal e As ActionEventArgs)
            Public Event StartCancel(ByVal sender As Object, ByVal e As StartCancelEventArgs)

            Public Sub New(ByVal supportsCancel As Boolean)
                MyBase.New(supportsCancel)
            End Sub

            ''' <summary>Shows the status dialog over the owner and raises ProcessChanged with the event name and value.</summary>
            Public Sub StatusChanged(ByVal owner As Object, ByVal eventName As String, ByVal value As Object)
                Run(owner, eventName, value)
            End Sub

            ''' <summary>Clearing the request resets the status dialog's cancel.</summary>
            Public Sub SetCancelRequested(ByVal requested As Boolean)
                If Not requested Then ResetCancel()
            End Sub

            Private Sub OnProcessing(ByVal sender As Object, ByVal e As WizardViews.ProcessingEventArgs) Handles Me.Processing
                RaiseEvent ProcessChanged(sender, New ActionEventArgs(e.Key, e.Argument))
            End Sub

            Private Sub OnFinished(ByVal sender As Object, ByVal e As WizardViews.FinishedEventArgs) Handles Me.Finished
                If IsCancelRequested Then RaiseEvent StartCancel(Me, New StartCancelEventArgs())
            End Sub

        End Class

        ''' <summary>
        ''' The run's activity log tables (the form reads the log's XML into DS() and looks at its activity rows). The
        ''' form always passes empty values; what they held is not in the files.
        ''' </summary>
        Public Class ActivityLogDataSet
            Private ReadOnly tables As New DataSet()

            Public Sub New(ByVal value1 As String, ByVal value2 As String, ByVal value3 As String, ByVal value4 As Object,
                           ByVal value5 As Object, ByVal flag1 As Boolean, ByVal flag2 As Boolean, ByVal value6 As String)
            End Sub

            Public Function DS() As DataSet
                Return tables
            End Function
        End Class

        ''' <summary>The event name and the activity page of a status notification.</summary>
        Public Class ActionEventArgs
            Inherits EventArgs

            Private ReadOnly name As String
            Private ReadOnly page As Object

            Public Sub New(ByVal eventName As String, ByVal value As Object)
                name = eventName
                page = value
            End Sub

            Public Function EventName() As String
                Return name
            End Function

            Public Function Value() As Object
                Return page
            End Function

        End Class

    End Class

    ''' <summary>A cancel request; the handler sets whether the viewer cancelled the load.</summary>
    Public Class StartCancelEventArgs
        Inherits EventArgs

        Public Property TaskResult As Boolean

        Public Sub SetTaskResult(ByVal cancelled As Boolean)
            TaskResult = cancelled
        End Sub

    End Class

    ''' <summary>The activity viewer as the host of the status reporter, the export of a page and the log folder.</summary>
    Public Interface IProcessStatusHost
        Sub [AddHandler](ByVal reporter As TaskActivityForm.ProcessStatusReporter)
        Function IsExportEnabled() As Boolean
        Sub Serialize(ByVal pageViewName As String, ByVal folderPath As String, ByVal selectedTasks As Dictionary(Of String, Boolean))
        Function PromptForActivityLogFolderDisplay() As Boolean
        Sub OpenLogFolder()
    End Interface

End Namespace

Namespace ConfigHelpers

    Partial Class AppDataPaths

        ''' <summary>The program's folder (the activity dialog makes it the current folder before an export).</summary>
        Public Shared Function GetPhysicalApplicationPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        ''' <summary>The time stamp format of an exported activity log's folder name (as GetDateTimeStamp).</summary>
        Public Shared Function LogTimeStamp() As String
            Return "yyyyMMddHHmmss"
        End Function

    End Class

End Namespace
