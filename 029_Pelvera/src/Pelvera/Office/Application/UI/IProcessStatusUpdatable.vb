' Declares the ProcessStatusUpdate event and two ways to send an update, with or without a
' completion percentage.
Namespace Pelvera.Office.Application.UI
Public Interface IProcessStatusUpdatable

    Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs)
    Sub OnProcessStatusUpdate(ByVal statusText As String)
    Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)

End Interface
End Namespace
