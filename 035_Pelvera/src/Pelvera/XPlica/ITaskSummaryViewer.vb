' Task summary viewer that also carries the name of the task summarized.
Imports System.Windows.Forms
Imports AxVSFlex7U

Namespace Pelvera.XPlica
    Public Interface ITaskSummaryViewer
        Inherits ITaskViewer

        Property TaskName() As String

    End Interface
End Namespace
