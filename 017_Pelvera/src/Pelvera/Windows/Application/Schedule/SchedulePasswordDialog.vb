' Collects a password twice in a modal form and, once both entries match, lets the caller copy it
' into the supplied schedule password settings. The resource manager is created when the form
' loads and is then used both for localized control captions and for the message boxes shown
' during validation. The OK button and Enter in either text box all run the same check, which
' closes the dialog with OK only on a match.
#Region "Imports Directives"

Imports System
Imports System.Data
Imports System.Windows.Forms

Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Provider.XmlProvider
Imports System.Resources
Imports System.Reflection
Imports Pelvera.Windows.Application.Logging
#End Region

Namespace Pelvera.Windows.Application.Schedule
    Public Class SchedulePasswordDialog
        Inherits Form
        Implements IDataExchange

#Region "Private Members Declaration"

        ''' <summary>
        ''' Supplied by the constructor; it provides the task description for message captions and
        ''' receives the password.
        ''' </summary>
        Private _passwordSettings As ISchedulePasswordSettings
        ''' <summary>
        ''' Stays Nothing until the Load handler runs, so caption updates before Load are skipped.
        ''' </summary>
        Private m_resourceManger As ResourceManager = Nothing

#End Region

#Region "Constructors"

        Public Sub New(ByVal settings As ISchedulePasswordSettings)
            MyBase.New()
            _passwordSettings = settings
            InitializeComponent()

        End Sub

#End Region

#Region "Methods Implementation"

        ''' <summary>
        ''' True does nothing; False writes the entered password into the settings, so the caller
        ''' should call this with False after the dialog returns OK.
        ''' </summary>
        Public Sub DoDataExchange(ByVal info As Boolean) Implements Pelvera.Windows.Application.UI.IDataExchange.DoDataExchange

            If info Then
            Else
                ' Only the first field is stored; the confirmation field serves just for
                ' comparison.
                _passwordSettings.Password = txtPassword.Text
            End If
        End Sub

#End Region

        Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
            ValidatePassword()
        End Sub

        Private Sub txtPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
            If e.KeyCode = Keys.Enter Then
                ValidatePassword()
            End If
        End Sub

        Private Sub txtConfirmPassword_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtConfirmPassword.KeyDown
            If e.KeyCode = Keys.Enter Then
                ValidatePassword()
            End If
        End Sub

        Private Sub ValidatePassword()
            ' The empty prompt appears only when both fields are empty; if only one is empty, the
            ' mismatch message below appears instead.
            If txtPassword.Text = "" And txtConfirmPassword.Text = "" Then
                ' The caption is the localized task description, or the raw description when
                ' lookup yields null or empty.
                MessageBox.Show(m_resourceManger.GetString(My.Resources.PleaseEnterThePasswordField), CStr(IIf(String.IsNullOrEmpty(m_resourceManger.GetString(_passwordSettings.ScheduleTaskDescription)), _passwordSettings.ScheduleTaskDescription, m_resourceManger.GetString(_passwordSettings.ScheduleTaskDescription))), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            If txtPassword.Text = txtConfirmPassword.Text Then
                ' Setting DialogResult closes the modal form and returns OK to the caller.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                MessageBox.Show(m_resourceManger.GetString(My.Resources.ThePasswordEnteredDidNotMatch), CStr(IIf(String.IsNullOrEmpty(m_resourceManger.GetString(_passwordSettings.ScheduleTaskDescription)), _passwordSettings.ScheduleTaskDescription, m_resourceManger.GetString(_passwordSettings.ScheduleTaskDescription))), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub

        Private Sub UpdateUIControls()
            Try
                If Not m_resourceManger Is Nothing Then
                    ' Keys are the form name plus a suffix, or the form name, a separator and the
                    ' control name.
                    Me.Text = m_resourceManger.GetString(Me.Name & My.Resources.DialogText)
                    lblPassword.Text = m_resourceManger.GetString(Me.Name & My.Resources.ResourceFrom & lblPassword.Name)
                    lblConfirmPassword.Text = m_resourceManger.GetString(Me.Name & My.Resources.ResourceFrom & lblConfirmPassword.Name)
                    cmdOk.Text = m_resourceManger.GetString(Me.Name & My.Resources.ResourceFrom & cmdOk.Name)
                    cmdCancel.Text = m_resourceManger.GetString(Me.Name & My.Resources.ResourceFrom & cmdCancel.Name)
                End If
            Catch ex As Exception
                ' Any lookup failure is reported to the user and the remaining captions are left
                ' unchanged.
                MessageBox.Show(ex.Message)
            End Try

        End Sub


        ''' <summary>
        ''' Several unrelated form events all refresh the captions, so they follow the current
        ''' resource manager.
        ''' </summary>
        Private Sub OnLanguageChange(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged, Me.TextChanged, Me.EnabledChanged, Me.Click
            UpdateUIControls()
        End Sub

        Private Sub SchedulePasswordDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' The resource base name depends on the product language code reported by the active
            ' error log writer.
            If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = LanguageID.JAPANESE Then
                m_resourceManger = New ResourceManager(My.Resources.LanguageInEn, Assembly.GetExecutingAssembly())
            Else
                m_resourceManger = New ResourceManager(My.Resources.LanguageInFr, Assembly.GetExecutingAssembly())
            End If
        End Sub
    End Class
End Namespace
