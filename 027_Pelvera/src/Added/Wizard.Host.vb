' Written from its callers (the pages of Pelvera/Dockit/UIManagement/Wizard/Pages); the first commit holds none of these types.
' - WizardContainer: the form that hosts a navigator's pages (they read WizardContainer.GetWizardObjectIsNewValue(ParentForm)
'   and ParentForm.WizardBaseObject.ISNewTask). Laid out and wired like the migrator's host (039 LibraryTaskWizard).
' The wizard's session object (WizardBaseObject: TaskName, ApplicationPath, TaskType, ISNewTask, ShowWizard, TemplateMgr) is
' ITaskWizardSession (below): 020's DocumentTools.ITaskWizard, the contract the other task wizards' sessions have too, with the
' template manager.
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.UIManagement.Wizard
    Public Class WizardContainer
        Inherits System.Windows.Forms.Form

        Private WithEvents _navigator As NavigatorBase
        Private ReadOnly _containerPanel As New Panel()
        Private ReadOnly _bannerTitleLabel As New Label()
        Private ReadOnly _bannerDescriptionLabel As New Label()
        Private WithEvents _backButton As New Button()
        Private WithEvents _nextButton As New Button()
        Private WithEvents _finishButton As New Button()
        Private WithEvents _cancelButton As New Button()

        Public Sub New()
            Dim bannerPanel As New Panel() With {.Dock = DockStyle.Top, .Height = 64, .BackColor = SystemColors.Window}
            _bannerTitleLabel.SetBounds(8, 8, 560, 18)
            _bannerTitleLabel.Font = New Font(Me.Font, FontStyle.Bold)
            _bannerDescriptionLabel.SetBounds(20, 30, 560, 30)
            bannerPanel.Controls.AddRange(New Control() {_bannerTitleLabel, _bannerDescriptionLabel})
            Dim navigationPanel As New Panel() With {.Dock = DockStyle.Bottom, .Height = 40}
            Dim x As Integer = 320
            For Each button As Button In New Button() {_backButton, _nextButton, _finishButton, _cancelButton}
                button.SetBounds(x, 9, 75, 23)
                x += 80
            Next
            _backButton.Text = "< Back"
            _nextButton.Text = "Next >"
            _finishButton.Text = "Finish"
            _cancelButton.Text = "Cancel"
            navigationPanel.Controls.AddRange(New Control() {_backButton, _nextButton, _finishButton, _cancelButton})
            _containerPanel.Dock = DockStyle.Fill
            Me.Controls.Add(_containerPanel)
            Me.Controls.Add(navigationPanel)
            Me.Controls.Add(bannerPanel)
            Me.ClientSize = New Size(660, 480)
            Me.AcceptButton = _nextButton
            Me.StartPosition = FormStartPosition.CenterParent
        End Sub

        ''' <summary>The wizard's session; the pages read ISNewTask from it.</summary>
        Public Property WizardBaseObject As ITaskWizardSession

        ''' <summary>The panel a navigator shows its pages in (NavigatorBase's containerPanel).</summary>
        Public ReadOnly Property ContainerPanel As Panel
            Get
                Return _containerPanel
            End Get
        End Property

        ''' <summary>The task the pages edit; Finish saves it.</summary>
        Public Property TaskSettings As Pelvera.Dockit.Importing.Model.TaskSettings

        ''' <summary>Set before the form is shown; its first page is shown on Load.</summary>
        Public Property Navigator As NavigatorBase
            Get
                Return _navigator
            End Get
            Set(ByVal value As NavigatorBase)
                _navigator = value
            End Set
        End Property

        ''' <summary>False for Nothing and for any form that is no WizardContainer.</summary>
        Public Shared Function GetWizardObjectIsNewValue(ByVal formObject As System.Windows.Forms.Form) As Boolean
            Dim container As WizardContainer = TryCast(formObject, WizardContainer)
            Return container IsNot Nothing AndAlso container.WizardBaseObject IsNot Nothing AndAlso container.WizardBaseObject.ISNewTask
        End Function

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

        Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _cancelButton.Click
            If _navigator Is Nothing OrElse _navigator.CanCancel() Then Me.DialogResult = DialogResult.Cancel
        End Sub

        ''' <summary>Saves the task once the navigator accepts Finish; the dialog stays open otherwise.</summary>
        Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _finishButton.Click
            If _navigator.Navigate(WizardNavigationTypes.Finish) Then
                If TaskSettings IsNot Nothing Then TaskSettings.Save()
                Me.DialogResult = DialogResult.OK
            End If
        End Sub

        Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles _navigator.ViewActivated
            _bannerTitleLabel.Text = e.BannerTitle
            _bannerDescriptionLabel.Text = e.BannerDescription
            If e.View IsNot Nothing Then
                _finishButton.Enabled = e.View.SupportsFinish Or Not GetWizardObjectIsNewValue(Me)
                _cancelButton.Enabled = e.View.SupportsCancel
                _backButton.Enabled = e.View.SupportsBack
                _nextButton.Enabled = e.View.SupportsNext
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The wizard's session as the pages read it: 020's ITaskWizard (ISNewTask …) and the mapping-template manager the
    ''' launcher hands in (MappingPage opens it; 022's IWizardManager has the same member).
    ''' </summary>
    Public Interface ITaskWizardSession
        Inherits Global.DocumentTools.ITaskWizard
        Property TemplateMgr() As Pelvera.DMS.ITemplateManager
    End Interface
End Namespace
