' Shows the bulk-import user-information choice from the task settings as three option controls
' and writes the chosen one back. The constructor stores the settings' BulkImportUserOptions
' object. Load turns its option value into one checked control, and Save turns the checked control
' back into an option value on that same stored object. The Finish, Back and Next flags come only
' from the navigator's next and previous view names.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Public Class BulkImportUserInfo
    Inherits WizardViews.WizardPageBase
    Implements IWizardViewTransition

    Dim _taskSettings As XPlica.Exporting.Model.TaskSettings
    Dim _bulkImportUserInfoOptions As XPlica.Exporting.Model.BulkImportUserInfoOptions

    Sub New(ByVal viewName As String, ByVal settings As XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        ' This is read once here, so Load and Save work on this stored value and do not reread the
        ' settings.
        _bulkImportUserInfoOptions = _taskSettings.BulkImportUserOptions
        InitializeComponent()
    End Sub
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only when there is no next view, which makes it the exact
            ' complement of SupportsNext.
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Going back never runs validation on this page.
            Return False
        End Get
    End Property
    Public Overrides Sub Load()
        Try
            ' An option value outside these three cases leaves every control as it was.
            Select Case _bulkImportUserInfoOptions.option
                Case Exporting.Model.BulkImportUserInfoOptions.UserInfoOptions.KeepSourceUserInformation
                    OriginalUserInfoOption.Checked = True
                    Exit Select
                Case Exporting.Model.BulkImportUserInfoOptions.UserInfoOptions.SetToSystemAccount
                    SystemAccountOption.Checked = True
                    Exit Select

                Case Exporting.Model.BulkImportUserInfoOptions.UserInfoOptions.None
                    NoneUserOption.Checked = True
                    Exit Select

            End Select

        Catch ex As Exception

            ' Only the message is logged and the exception is swallowed, so the base Load in
            ' Finally still runs.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Wizards, My.Resources.Load, ex.Message)

        Finally
            MyBase.Load()
        End Try

    End Sub
    Public Overrides Sub Save()
        Try
            If OriginalUserInfoOption.Checked Then
                _bulkImportUserInfoOptions.option = Exporting.Model.BulkImportUserInfoOptions.UserInfoOptions.KeepSourceUserInformation
            ElseIf SystemAccountOption.Checked Then
                _bulkImportUserInfoOptions.option = Exporting.Model.BulkImportUserInfoOptions.UserInfoOptions.SetToSystemAccount
            Else
                ' Anything that is neither the original nor the system account choice is saved as
                ' None, including the case where no control is checked.
                _bulkImportUserInfoOptions.option = Exporting.Model.BulkImportUserInfoOptions.UserInfoOptions.None
            End If

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Wizards, My.Resources.Save, ex.Message)

        Finally
            ' Runs even when mapping failed, so the base save always follows.
            MyBase.Save()
        End Try

    End Sub
End Class
End Namespace
