' The navigator base members under the names that 027's other-version navigators (TaskNavigation) read: AllViews is the
' step order (ViewNames), Views the created views (ViewContainer).
Namespace Pelvera.Windows.Application.UI

    Partial Public Class NavigatorBase

        Protected ReadOnly Property AllViews() As LinkedList(Of String)
            Get
                Return ViewNames
            End Get
        End Property

        Protected ReadOnly Property Views() As Dictionary(Of String, IView)
            Get
                Return ViewContainer
            End Get
        End Property

    End Class

End Namespace
