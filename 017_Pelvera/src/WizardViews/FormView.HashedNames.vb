Imports System.Windows.Forms

Namespace WizardViews

''' <summary>
''' The page helpers under the (hashed) names that part 039's export wizard pages and part 022's schedule task pages call:
''' the banner title and description, and the error shown beside a control (FormView.ShowErrorMessage).
''' </summary>
Partial Public Class FormView

    Public Sub __n7fc9f99984959c3a45b80cfe(ByVal title As String)
        Me.Title = title
    End Sub

    Public Sub BYMBGZ(ByVal description As String)
        Me.Description = description
    End Sub

    Protected Sub ShowFieldError(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
        ShowErrorMessage(targetControl, message, caption, buttons, icon)
    End Sub

End Class

End Namespace
