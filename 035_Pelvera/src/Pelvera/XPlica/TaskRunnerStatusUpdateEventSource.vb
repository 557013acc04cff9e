' Raises TaskRunnerStatusUpdate events carrying progress text and percentages, plus a separate
' TaskRunnerCancel event, to whatever handlers subscribe. Each OnTaskRunnerStatusUpdate overload
' only packs its arguments into a TaskRunnerStatusUpdateEventArgs with Me as sender, and with no
' subscribers RaiseEvent does nothing.
Namespace Pelvera.XPlica
  Public Class TaskRunnerStatusUpdateEventSource
    Implements ITaskRunnerStatusUpdatable

    ''' <summary>
    ''' Declared through the interface so callers holding only an ITaskRunnerStatusUpdatable can
    ''' subscribe.
    ''' </summary>
    Public Event TaskRunnerStatusUpdate As ITaskRunnerStatusUpdatable.TaskRunnerStatusUpdateEventHandler Implements ITaskRunnerStatusUpdatable.TaskRunnerStatusUpdate

    Public Sub OnTaskRunnerStatusUpdate(ByVal sourceText As String, ByVal destinationText As String)
      RaiseEvent TaskRunnerStatusUpdate(Me, New TaskRunnerStatusUpdateEventArgs(sourceText, destinationText))
    End Sub

    Public Sub OnTaskRunnerStatusUpdate(ByVal sourceText As String, ByVal destinationText As String, ByVal percentageCompleted As Integer)
      RaiseEvent TaskRunnerStatusUpdate(Me, New TaskRunnerStatusUpdateEventArgs(sourceText, destinationText, percentageCompleted))
    End Sub

    Public Sub OnTaskRunnerStatusUpdate(ByVal actionName As String, ByVal sourceText As String, ByVal destinationText As String, ByVal percentageCompleted As Integer)
      RaiseEvent TaskRunnerStatusUpdate(Me, New TaskRunnerStatusUpdateEventArgs(actionName, sourceText, destinationText, percentageCompleted))
    End Sub

    ''' <summary>
    ''' The fullest overload adds an overall percentage beside the per-item percentage; the shorter
    ''' ones pass fewer fields to the matching event-args constructor.
    ''' </summary>
    Public Sub OnTaskRunnerStatusUpdate(ByVal actionName As String, ByVal sourceText As String, ByVal destinationText As String, ByVal percentageCompleted As Integer, ByVal overallPercentageCompleted As Integer)
      RaiseEvent TaskRunnerStatusUpdate(Me, New TaskRunnerStatusUpdateEventArgs(actionName, sourceText, destinationText, percentageCompleted, overallPercentageCompleted))
    End Sub

    ''' <summary>
    ''' Unlike the status event, this one is not part of the interface, so handlers need the
    ''' concrete class to subscribe.
    ''' </summary>
    Public Event TaskRunnerCancel(ByVal sender As Object, ByVal canAllowCancel As Boolean)

    Public Sub OnTaskRunnerCancel(ByVal CanAllowCancel As Boolean)
      '-----------------------------------------------------------------------------
      'Expected term Cancel event handler should handle this event
      '-----------------------------------------------------------------------------
      RaiseEvent TaskRunnerCancel(Me, CanAllowCancel)
    End Sub
  End Class
End Namespace
