Namespace Pelvera.Windows.Application.UI
    ''' <summary>
    ''' 	IView defines interface for Views that are controlled by REWizardX 
    ''' </summary>
    Public Interface IView
        ReadOnly Property ViewName() As String
        Property Navigator() As INavigator
        Property IsDirty() As Boolean
        Sub Initialize()
        Sub Load()
        Sub Save()
        Sub Activate()
        Sub Deactivate()
        ''' <summary>
        ''' Validate reports only a Boolean; nothing here carries a reason for failure.
        ''' </summary>
        Function Validate() As Boolean
    End Interface
End Namespace
