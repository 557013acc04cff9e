Imports CleanupWizard

''' <summary>
''' Host of the uninstall-cleanup wizard (written; the uninstaller's own window is not in the first commit): the page's
''' title and description above the page panel, Back, Next, Finish and Cancel below it. The options page saves the
''' choices into one CleanupSettings; Next on it shows the progress page, which starts the cleanup at once and tells
''' the window when it is done, so that Finish closes it.
''' </summary>
Friend Class CleanupWizardForm
    Inherits Form
    Implements IProcessCompletionSink

    Friend Const OptionsPageName As String = "CleanupOptions"
    Friend Const ProgressPageName As String = "CleanupProgress"

    Friend ReadOnly TitleLabel As New Label()
    Friend ReadOnly DescriptionLabel As New Label()
    Friend ReadOnly MainPanel As New Panel()
    Friend WithEvents BackNavigationButton As New Button()
    Friend WithEvents NextNavigationButton As New Button()
    Friend WithEvents FinishNavigationButton As New Button()
    Friend WithEvents CancelNavigationButton As New Button()
    Private WithEvents _navigator As Navigator
    Friend ReadOnly Settings As New CleanupSettings()

    Public Sub New()
        Dim header As New Panel() With {.Dock = DockStyle.Top, .Height = 56, .BackColor = SystemColors.Window}
        TitleLabel.SetBounds(12, 8, 560, 18)
        TitleLabel.Font = New Font(Font, FontStyle.Bold)
        DescriptionLabel.SetBounds(24, 28, 548, 24)
        header.Controls.AddRange(New Control() {TitleLabel, DescriptionLabel})
        Dim buttons As New Panel() With {.Dock = DockStyle.Bottom, .Height = 40}
        Dim left As Integer = 594 - 4 * 81
        For Each button As Button In New Button() {BackNavigationButton, NextNavigationButton, FinishNavigationButton, CancelNavigationButton}
            button.SetBounds(left, 8, 75, 23)
            left += 81
        Next
        BackNavigationButton.Text = "< Back"
        NextNavigationButton.Text = "Next >"
        FinishNavigationButton.Text = "Finish"
        CancelNavigationButton.Text = "Cancel"
        buttons.Controls.AddRange(New Control() {BackNavigationButton, NextNavigationButton, FinishNavigationButton, CancelNavigationButton})
        MainPanel.Dock = DockStyle.Fill
        Controls.Add(MainPanel)
        Controls.Add(buttons)
        Controls.Add(header)
        ClientSize = New Size(600, 400)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        Text = Licensing.ProductInfo.ProductFolder
    End Sub

    Private Sub CleanupWizardForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        _navigator = New Navigator(MainPanel, Me)
        _navigator.StartNavigation()
    End Sub

    Private Sub BackNavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackNavigationButton.Click
        _navigator.Navigate(WizardNavigationTypes.Back)
    End Sub

    Private Sub NextNavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NextNavigationButton.Click
        If _navigator.Navigate(WizardNavigationTypes.Next) AndAlso _navigator.NextViewName = String.Empty Then
            ' The last page runs the cleanup as soon as it is shown.
            _navigator.ProgressPage.StartCleanup()
        End If
    End Sub

    Private Sub FinishNavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FinishNavigationButton.Click
        Close()
    End Sub

    Private Sub CancelNavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelNavigationButton.Click
        Close()
    End Sub

    Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles _navigator.ViewActivated
        ShowViewState(e.View)
    End Sub

    ''' <summary>Called by the progress page's worker when the cleanup has ended.</summary>
    Private Sub ProcessCompleted() Implements IProcessCompletionSink.ProcessCompleted
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf ProcessCompleted))
            Return
        End If
        ShowViewState(_navigator.ProgressPage)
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

    ''' <summary>The wizard's pages in their order: the cleanup options, then the cleanup's progress.</summary>
    Private Class Navigator
        Inherits NavigatorBase

        Private ReadOnly _host As CleanupWizardForm
        Friend ProgressPage As CleanupProgressPage

        Friend Sub New(ByVal mainPanel As Panel, ByVal host As CleanupWizardForm)
            MyBase.New(mainPanel)
            _host = host
        End Sub

        Protected Overrides Sub Initialize()
            ViewNames.AddLast(OptionsPageName)
            ViewNames.AddLast(ProgressPageName)
        End Sub

        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
            Select Case viewName
                Case OptionsPageName
                    Return New CleanupOptionsPage(viewName, _host.Settings)
                Case ProgressPageName
                    ProgressPage = New CleanupProgressPage(viewName, _host.Settings, _host)
                    Return ProgressPage
            End Select
            Return Nothing
        End Function
    End Class
End Class
