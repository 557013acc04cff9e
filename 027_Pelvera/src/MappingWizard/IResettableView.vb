' Extends the IView contract with a single parameterless Reset method that implementing views must
' provide.
Imports Pelvera.Windows.Application.UI

Namespace MappingWizard
Public Interface IResettableView
    Inherits IView

    Sub Reset()

End Interface
End Namespace
