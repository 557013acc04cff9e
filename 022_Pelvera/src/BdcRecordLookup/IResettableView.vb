' A view contract that adds a single Reset operation to IView.
Imports Pelvera.Windows.Application.UI

Namespace BdcRecordLookup
    Public Interface IResettableView
        Inherits IView

        Sub Reset()

    End Interface
End Namespace
