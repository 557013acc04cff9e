' The quick-update wizard's first page, which no file of the first commit holds: written from its caller
' (Navigators/DefaultTaskNavigator creates it with its view name and the task settings and sets its Description) as a
' plain page on its siblings' base. It takes the site address (the task's DestinationSite.URL, which UrlSelectionView
' connects to) and chooses the account the wizard's pages connect with: the host's Credential, which UrlSelectionView
' and its dialogs read.
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.AllList.Updating.Model

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.QuickUpdateViews

    Public Class UrlCredentialView
        Inherits FormView
        Implements IWizardViewTransition

        Private ReadOnly _taskSettings As TaskSettings
        Friend WithEvents UrlText As New TextBox With {.Name = "UrlText", .Width = 400}
        Friend WithEvents CurrentAccountOption As New RadioButton With {.Name = "CurrentAccountOption", .Checked = True, .AutoSize = True}
        Friend WithEvents OtherAccountOption As New RadioButton With {.Name = "OtherAccountOption", .AutoSize = True}
        Friend WithEvents UserNameText As New TextBox With {.Name = "UserNameText", .Width = 240, .Enabled = False}
        Friend WithEvents PasswordText As New TextBox With {.Name = "PasswordText", .Width = 240, .Enabled = False, .UseSystemPasswordChar = True}
        Friend WithEvents DomainText As New TextBox With {.Name = "DomainText", .Width = 240, .Enabled = False}

        Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            _taskSettings = settings
            CurrentAccountOption.Text = "Current Windows account"
            OtherAccountOption.Text = "Other account"
            UrlText.Text = settings.DestinationSite.URL
            Dim layout As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(12)}
            layout.Controls.Add(New Label With {.Text = "Site URL", .AutoSize = True}, 0, 0)
            layout.Controls.Add(UrlText, 1, 0)
            layout.Controls.Add(CurrentAccountOption, 0, 1)
            layout.SetColumnSpan(CurrentAccountOption, 2)
            layout.Controls.Add(OtherAccountOption, 0, 2)
            layout.SetColumnSpan(OtherAccountOption, 2)
            layout.Controls.Add(New Label With {.Text = "User name", .AutoSize = True}, 0, 3)
            layout.Controls.Add(UserNameText, 1, 3)
            layout.Controls.Add(New Label With {.Text = "Password", .AutoSize = True}, 0, 4)
            layout.Controls.Add(PasswordText, 1, 4)
            layout.Controls.Add(New Label With {.Text = "Domain", .AutoSize = True}, 0, 5)
            layout.Controls.Add(DomainText, 1, 5)
            Controls.Add(layout)
        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm)
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        Private Sub UrlText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles UrlText.TextChanged
            IsDirty = True
        End Sub

        Private Sub AccountOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OtherAccountOption.CheckedChanged
            UserNameText.Enabled = OtherAccountOption.Checked
            PasswordText.Enabled = OtherAccountOption.Checked
            DomainText.Enabled = OtherAccountOption.Checked
            IsDirty = True
        End Sub

        Public Overrides Function Validate() As Boolean
            If UrlText.Text.Trim().Length = 0 Then
                ShowErrorMessage(UrlText, "Enter the site URL.")
                Return False
            End If
            If OtherAccountOption.Checked AndAlso UserNameText.Text.Trim().Length = 0 Then
                ShowErrorMessage(UserNameText, "Enter the user name.")
                Return False
            End If
            Return True
        End Function

        ''' <summary>Keeps the site address in the task and hands the chosen account to the wizard (its Credential).</summary>
        Public Overrides Sub Save()
            _taskSettings.DestinationSite.URL = UrlText.Text.Trim().TrimEnd("/"c)
            Dim wizard = TryCast(Me.ParentForm, TaskWizardForm)
            If wizard Is Nothing Then Return
            If OtherAccountOption.Checked Then
                wizard.Credential = New System.Net.NetworkCredential(UserNameText.Text.Trim(), PasswordText.Text, DomainText.Text.Trim())
            Else
                wizard.Credential = System.Net.CredentialCache.DefaultCredentials
            End If
        End Sub

    End Class

End Namespace
