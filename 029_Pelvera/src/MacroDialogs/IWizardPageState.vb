Namespace MacroDialogs

    ''' <summary>
    '''   Interface for exchanging the status between the wizard and the interface.
    ''' </summary>
    <Obsolete()> _
    Public Interface IWizardPageState
        ''' <summary>
        ''' Checks whether a page has any changes.
        ''' </summary>
        ''' <value>true, if the page has been dirty.</value>
        Property IsDirty() As Boolean

        ''' <summary>
        ''' Checks whether the current status information is requested by the SetButtonVisibility method.
        ''' </summary>
        ''' <value>true, if the requestor is SetButtonVisibility method.</value>
        ReadOnly Property CalledByButtonVisibilityRequest() As Boolean

        ''' <summary>
        ''' Sets the button visibility status.
        ''' </summary>
        ''' <param name="view">The transition settings which denote the button visibility.</param>
        Sub SetButtonVisibility(ByVal view As IWizardNavigationSupport)

    End Interface

End Namespace
