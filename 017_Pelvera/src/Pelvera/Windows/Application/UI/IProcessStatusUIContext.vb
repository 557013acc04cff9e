' Hands out one ProcessStatusUpdater that the context's users share.
Namespace Pelvera.Windows.Application.UI
    Public Interface IProcessStatusUIContext
        ReadOnly Property SharedUpdater() As ProcessStatusUpdater
    End Interface
End Namespace
