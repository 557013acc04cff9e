' Maps the stored list delimiter onto a radio-button choice, and enables the custom text box only
' while the free-text option is checked.
Namespace App.Dialogs
Public Class DelimiterOptionsForm
    Public Sub New()
        InitializeComponent()
        savedSettings = New SettingsStore()
    End Sub
    Private Sub Dialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not savedSettings Is Nothing Then
            ' Any value other than the two tied to the comma and tab buttons selects the free-text
            ' option.
            Select Case savedSettings.GetListDelimiter()
                Case StringTable.Text8200L2()
                    Me.CommaRadioButton.Checked = True
                Case StringTable.Text13014L2()
                    Me.TabRadioButton.Checked = True
                Case Else
                    ' Checking this raises CheckedChanged, which enables the text box before the
                    ' next line fills it.
                    Me.OthersRadioButton.Checked = True
                    DelimiterTextBox.Text = savedSettings.GetListDelimiter()
            End Select
        End If
    End Sub

    Private Sub CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OthersRadioButton.CheckedChanged, CommaRadioButton.CheckedChanged, TabRadioButton.CheckedChanged
        DelimiterTextBox.Enabled = OthersRadioButton.Checked
    End Sub
End Class
End Namespace
