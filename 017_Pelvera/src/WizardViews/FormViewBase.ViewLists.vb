Namespace WizardViews

''' <summary>
''' The navigator base's page list, built pages, shown page and deactivation switch under the names the list exporter's
''' export task navigators use (015 ExportTaskForms: ExportTaskForm names them ViewOrder/Pages/CurrentView/
''' SetAllowNavigation, TaskSettingsPage Views/ViewForms/EnableNavigation): each hands on to the member it stands for.
''' </summary>
Partial Public Class FormViewBase

    ''' <summary>The page order (TasksList).</summary>
    Protected ReadOnly Property ViewOrder() As LinkedList(Of String)
        Get
            Return TasksList
        End Get
    End Property

    ''' <summary>The page order (TasksList).</summary>
    Protected ReadOnly Property Views() As LinkedList(Of String)
        Get
            Return TasksList
        End Get
    End Property

    ''' <summary>The pages built so far, by name (GetWindowsList).</summary>
    Protected ReadOnly Property Pages() As Dictionary(Of String, Pelvera.Windows.Application.UI.IView)
        Get
            Return GetWindowsList
        End Get
    End Property

    ''' <summary>The pages built so far, by name (GetWindowsList).</summary>
    Protected ReadOnly Property ViewForms() As Dictionary(Of String, Pelvera.Windows.Application.UI.IView)
        Get
            Return GetWindowsList
        End Get
    End Property

    ''' <summary>The page shown in the container panel (ActiveView).</summary>
    Protected ReadOnly Property CurrentView() As Pelvera.Windows.Application.UI.IView
        Get
            Return ActiveView
        End Get
    End Property

    ''' <summary>Sets AllowOnBeforeDeactivate (the navigator rechecks other pages when a page is left).</summary>
    Protected Sub SetAllowNavigation(ByVal allow As Boolean)
        AllowOnBeforeDeactivate = allow
    End Sub

    ''' <summary>Sets AllowOnBeforeDeactivate (the navigator rechecks other pages when a page is left).</summary>
    Protected Sub EnableNavigation(ByVal allow As Boolean)
        AllowOnBeforeDeactivate = allow
    End Sub

End Class

''' <summary>The page recheck under the names those navigators call (ValidateView).</summary>
Partial Public Class FormView

    Public Function SetValidated(ByVal showErrors As Boolean) As Boolean
        Return ValidateView(showErrors)
    End Function

    Public Function MarkDirty(ByVal showErrors As Boolean) As Boolean
        Return ValidateView(showErrors)
    End Function

End Class

End Namespace
