' Stand-in for the activation-code dialog of the outside licensing library: it shows the machine
' ID (lblPID) and closes; it takes no code, so Fennodex_LicEvaluation.bPasswordOk stays False.
Imports System.Windows.Forms

Public Class CodigoInstal
    Inherits Form

    Public lblPID As Label

    Public Sub New()
        lblPID = New Label() With {.AutoSize = True, .Left = 12, .Top = 12}
        Dim closeButton As New Button() With {.Text = "OK", .Left = 12, .Top = 40, .DialogResult = DialogResult.Cancel}
        Controls.Add(lblPID)
        Controls.Add(closeButton)
        CancelButton = closeButton
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
