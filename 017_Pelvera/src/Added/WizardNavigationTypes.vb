' The navigation values that part 039's task wizard hands to Navigate (NextButton, BackButton, FinishButton): the values
' NavigatorBase.Navigate compares with.
Namespace Pelvera.Windows.Application.UI

    Public NotInheritable Class WizardNavigationTypes
        Public Shared ReadOnly [Next] As String = My.Resources.NAVIGATE_NEXT
        Public Shared ReadOnly Back As String = My.Resources.NAVIGATE_BACK
        Public Shared ReadOnly Finish As String = My.Resources.NAVIGATE_FINISH
    End Class

End Namespace

Namespace Pelvera.Dockit.UIManagement.Dialogs

    ''' <summary>The schedule password dialog (Pelvera.Windows.Application.Schedule) under the name that part 039's task
    ''' wizard and part 022's quick update views use.</summary>
    Public Class SchedulePasswordDialog
        Inherits Pelvera.Windows.Application.Schedule.SchedulePasswordDialog

        Public Sub New(ByVal settings As Pelvera.Windows.Application.Schedule.ISchedulePasswordSettings)
            MyBase.New(settings)
        End Sub
    End Class

End Namespace
