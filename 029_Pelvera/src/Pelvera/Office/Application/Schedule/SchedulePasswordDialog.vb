' Shows a modal dialog that asks for a password twice and passes it to the settings object given
' to the constructor. The OK button and the Enter key in either text box all go through
' SubmitDetails. SubmitDetails sets DialogResult to OK only when the two entries match and are not
' both empty, which closes a modally shown form. The password reaches settings only when
' DoDataExchange is called with False, and nothing in this file makes that call.
#Region " Imports "


Imports System.Windows.Forms


#End Region

Namespace Pelvera.Office.Application.Schedule

  Public Class SchedulePasswordDialog
    Inherits System.Windows.Forms.Form
    Implements Pelvera.Office.Application.UI.IDataExchange

#Region " Constructors "

    ''' <summary>
    ''' The settings are stored before InitializeComponent because SubmitDetails uses them for
    ''' message box captions and DoDataExchange writes into them.
    ''' </summary>
    Public Sub New(ByVal settings As ISchedulePasswordSettings)
      MyBase.New()

      Me.m_settings = settings
      Me.InitializeComponent()
    End Sub

#End Region

#Region " IDataExchange Implementation "

    ''' <summary>
    ''' False copies txtPassword.Text into settings.Password, and True does nothing, so the text
    ''' boxes are never filled from settings.
    ''' </summary>
    Public Sub DoDataExchange(ByVal info As Boolean) Implements Pelvera.Office.Application.UI.IDataExchange.DoDataExchange

      ' Store into / Load from Task Schedule Password Settings
      ' -------------------------------------------------------
      If Not info Then
        ' Password
        Me.m_settings.Password = Me.txtPassword.Text

      Else


      End If

    End Sub

#End Region


#Region " Events "

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
      Me.SubmitDetails()
    End Sub

    Private Sub txtPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
      If e.KeyCode = Keys.Enter Then
        Me.SubmitDetails()
      End If
    End Sub

    Private Sub txtConfirmPassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtConfirmPassword.KeyDown
      If e.KeyCode = Keys.Enter Then
        Me.SubmitDetails()
      End If
    End Sub

#End Region

#Region " Members "

    ''' <summary>
    ''' Both boxes empty gives the "empty" warning. "abc" and "abc" gives OK. "" and "x" skips the
    ''' empty check, because And needs both to be empty, and gives the mismatch warning.
    ''' </summary>
    Private Sub SubmitDetails()
      If Me.txtPassword.Text = "" And Me.txtConfirmPassword.Text = "" Then
        MessageBox.Show("Password should not be empty.", _
                        m_settings.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning)

      ElseIf Me.txtPassword.Text = Me.txtConfirmPassword.Text Then
        Me.DialogResult = DialogResult.OK
      Else
        MessageBox.Show("Password and confirm password must be same", _
                        m_settings.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning)
      End If
    End Sub

#End Region

#Region " Properties "

    Dim m_settings As ISchedulePasswordSettings

#End Region

  End Class

End Namespace
