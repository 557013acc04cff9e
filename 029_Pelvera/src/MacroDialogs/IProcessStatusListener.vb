Namespace MacroDialogs
    ''' <summary>
    ''' Represents the status update interface used by the view to update the status bar on the wizard control.
    ''' </summary>
    Public Interface IProcessStatusListener
        ''' <summary>
        ''' Updates the current text in the status bar of the wizard, so that the user can get the current updates from the view.
        ''' </summary>
        ''' <param name="statusText">The text to be displayed</param>
        Sub OnProcessStatusUpdate(ByVal statusText As String)

        ''' <summary>
        ''' Updates the progress and status in the status bar of the wizard, so that the user can get the current updates from the view.
        ''' </summary>
        ''' <param name="statusText">The text to be displayed</param>
        ''' <param name="percentageCompleted">Integer value denoting the percentage of the work completed.</param>
        Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)

        ''' <summary>
        ''' Delegate for the update status event.
        ''' </summary>
        ''' <param name="sender">The object which raises this event.</param>
        ''' <param name="e">The status information.</param>
        Delegate Sub OnUpdateStatusEventHandler(ByVal sender As Object, ByVal e As StatusUpdateEventArgs)

        ''' <summary>
        ''' Raised for each status update, with the text and the percentage completed.
        ''' </summary>
        Event ProcessStatusUpdate As OnUpdateStatusEventHandler
    End Interface

End Namespace
