Namespace App.Scheduling.UI
Public Class PasswordDialog
    Inherits Form
    Implements MacroDialogs.IDataExchange

    ''' <summary>
    ''' Keeps the task before InitializeComponent so that CheckPassword can use its description as
    ''' the title of its warnings.
    ''' </summary>
    Sub New(ByVal newScheduleTask As ITaskAccountSettings)
        m_scheduleTask = newScheduleTask
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Member Variables "

    Private m_scheduleTask As ITaskAccountSettings

#End Region

#Region " Helper Methods "
    ''' <summary>
    ''' With info False, the password box text is copied into the task's Password, and the confirm
    ''' box is ignored. With info True, nothing is done, so the boxes start empty.
    ''' </summary>
    Public Sub DoDataExchange(ByVal info As Boolean) Implements MacroDialogs.IDataExchange.DoDataExchange

        If info Then
            ' Populate the user interface from DATA
        Else
            ' Populate the DATA from user interface
            m_scheduleTask.Password = PasswordBox.Text
        End If

    End Sub
#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' Clicking OK and pressing Enter in either box all go through CheckPassword, so they behave
    ''' the same.
    ''' </summary>
    Private Sub OnOkCommand(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButtonControl.Click
        Call CheckPassword()
    End Sub

    Private Sub OnPasswordKeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PasswordBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call CheckPassword()
        End If

    End Sub

    Private Sub OnConfirmPasswordKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ConfirmPasswordBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            Call CheckPassword()
        End If

    End Sub

#End Region

    Private Sub CheckPassword()

        ' Both boxes empty gives a warning, and the form stays open. If only one box is empty, the
        ' mismatch check below catches it.
        If PasswordBox.Text = "" And ConfirmPasswordBox.Text = "" Then
            MessageBox.Show(MacroDialogs.LocalizedText.Ψ(), m_scheduleTask.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If PasswordBox.Text = ConfirmPasswordBox.Text Then
            ' Setting DialogResult closes a modal form. The password reaches the task only through
            ' DoDataExchange(False).
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else

            MessageBox.Show(MacroDialogs.LocalizedText.Ω(), m_scheduleTask.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

    End Sub

End Class
End Namespace
