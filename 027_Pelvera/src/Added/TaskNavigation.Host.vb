' The form the TaskNavigation navigators (MainTaskNavigator, ReportTaskNavigator, SimpleTaskNavigator,
' ExtendedTaskNavigator) run in: no file of the first commit holds it. Their pages (App/Scheduling) take their form as
' 017's WizardForm (its session's ISNewTask, the site credential, the Next button), so it is a WizardForm that shows a
' navigator's views in its body, wired like the Wizard/Navigators wizards' host (Added/Wizard.Host.vb: Back, Next,
' Finish – which saves the task once the last view validates –, Cancel). Its session is the importer's task wizard
' session, TaskWizard.TaskConfigurator (017's IWizardSessionState, below).
Imports Pelvera.Windows.Application.UI

Namespace TaskNavigation

    Public Class TaskNavigatorForm
        Inherits WizardForm

        Private WithEvents _navigator As NavigatorBase
        Private ReadOnly _containerPanel As New Panel()
        Private WithEvents _backButton As New Button()
        Private WithEvents _nextButton As Button
        Private WithEvents _finishButton As Button

        Public Sub New()
            _containerPanel.Dock = DockStyle.Fill
            Me.Controls.Add(_containerPanel)
            _containerPanel.BringToFront()
            _nextButton = NextButton
            _finishButton = FinishButton
            _finishButton.DialogResult = DialogResult.None
            _backButton.Text = "< Back"
            _backButton.Size = _nextButton.Size
            _backButton.Anchor = _nextButton.Anchor
            _backButton.Location = New Point(_nextButton.Left - _backButton.Width - 6, _nextButton.Top)
            ButtonPanel.Controls.Add(_backButton)
            EnableViewOptionsButton = False
            Me.ClientSize = New Size(660, 520)
            Me.AcceptButton = _nextButton
        End Sub

        ''' <summary>The panel a navigator shows its views in (NavigatorBase's containerPanel).</summary>
        Public ReadOnly Property ContainerPanel As Panel
            Get
                Return _containerPanel
            End Get
        End Property

        ''' <summary>The task the views edit; Finish saves it.</summary>
        Public Property TaskSettings As App2.TaskSettings2

        ''' <summary>Set before the form is shown; its first view is shown on Load.</summary>
        Public Property Navigator As NavigatorBase
            Get
                Return _navigator
            End Get
            Set(ByVal value As NavigatorBase)
                _navigator = value
            End Set
        End Property

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            If _navigator IsNot Nothing Then _navigator.StartNavigation()
        End Sub

        Private Sub NextButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _nextButton.Click
            _navigator.Navigate(WizardNavigationTypes.[Next])
        End Sub

        Private Sub BackButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _backButton.Click
            _navigator.Navigate(WizardNavigationTypes.Back)
        End Sub

        ''' <summary>Saves the task once the navigator accepts Finish; the form stays open otherwise.</summary>
        Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _finishButton.Click
            If _navigator.Navigate(WizardNavigationTypes.Finish) Then
                If TaskSettings IsNot Nothing Then TaskSettings.Save()
                Me.DialogResult = DialogResult.OK
            End If
        End Sub

        Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles _navigator.ViewActivated
            HeaderTitle = e.BannerTitle
            HeaderDescription = e.BannerDescription
            If e.View IsNot Nothing Then
                _finishButton.Enabled = e.View.SupportsFinish
                _backButton.Enabled = e.View.SupportsBack
                _nextButton.Enabled = e.View.SupportsNext
            End If
        End Sub
    End Class

End Namespace

Namespace TaskWizard

    ''' <summary>The task wizard's session as 017's WizardForm hands it to the TaskNavigation views (ISNewTask).</summary>
    Partial Public Class TaskConfigurator
        Implements Pelvera.Windows.Application.UI.IWizardSessionState

        Private ReadOnly Property FormSessionIsNewTask As Boolean Implements Pelvera.Windows.Application.UI.IWizardSessionState.ISNewTask
            Get
                Return ISNewTask
            End Get
        End Property
    End Class

End Namespace
