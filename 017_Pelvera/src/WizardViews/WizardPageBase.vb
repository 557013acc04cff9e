Imports Pelvera.Windows.Application.UI

Namespace WizardViews

''' <summary>
''' Base of the wizard pages: a FormView that the navigator shows, that reports its lifecycle as an
''' IWizardPage and its buttons as IWizardNavigation. A page overrides the button flags or
''' implements them itself (through IWizardPage, IView, IPage, …); a page that does neither offers
''' Back and Next where the navigator has a view before or after it, Finish on the last page, and
''' Cancel always.
''' </summary>
Public Class WizardPageBase
    Inherits WizardView
    Implements IWizardPage, IWizardNavigation

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal viewName As String)
        MyBase.New(viewName)
    End Sub

    Private Sub IWizardPage_Initialize() Implements IWizardPage.Initialize
        Initialize()
    End Sub

    Private Sub IWizardPage_Load() Implements IWizardPage.Load
        Load()
    End Sub

    Private Sub IWizardPage_Save() Implements IWizardPage.Save
        Save()
    End Sub

    Private Sub IWizardPage_Activate() Implements IWizardPage.Activate
        Activate()
    End Sub

    Private Sub IWizardPage_Deactivate() Implements IWizardPage.Deactivate
        Deactivate()
    End Sub

    Private Function IWizardPage_Validate() As Boolean Implements IWizardPage.Validate
        Return Validate()
    End Function

    Public Overridable ReadOnly Property SupportsNext() As Boolean Implements IWizardNavigation.SupportsNext
        Get
            Return Navigator IsNot Nothing AndAlso Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsBack() As Boolean Implements IWizardNavigation.SupportsBack
        Get
            Return Navigator IsNot Nothing AndAlso Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsFinish() As Boolean Implements IWizardNavigation.SupportsFinish
        Get
            Return Navigator IsNot Nothing AndAlso Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public Overridable ReadOnly Property SupportsCancel() As Boolean Implements IWizardNavigation.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public Overridable ReadOnly Property ValidateOnBack() As Boolean Implements IWizardNavigation.ValidateOnBack
        Get
            Return False
        End Get
    End Property

End Class

End Namespace
