Namespace Pelvera.Windows.Application.UI
    ''' <summary>
    ''' Base of the settings dialogs that look like a wizard step: a header with title, description
    ''' and image above the derived form's own controls, and the Finish, Next, Cancel and
    ''' view-options buttons below them. Finish closes with OK, Cancel with Cancel.
    ''' </summary>
    Partial Public Class WizardForm
        Inherits System.Windows.Forms.Form

        Private ReadOnly _headerPanel As New Panel()
        Private ReadOnly _headerImageBox As New PictureBox()
        Private ReadOnly _headerTitleLabel As New Label()
        Private ReadOnly _headerDescriptionLabel As New Label()
        Private ReadOnly _buttonPanel As New Panel()
        Private ReadOnly _viewOptionsButton As New Button()
        Private ReadOnly _nextButton As New Button()
        Private ReadOnly _finishButton As New Button()
        Private ReadOnly _cancelButton As New Button()
        Private _enableViewOptionsButton As Boolean = True
        Private _nextButtonOnFinishVisible As Boolean = True

        Public Sub New()
            _headerPanel.Dock = DockStyle.Top
            _headerPanel.Height = 64
            _headerPanel.BackColor = SystemColors.Window
            _headerImageBox.Dock = DockStyle.Right
            _headerImageBox.Width = 64
            _headerImageBox.SizeMode = PictureBoxSizeMode.CenterImage
            _headerTitleLabel.Location = New Point(12, 8)
            _headerTitleLabel.AutoSize = True
            _headerTitleLabel.Font = New Font(Me.Font, FontStyle.Bold)
            _headerDescriptionLabel.Location = New Point(24, 30)
            _headerDescriptionLabel.AutoSize = True
            _headerPanel.Controls.AddRange(New Control() {_headerTitleLabel, _headerDescriptionLabel, _headerImageBox})

            _buttonPanel.Dock = DockStyle.Bottom
            _buttonPanel.Height = 40
            _viewOptionsButton.Text = "View Options"
            _viewOptionsButton.SetBounds(12, 8, 100, 23)
            _viewOptionsButton.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
            _nextButton.Text = "Next >"
            _finishButton.Text = "Finish"
            _finishButton.DialogResult = DialogResult.OK
            _cancelButton.Text = "Cancel"
            _cancelButton.DialogResult = DialogResult.Cancel
            Dim right As Integer = 12
            For Each button As Button In New Button() {_cancelButton, _finishButton, _nextButton}
                button.Size = New Size(75, 23)
                button.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
                right += button.Width + 6
                button.Location = New Point(_buttonPanel.Width - right, 8)
            Next
            _buttonPanel.Controls.AddRange(New Control() {_viewOptionsButton, _nextButton, _finishButton, _cancelButton})

            Me.Controls.Add(_buttonPanel)
            Me.Controls.Add(_headerPanel)
            Me.AcceptButton = _finishButton
            Me.CancelButton = _cancelButton
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
        End Sub

        Public Property HeaderTitle() As String
            Get
                Return _headerTitleLabel.Text
            End Get
            Set(ByVal value As String)
                _headerTitleLabel.Text = value
            End Set
        End Property

        Public Property HeaderDescription() As String
            Get
                Return _headerDescriptionLabel.Text
            End Get
            Set(ByVal value As String)
                _headerDescriptionLabel.Text = value
            End Set
        End Property

        Public Property HeaderImage() As Image
            Get
                Return _headerImageBox.Image
            End Get
            Set(ByVal value As Image)
                _headerImageBox.Image = value
            End Set
        End Property

        Public Property EnableViewOptionsButton() As Boolean
            Get
                Return _enableViewOptionsButton
            End Get
            Set(ByVal value As Boolean)
                _enableViewOptionsButton = value
                _viewOptionsButton.Visible = value
            End Set
        End Property

        Public Property FinishButtonEnabled() As Boolean
            Get
                Return _finishButton.Enabled
            End Get
            Set(ByVal value As Boolean)
                _finishButton.Enabled = value
            End Set
        End Property

        Public Property NextButtonOnFinishVisible() As Boolean
            Get
                Return _nextButtonOnFinishVisible
            End Get
            Set(ByVal value As Boolean)
                _nextButtonOnFinishVisible = value
                _nextButton.Visible = value
            End Set
        End Property
    End Class
End Namespace
