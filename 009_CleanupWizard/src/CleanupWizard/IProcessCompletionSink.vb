Namespace CleanupWizard
''' <summary>
''' Told by CleanupProgressPage when its cleanup worker has ended (successfully or not).
''' </summary>
Friend Interface IProcessCompletionSink
    Sub ProcessCompleted()
End Interface
End Namespace
