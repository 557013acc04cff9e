Imports System.Net
Imports System.Windows.Forms

Namespace Pelvera.SharePoint.Remoting.UI.Utilities
	Public Class CredentialDialog
		Implements ICredentialDialog

#Region "Constructor"
		Public Sub New()

			'This call is required by the Windows Form Designer.
			InitializeComponent()

			'Add any initialization after the InitializeComponent() call.

		End Sub
#End Region

#Region "Public Properties"

		Public Property UseCurrentUserContext() As Boolean Implements ICredentialDialog.UseCurrentUserContext
			Get
				Return Me.optCurrentUserContext.Checked
			End Get
			Set(ByVal value As Boolean)
				Me.optCurrentUserContext.Checked = value
			End Set
		End Property

		Public Property UserName() As String Implements ICredentialDialog.UserName
			Get
				Return Me.txtUserName.Text
			End Get
			Set(ByVal value As String)
				Me.txtUserName.Text = value
			End Set
		End Property

		''' <summary>
		''' Built anew from the control values on each read; the current-user option returns the
		''' process's default credentials and ignores whatever was typed.
		''' </summary>
		Public ReadOnly Property Credential() As ICredentials Implements ICredentialDialog.Credential
			Get
				If Me.UseCurrentUserContext Then
					Return CredentialCache.DefaultCredentials
				Else
					Dim userName As String
					Dim userDomain As String
					Dim fullUserName As String
					' The backslash test uses the raw text and the split trims it, so
					' "contoso\johndoe" becomes user johndoe in domain contoso; names without a
					' backslash, such as johndoe@contoso, pass whole as the user name.
					If Me.txtUserName.Text.Contains("\") Then
						fullUserName = Me.txtUserName.Text.Trim
						userName = String.Empty
						userDomain = String.Empty
						Me.GetUserAndDomainName(Me.txtUserName.Text, userName, userDomain)
						Return New NetworkCredential(userName, Me.txtPassword.Text, userDomain)
					Else
						Return New NetworkCredential(Me.txtUserName.Text, Me.txtPassword.Text)
					End If
				End If
			End Get
		End Property

#End Region

#Region "Form Events/Subroutines"

		Private Sub optUseUserContext_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optUseUserContext.CheckedChanged
			' Labels and text boxes are usable only while explicit entry is selected, so they
			' track this option's state.
			Me.lblUserName.Enabled = Me.optUseUserContext.Checked
			Me.lblPassword.Enabled = Me.optUseUserContext.Checked
			Me.ExampleLabel.Enabled = Me.optUseUserContext.Checked
			Me.txtUserName.Enabled = Me.optUseUserContext.Checked
			Me.txtPassword.Enabled = Me.optUseUserContext.Checked
		End Sub

		Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
			If Me.ValidateUserCredentials Then
				Me.DialogResult = DialogResult.OK
				Me.Close()
			End If
		End Sub

		Private Function ValidateUserCredentials() As Boolean
			' Only explicit entry is validated; with the current-user option selected the method
			' returns True without checks.
			If Me.optUseUserContext.Checked Then
				Dim cloneText As String = Me.txtUserName.Text.Trim
				' The first backslash and @ are checked against the start and the last ones against
				' the end. -1 when absent matches neither 0 nor endindex once an empty name is rejected.
				Dim index As Integer = cloneText.IndexOf("\"c)
				Dim at As Integer = cloneText.IndexOf("@"c)
				Dim endindex As Integer = cloneText.Length - 1

				If [String].IsNullOrEmpty(cloneText) Then
					MessageBox.Show("Enter valid user name" & vbCr & vbLf & vbTab & vbTab & _
						"OR" & vbCr & vbLf & "Enter valid user name in any ONE of the following formats:" & _
						vbCr & vbLf & "   - contoso\johndoe" & vbCr & vbLf & "   - johndoe@contoso" & _
						vbCr & vbLf & "   - johndoe", "SharePoint Login", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return False
				End If

				' "contoso\" ends in a backslash and "@contoso" starts with @, so both are
				' rejected, while "johndoe@contoso" passes because its only @ sits at 7 within
				' 0..14.
				If (index = 0 OrElse cloneText.LastIndexOf("\"c) = endindex) OrElse (at = 0 OrElse cloneText.LastIndexOf("@"c) = endindex) Then
					MessageBox.Show( _
						"Enter valid user name in any ONE of the following formats:" & vbCr & vbLf & "   - " + _
					   "contoso\johndoe" & vbCr & vbLf & "   - johndoe@contoso" & vbCr & vbLf & "   - johndoe", "SPListM" _
					   , MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return False
				End If
			End If
			Return True
		End Function

		Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
			Me.DialogResult = DialogResult.Cancel
			Me.Close()
		End Sub

		Private Sub CredentialDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
			Dim currentUser As String = Environment.UserDomainName & "\" & Environment.UserName
			' The case-insensitive match lets a stored "CONTOSO\JohnDoe" still select the
			' current-user option.
			If String.Compare(Me.UserName, currentUser, StringComparison.InvariantCultureIgnoreCase) = 0 Then
				Me.UseCurrentUserContext = True
			Else
				' Checking this option raises CheckedChanged when its value changes, which enables
				' the fields before the password box takes focus.
				Me.optUseUserContext.Checked = True
				Me.txtPassword.Focus()
			End If
		End Sub

#End Region

#Region "Private Function"

		''' <summary>
		''' Gets the user name and domain name from the domainUserName parameter.
		''' </summary>
		''' <returns>Boolean</returns>
		''' <remarks>Returns true if the username and domian are parsed properly. Otherwise returns False.</remarks>
		Public Function GetUserAndDomainName(ByVal domainUserName As String, ByRef userName As String, _
		 ByRef domainName As String) As Boolean
			Dim bRet As Boolean = True
			Dim backSlash As Integer = -1
			Try
				domainUserName = domainUserName.Trim
				backSlash = domainUserName.IndexOf("\"c)
				' A backslash at index 0, a trailing backslash or none at all leaves the whole
				' trimmed text as the user name with an empty domain; "contoso\johndoe" splits at
				' index 7 into contoso and johndoe.
				If backSlash > 0 And Not domainUserName.EndsWith("\") Then
					domainName = domainUserName.Substring(0, backSlash)
					userName = domainUserName.Substring(backSlash + 1)
				Else
					domainName = String.Empty
					userName = domainUserName
				End If
			Catch ex As Exception
				bRet = False
				Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CredentialDialog", "GetUserAndDomainName", ex.Message)
			End Try
			Return bRet
		End Function

#End Region

End Class
End Namespace
