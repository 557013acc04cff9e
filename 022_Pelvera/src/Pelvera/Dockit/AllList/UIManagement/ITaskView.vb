' Adds a Reset operation to the base IView contract for task views.
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.AllList.UIManagement
    Public Interface ITaskView
        Inherits IView

        Sub Reset()
    End Interface
End Namespace
