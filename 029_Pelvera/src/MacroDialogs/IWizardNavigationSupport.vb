Namespace MacroDialogs
    ''' <summary>
    ''' Represents the view transitions.
    ''' </summary>
    Public Interface IWizardNavigationSupport
        ''' <summary>
        ''' Whether the view supports the 'Next' transition 
        ''' </summary>
        ReadOnly Property SupportsNext() As Boolean
        ''' <summary>
        ''' Whether the view supports the 'Back' transition 
        ''' </summary>
        ReadOnly Property SupportsBack() As Boolean
        ''' <summary>
        ''' Whether the view supports the 'Finish' transition 
        ''' </summary>
        ReadOnly Property SupportsFinish() As Boolean
        ''' <summary>
        ''' Whether the view supports the 'Cancel' transition 
        ''' </summary>
        ReadOnly Property SupportsCancel() As Boolean


        ''' <summary>
        ''' Read-only like the Supports flags, so callers cannot change it and its value comes from
        ''' the implementing view.
        ''' </summary>
        ReadOnly Property ValidateOnBack() As Boolean
    End Interface
End Namespace
