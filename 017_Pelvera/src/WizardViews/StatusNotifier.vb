Namespace WizardViews
    ''' <summary>
    ''' Status source that StatusDialogController hands to its StatusDialog: each update is
    ''' raised as ProcessStatusUpdate to the dialog that listens to it.
    ''' </summary>
    Public Class StatusNotifier
        Implements IProcessStatusListener

        Public Event ProcessStatusUpdate As IProcessStatusListener.StatusUpdateEventHandler Implements IProcessStatusListener.ProcessStatusUpdate

        Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusListener.OnProcessStatusUpdate
            RaiseEvent ProcessStatusUpdate(Me, New StatusUpdateEventArgs(statusText))
        End Sub

        Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusListener.OnProcessStatusUpdate
            RaiseEvent ProcessStatusUpdate(Me, New StatusUpdateEventArgs(statusText, percentageCompleted))
        End Sub
    End Class
End Namespace
