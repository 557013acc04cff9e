' One-method contract for data exchange, controlled by a single Boolean argument.
Namespace Pelvera.Office.Application.UI
Public Interface IDataExchange
    Sub DoDataExchange(ByVal info As Boolean)
End Interface
End Namespace
