Namespace Hosting
''' <summary>
''' Main window of the task upgrade wizard: the current page's title and description above the
''' page panel, and the Back, Next, Finish and Cancel buttons below it. The wizard itself
''' (Navigation.MainNavigator and its pages) is driven from MainWindow.Navigation.vb. When the
''' upgrade ends, Perform shows the report page; Finish closes the window.
''' </summary>
Friend Class MainWindow
    Inherits Form
    Implements Callbacks.ICallbackHandler

    Friend ReadOnly TitleLabel As New Label()
    Friend ReadOnly DescriptionLabel As New Label()
    Friend ReadOnly MainPanel As New Panel()
    Friend WithEvents BackNavigationButton As New Button()
    Friend WithEvents NextNavigationButton As New Button()
    Friend WithEvents FinishNavigationButton As New Button()
    Friend WithEvents CancelNavigationButton As New Button()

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
            button.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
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
        ClientSize = New Size(600, 350)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        Text = Pelvera.Windows.Application.Usage.Product.ShortName
    End Sub

    Private Sub MainWindow_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        My.Application._isStarted = True
        StartWizard()
    End Sub

    Private Sub BackNavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackNavigationButton.Click
        NavigateWizard(NavigateBack)
    End Sub

    Private Sub NextNavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NextNavigationButton.Click
        NavigateWizard(NavigateNext)
    End Sub

    Private Sub FinishNavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FinishNavigationButton.Click
        Finish()
    End Sub

    Private Sub CancelNavigationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelNavigationButton.Click
        Close()
    End Sub

    ''' <summary>The values NavigatorBase.Navigate compares with (017's My.Resources NAVIGATE_*).</summary>
    Private Const NavigateNext As String = "NAVIGATE_NEXT"
    Private Const NavigateBack As String = "NAVIGATE_BACK"

    ''' <summary>Starts the wizard in MainPanel (MainWindow.Navigation.vb).</summary>
    Partial Private Sub StartWizard()
    End Sub

    ''' <summary>Moves the wizard on or back (MainWindow.Navigation.vb).</summary>
    Partial Private Sub NavigateWizard(ByVal navigateValue As String)
    End Sub

    ''' <summary>Shows the report page once the upgrade has run (MainWindow.Navigation.vb).</summary>
    Partial Private Sub ShowReport()
    End Sub

    ''' <summary>Called by the progress page when the upgrade has ended without error.</summary>
    Friend Sub Perform() Implements Callbacks.ICallbackHandler.Perform
        ShowReport()
    End Sub

    Friend Sub Finish() Implements Callbacks.ICallbackHandler.Finish
        Close()
    End Sub
End Class
End Namespace
