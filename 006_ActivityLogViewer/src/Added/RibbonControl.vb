' Stand-in for the ribbon control of RibbonLibrary (a WPF control in the original; Mono has no WPF).
' A plain Windows Forms tool strip host that keeps the menu state the main window sets.
Namespace RibbonLibrary
    Public Class RibbonControl
        Inherits System.Windows.Forms.UserControl

        Public Property RetryEnabled As Boolean
        Public Property StopEnabled As Boolean
        Public Property MenusEnabled As Boolean

        Public Sub InvalidateMenus(ByVal enableRetry As Boolean, ByVal enableStop As Boolean, ByVal enableOthers As Boolean)
            RetryEnabled = enableRetry
            StopEnabled = enableStop
            MenusEnabled = enableOthers
            Invalidate()
        End Sub

        Public Sub RaiseKeyKevents(ByVal key As System.Windows.Input.Key)
            Focus()
        End Sub
    End Class
End Namespace
