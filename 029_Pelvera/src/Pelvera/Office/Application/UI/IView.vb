' Lifecycle contract for a named view linked to an INavigator, with dirty tracking and a Boolean
' Validate.
Namespace Pelvera.Office.Application.UI
Public Interface IView

    ReadOnly Property ViewName() As String
    Property Navigator() As INavigator
    Property IsDirty() As Boolean
    Sub Initialize()
    Sub Load()
    Sub Save()
    Sub Activate()
    Sub Deactivate()
    Function Validate() As Boolean

End Interface
End Namespace
