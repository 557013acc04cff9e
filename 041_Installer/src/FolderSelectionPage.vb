Option Strict On

Partial Friend Class FolderSelectionPage
    Implements IWizardPage

    Friend Sub New(ByVal viewName As String, ByVal wizardNavigator As WizardNavigator)
        MyBase.New(viewName)
        m_Navigator = wizardNavigator
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Enables the predefined Cancel button.
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Enables the predefined Finish button.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' Finish is offered only when the navigator reports no next view, so Finish and Next
            ' are never enabled together.
            Return If(Navigator.NextViewName = String.Empty, True, False)
        End Get
    End Property

    ''' <summary>
    ''' Enables the predefined Back button.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            ' An empty previous view name marks the first page, where Back is hidden.
            Return If(Navigator.PreviousViewName = String.Empty, False, True)
        End Get
    End Property

    ''' <summary>
    ''' Enables the predefined Next button.
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return If(Navigator.NextViewName = String.Empty, False, True)
        End Get
    End Property

    ''' <summary>
    ''' Whether the view is validated when the Back button is clicked.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            ' Going back skips validation, so the user can leave even with an invalid folder
            ' choice.
            Return False
        End Get
    End Property

End Class
