' Defines a callback contract with separate perform and finish operations.
Namespace Callbacks

Friend Interface ICallbackHandler
#Region " Methods "

    Sub Perform()
    Sub Finish()

#End Region

End Interface

End Namespace
