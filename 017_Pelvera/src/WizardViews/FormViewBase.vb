Imports Pelvera.Windows.Application.UI

Namespace WizardViews

''' <summary>
''' NavigatorBase under the page type of the WizardViews wizards: it creates its views as WizardViews.FormView.
''' FormViewBase names that creation CreateFormView again, so this class turns NavigatorBase's
''' call into CreatePage.
''' </summary>
Public MustInherit Class FormViewNavigator
    Inherits NavigatorBase

    Public Sub New(ByVal containerPanel As System.Windows.Forms.Panel)
        MyBase.New(containerPanel)
    End Sub

    Protected NotOverridable Overrides Function CreateFormView(ByVal viewName As String) As Pelvera.Windows.Application.UI.FormView
        Return CreatePage(viewName)
    End Function

    Friend MustOverride Function CreatePage(ByVal viewName As String) As FormView

End Class

''' <summary>
''' The wizard navigator the wizard forms host: derived classes list the page names in TasksList
''' (Initialize) and build each page in CreateFormView. LoadSettings shows the first page;
''' StepChanged tells the form each time a page is shown, with the banner text and the page.
''' </summary>
Public MustInherit Class FormViewBase
    Inherits FormViewNavigator

    Public Event StepChanged(ByVal sender As Object, ByVal e As StepChangedEventArgs)

    Public Sub New(ByVal containerPanel As System.Windows.Forms.Panel)
        MyBase.New(containerPanel)
    End Sub

    ''' <summary>
    ''' Called once per page name, the first time that page is shown.
    ''' </summary>
    Protected MustOverride Shadows Function CreateFormView(ByVal viewName As String) As FormView

    Friend NotOverridable Overrides Function CreatePage(ByVal viewName As String) As FormView
        Return CreateFormView(viewName)
    End Function

    ''' <summary>
    ''' Set by a navigator whose OnBeforeDeactiviate rechecks other pages when a page is left.
    ''' </summary>
    Public Property AllowOnBeforeDeactivate As Boolean

    ''' <summary>
    ''' The page order (NavigatorBase's ViewNames).
    ''' </summary>
    Protected ReadOnly Property TasksList() As LinkedList(Of String)
        Get
            Return ViewNames
        End Get
    End Property

    ''' <summary>
    ''' The pages built so far, by name (NavigatorBase's ViewContainer).
    ''' </summary>
    Protected ReadOnly Property GetWindowsList() As Dictionary(Of String, Pelvera.Windows.Application.UI.IView)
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

    ''' <summary>
    ''' Fills the page list from the settings and shows the first page.
    ''' </summary>
    Public Sub LoadSettings()
        StartNavigation()
    End Sub

    ''' <summary>
    ''' Hands each shown page on as StepChanged, with the banner text NavigatorBase works out
    ''' (step number and page title, page description).
    ''' </summary>
    Private Sub RaiseStepChanged(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles Me.ViewActivated
        RaiseEvent StepChanged(Me, New StepChangedEventArgs(e.View, e.BannerTitle, e.BannerDescription))
    End Sub

End Class

''' <summary>
''' The page a navigator has just shown, with its banner title and description.
''' </summary>
Public Class StepChangedEventArgs
    Inherits EventArgs

    Private ReadOnly _control As Object
    Private ReadOnly _titleText As String
    Private ReadOnly _descriptionText As String

    Public Sub New(ByVal control As Object, ByVal titleText As String, ByVal descriptionText As String)
        _control = control
        _titleText = titleText
        _descriptionText = descriptionText
    End Sub

    Public ReadOnly Property Control() As Object
        Get
            Return _control
        End Get
    End Property

    Public ReadOnly Property TitleText() As String
        Get
            Return _titleText
        End Get
    End Property

    Public ReadOnly Property DescriptionText() As String
        Get
            Return _descriptionText
        End Get
    End Property

End Class

End Namespace
