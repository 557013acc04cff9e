' Grid based task viewer contract: initialized with a flex grid, loaded, and cancellable.
Imports System.Windows.Forms
Imports AxVSFlex7U

Namespace Pelvera.XPlica

    Public Interface ITaskViewer
        Overloads Sub Initialize(ByVal ContentGrid As AxVSFlexGrid)

        Sub Load()

        Property CancelLoad() As Boolean

    End Interface
End Namespace
