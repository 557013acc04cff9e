Imports Pelvera.Windows.Application.UI

Namespace Hosting
''' <summary>
''' The wizard part of MainWindow: Navigation.MainNavigator shows the pages in MainPanel and
''' shares one AppOptions between them; the header and buttons follow the page shown.
''' </summary>
Partial Friend Class MainWindow

    Private WithEvents _navigator As Navigation.MainNavigator
    Private ReadOnly _options As New Options.AppOptions()

    Private Sub StartWizard()
        _navigator = New Navigation.MainNavigator(MainPanel, _options, Me)
        _navigator.StartNavigation()
    End Sub

    Private Sub NavigateWizard(ByVal navigateValue As String)
        If _navigator.Navigate(navigateValue) AndAlso navigateValue = NavigateNext AndAlso _navigator.NextViewName = String.Empty Then
            ' The last page runs the upgrade as soon as it is shown.
            _navigator.RefreshActiveView()
        End If
    End Sub

    Private Sub ShowReport()
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf ShowReport))
            Return
        End If
        DirectCast(_navigator, INavigator).DeactivateCurrentView()
        Dim report As New Upgrade.UpgradeReportView(Upgrade.StringTable.Ћ, _options, Me)
        MainPanel.Controls.Add(report)
        report.Activate()
        ShowViewState(report)
    End Sub

    Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles _navigator.ViewActivated
        ShowViewState(e.View)
    End Sub

    Private Sub ShowViewState(ByVal view As IWizardViewTransition)
        Dim formView As FormView = TryCast(view, FormView)
        If formView IsNot Nothing Then
            TitleLabel.Text = formView.Title
            DescriptionLabel.Text = formView.Description
        End If
        BackNavigationButton.Enabled = view.SupportsBack
        NextNavigationButton.Enabled = view.SupportsNext
        FinishNavigationButton.Enabled = view.SupportsFinish
        CancelNavigationButton.Enabled = view.SupportsCancel
    End Sub
End Class
End Namespace
