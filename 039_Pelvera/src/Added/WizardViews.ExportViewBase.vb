' The navigator base of the publish wizard (TaskWizards/TaskWizardForm) and its navigators (App\ExportTasks
' ExportTaskView, WebCopyTaskView, BulkWebTaskView), declared in no file; written from them. It is 017's NavigatorBase
' (through WizardViews.FormViewNavigator) over the ExportWizard pages (WizardViews.WizardPageBase), under the names these callers use.
Imports Pelvera.Windows.Application.UI

Namespace WizardViews

Public MustInherit Class ExportViewBase
    Inherits FormViewNavigator
    Implements IViewHost

    ''' <summary>
    ''' The values TaskWizardForm's buttons hand to Navigate.
    ''' </summary>
    Public Const [NEXT] As String = "Next"
    Public Const BACK As String = "Back"

    ''' <summary>
    ''' Raised each time a page is shown, with its banner text and the page.
    ''' </summary>
    Public Event ViewChanged(ByVal sender As Object, ByVal e As NavigatorStateEventArgs)

    Shared Sub New()
        ' The publish wizard's run, summary, rules and mapping pages (ExportTaskView.Initialize's keys).
        WizardView.SetViewNames(Strings2.MigrateTaskRunForm, Strings2.MigrateSummaryForm,
                                Strings2.MigrateUseConnectionSettingsForm, Strings2.MigrateMappingGridForm)
    End Sub

    Public Sub New(ByVal container As System.Windows.Forms.Panel)
        MyBase.New(container)
    End Sub

    ''' <summary>
    ''' Called once per page name, the first time that page is shown.
    ''' </summary>
    Protected MustOverride Shadows Function CreateFormView(ByVal viewName As String) As WizardPageBase

    Friend NotOverridable Overrides Function CreatePage(ByVal viewName As String) As FormView
        Return CreateFormView(viewName)
    End Function

    ''' <summary>
    ''' The page order (NavigatorBase's ViewNames).
    ''' </summary>
    Protected ReadOnly Property Interfaces() As LinkedList(Of String)
        Get
            Return ViewNames
        End Get
    End Property

    Protected ReadOnly Property PageOrder() As LinkedList(Of String)
        Get
            Return ViewNames
        End Get
    End Property

    ''' <summary>
    ''' The pages built so far, by name (NavigatorBase's ViewContainer).
    ''' </summary>
    Protected ReadOnly Property LoadedViews() As Dictionary(Of String, Pelvera.Windows.Application.UI.IView)
        Get
            Return ViewContainer
        End Get
    End Property

    Protected ReadOnly Property CreatedPages() As Dictionary(Of String, Pelvera.Windows.Application.UI.IView)
        Get
            Return ViewContainer
        End Get
    End Property

    ''' <summary>
    ''' The page shown in the container panel, or Nothing.
    ''' </summary>
    Protected ReadOnly Property ActiveView() As Pelvera.Windows.Application.UI.IView
        Get
            Return GetActiveView()
        End Get
    End Property

    Protected ReadOnly Property DisplayedView() As Pelvera.Windows.Application.UI.IView
        Get
            Return GetActiveView()
        End Get
    End Property

    Public Property FirstLoad() As Boolean

    Protected Sub SetFirstLoad(ByVal value As Boolean)
        FirstLoad = value
    End Sub

    ''' <summary>
    ''' The sites the connection pages opened (IViewHost's SourceWeb/DestinationWeb).
    ''' </summary>
    Public Property SourceLocation() As SiteConnection Implements IViewHost.SourceWeb
    Public Property DestinationLocation() As SiteConnection Implements IViewHost.DestinationWeb

    ''' <summary>
    ''' Navigate under the form's values: NEXT and BACK are NavigatorBase's next and back.
    ''' </summary>
    Public Shadows Function Navigate(ByVal navigateValue As String) As Boolean
        Select Case navigateValue
            Case [NEXT]
                navigateValue = WizardNavigationTypes.Next
            Case BACK
                navigateValue = WizardNavigationTypes.Back
        End Select
        Return MyBase.Navigate(navigateValue)
    End Function

    Private Sub RaiseViewChanged(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles Me.ViewActivated
        RaiseEvent ViewChanged(Me, New NavigatorStateEventArgs(e.BannerTitle, e.BannerDescription, TryCast(e.View, WizardPageBase)))
    End Sub

End Class

''' <summary>
''' The page a navigator has just shown, with its banner title and description.
''' </summary>
Public Class NavigatorStateEventArgs
    Inherits EventArgs

    Public Sub New(ByVal title As String, ByVal description As String, ByVal attachedView As WizardPageBase)
        Me.Title = title
        Me.Description = description
        Me.AttachedView = attachedView
    End Sub

    Public ReadOnly Property Title() As String
    Public ReadOnly Property Description() As String
    Public ReadOnly Property AttachedView() As WizardPageBase

End Class

End Namespace
