' Task viewer that also carries the name of the task shown.
Imports System.Windows.Forms
Imports AxVSFlex7U

Namespace Pelvera.XPlica
    Public Interface ITaskDetailsViewer
        Inherits ITaskViewer

        Property TaskName() As String

    End Interface
End Namespace
