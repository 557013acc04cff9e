' The add-profile dialog that the profile manager opens, written from its caller (it reads the
' dialog's result and UserName). 039's Pelvera.XPlica.UIManagement.Dialogs.ProfileDialog does the same
' but 015 can't reference 039 (039's Logging namespaces shadow 015's).
Namespace ItemImport

    ''' <summary>Asks for a user name and password and stores them as a logon profile.</summary>
    Public Class AddProfileDialog
        Inherits Form

        Private ReadOnly userNameTextBox As New TextBox With {.Dock = DockStyle.Top}
        Private ReadOnly passwordTextBox As New TextBox With {.Dock = DockStyle.Top, .UseSystemPasswordChar = True}
        Private ReadOnly okButton As New Button With {.Text = "OK", .Dock = DockStyle.Bottom}

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            Height = 140
            Controls.Add(passwordTextBox)
            Controls.Add(userNameTextBox)
            Controls.Add(okButton)
            AcceptButton = okButton
            AddHandler okButton.Click, AddressOf OkButton_Click
        End Sub

        Public ReadOnly Property UserName As String
            Get
                Return userNameTextBox.Text.Trim()
            End Get
        End Property

        ''' <summary>The profile is stored; the dialog closes with OK only when that succeeds.</summary>
        Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            If UserName <> String.Empty AndAlso Not Pelvera.DMS.ProfileManagerBase.IsProfileExists(UserName) AndAlso
                    Pelvera.DMS.ProfileManagerBase.AddProfile(UserName, passwordTextBox.Text) Then
                DialogResult = DialogResult.OK
            End If
        End Sub

    End Class

End Namespace

' The site pages (SiteConnectionPage, SiteCredentialsPage, BatchSourcePage) open the same dialog as
' SearchResultsUI.ConnectionDialog (add a profile, then they reload their profile lists).
Namespace SearchResultsUI

    Public Class ConnectionDialog
        Inherits ItemImport.AddProfileDialog

    End Class

End Namespace
