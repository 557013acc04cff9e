' Wizard page that shows a summary of the task being configured, worded by the task's action type,
' and tells the wizard which buttons to offer. The constructor keeps the task settings, and Load
' later reads their action type, builds the text from resource strings and shows it in the label.
' Button availability follows the navigator's previous and next view names.
Namespace SiteWizard
Partial Friend Class TaskSummaryView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

    Private _taskBase As Pelvera.DocKIT.AllList.TaskBase

    Friend Sub New(ByVal hosterViewName As String, ByVal taskSettings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        MyBase.New(hosterViewName)

        ' Load reads only the action type from this object.
        _taskBase = taskSettings

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only when no next view exists. SupportsNext returns the exact
            ' opposite, so exactly one of Next or Finish is enabled.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is enabled unless this is the first view.
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Going back skips validation, so the user can leave this page without any checks.
            Return False
        End Get
    End Property


    Public Overrides Sub Load()
        Dim str As New System.Text.StringBuilder
        Try
            ' Only Modify and Add build any text. Any other action type leaves the label empty.
            Select Case _taskBase.GetActionType()
                Case Pelvera.DocKIT.AllList.BaseActionType.Modify
                    str.AppendLine(AllListUpdatingWizard.ResourceStrings.ModifyUserPermissionsTaskDescription())
                    str.AppendLine("")
                    str.AppendLine(AllListUpdatingWizard.ResourceStrings.ThisWizardDefines())
                    str.AppendLine("")
                    str.AppendLine(AllListUpdatingWizard.ResourceStrings.ExistingPermissionNote())
                    str.AppendLine(AllListUpdatingWizard.ResourceStrings.NoPermissionNote())
                    str.AppendLine("")
                Case Pelvera.DocKIT.AllList.BaseActionType.Add
                    str.AppendLine(AllListUpdatingWizard.ResourceStrings.AssignUserPermissionsTaskDescription())
                    str.AppendLine("")
                    str.AppendLine(AllListUpdatingWizard.ResourceStrings.ThisWizardDefines())
                    str.AppendLine("")
                    str.AppendLine(AllListUpdatingWizard.ResourceStrings.AssignEvenIfNoPermissionNote())
                    str.AppendLine(AllListUpdatingWizard.ResourceStrings.FilterOptionNote())
                    str.AppendLine("")
            End Select
        Catch ex As Exception
            ' If the action-type lookup or a resource lookup throws, only the message is logged,
            ' and the page still loads with whatever text was built before the failure.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskSummaryView", AllListUpdatingWizard.ResourceStrings.LoadMethodName(), ex.Message)
        Finally
            ' Finally makes sure the label is set and the base Load runs, even after an error.
            DescriptionLabel.Text = str.ToString()
            MyBase.Load()
        End Try
    End Sub
End Class
End Namespace
