' The wizard contracts of another version that the export wizard pages (App\Export\Ui, ExportWizard,
' ExportTemplateWizard, ReferenceSelection) implement and call, written from those pages: each page interface
' is part 017's button flags (IWizardViewTransition) under the name a page implements them by, and the
' page's lifecycle where the page implements it through the interface. The pages' BackgroundTask and
' ProgressEventArgs are part 027's WizardViews ones (027 Added/WizardViews.BackgroundTask*.vb).
Imports Pelvera.Windows.Application.UI

Namespace WizardFramework

    Public Interface IWizardPage
        Inherits IWizardViewTransition
    End Interface

    Public Interface INavigable
        Inherits IWizardViewTransition
    End Interface

    Public Interface IWizardStep
        Inherits IWizardViewTransition
    End Interface

    Public Interface IWizardPageView
        Inherits IWizardViewTransition
    End Interface

    Public Interface IDataTaskUIView
        Inherits IWizardViewTransition
    End Interface

    ''' <summary>The button flags with the page's Load and Save (CheckInOptionsPage).</summary>
    Public Interface INavigationView
        Inherits IWizardViewTransition
        Sub Load()
        Sub Save()
    End Interface

End Namespace

Namespace WizardViews

    ''' <summary>The button flags under the name the export template wizard's destination site page implements them by.</summary>
    Public Interface IConnectionPage
        Inherits IWizardViewTransition
    End Interface

End Namespace

Namespace WizardViews

    ''' <summary>The button flags under the name the export template wizard's template settings page implements them by, with its check.</summary>
    Public Interface IWizardViewBase
        Inherits IWizardViewTransition
        Function Validate() As Boolean
    End Interface

End Namespace
