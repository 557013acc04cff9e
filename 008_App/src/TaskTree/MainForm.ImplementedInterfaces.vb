Namespace TaskTree
Partial Class MainForm
    Implements IComponentHost, IMainFormActions, IActionHandler, IHistoryNavigator, ITaskFormHost

End Class
End Namespace
