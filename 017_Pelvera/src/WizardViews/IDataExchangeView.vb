' Declares a contract under which a view implements one method that takes a Boolean flag.
Namespace WizardViews
Public Interface IDataExchangeView

    Sub DoDataExchange(ByVal info As Boolean)

End Interface
End Namespace
