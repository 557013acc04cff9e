' Combines status callbacks, with or without a completion percentage, and a ProcessStatusUpdate
' event whose handler receives a StatusUpdateEventArgs.
Namespace WizardViews
Public Interface IProcessStatusListener

    Sub OnProcessStatusUpdate(ByVal statusText As String)

    Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)

    Delegate Sub StatusUpdateEventHandler(ByVal sender As Object, ByVal e As StatusUpdateEventArgs)

    Event ProcessStatusUpdate As StatusUpdateEventHandler

End Interface
End Namespace
