Imports System.Windows.Forms
Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class AdminCenterURL
    Private _url As String
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' An empty or whitespace-only field is rejected.
        If String.IsNullOrEmpty(URLTextBox.Text.Trim()) Then
            MessageBox.Show(Localization.AdminCenterURL, Localization.Caption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            URLTextBox.Focus()
            ' OKButton sets DialogResult to OK on click; resetting it to None keeps the dialog
            ' open.
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        End If
        _url = URLTextBox.Text
    End Sub

    Public ReadOnly Property URL() As String
        Get
            Return _url
        End Get
    End Property
End Class
End Namespace
