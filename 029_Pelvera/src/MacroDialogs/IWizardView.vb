Namespace MacroDialogs

    ''' <summary>
    ''' Represents the view class 
    ''' </summary>
    Public Interface IWizardView
        ''' <summary>
        ''' Initializes the view.
        ''' </summary>
        Sub Initialize()
        ''' <summary>
        ''' Used to load the data from a stream.
        ''' </summary>
        Sub Load()
        ''' <summary>
        ''' Used to save the data to a stream.
        ''' </summary>
        Sub Save()
        ''' <summary>
        ''' Activates the view.
        ''' </summary>
        Sub Activate()
        ''' <summary>
        ''' De-activates the control.
        ''' </summary>
        Sub Deactivate()
        ''' <summary>
        ''' Validates the view.
        ''' </summary>
        Function Validate() As Boolean
    End Interface
End Namespace
