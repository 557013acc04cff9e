' Wizard page for the upgrade location step. It keeps the AppOptions object passed in by its
' creator and tells the wizard navigator which buttons to offer. Back, Next and Finish depend only
' on the view names the navigator reports, so the page behaves the same wherever it sits in the
' sequence.
Imports Options

Namespace Upgrade
Friend Class UpgradeLocationView
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition
    ''' <summary>
    ''' Shared options object, stored so that later code can read or change it.
    ''' </summary>
    Private upgrade As AppOptions
    Friend Sub New(ByVal name As String, ByVal upgrade As AppOptions)
        MyBase.New(name)
        Me.upgrade = upgrade
        Me.InitializeComponent()
    End Sub
    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered exactly when Next is not, so only the last view in the sequence
            ' can end the wizard.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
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
            ' Returning False lets the user go back without passing validation.
            Return False
        End Get
    End Property

#Region " Implementation of View overloads. "

#End Region

End Class
End Namespace
