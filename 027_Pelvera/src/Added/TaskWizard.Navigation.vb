' The task wizard's frame as TaskWizard/TaskConfigurator, TaskWizard/TaskWizardForm and the TaskWizard2 navigators
' call it; the first commit holds none of these types. Written from those callers, in the way of 020's
' DocumentTools.WizardNavigator (the same frame for another page type): the navigator keeps the pages in the order
' they are added, shows one at a time in the form's panel, and reports the buttons' state and the banner.
Imports System.Windows.Forms

Namespace AppEnvironmentHost

    ''' <summary>The wizard's session (TaskConfigurator): what the form reads from it are its own members.</summary>
    Public MustInherit Class IWizardSession
    End Class

    ''' <summary>The buttons' state and the banner of the page shown.</summary>
    Public Class NavigationState
        Public Property CanGoBack As Boolean
        Public Property CanGoNext As Boolean
        Public Property BannerTitle As String
        Public Property BannerDescription As String
        ''' <summary>The page's place after the first one (0 for the first page, whose banner shows only its title).</summary>
        Public Property BannerTitleSequenceNumber As Integer
    End Class

    Public Class NavigationEventArgs
        Inherits EventArgs

        Private ReadOnly _navigationState As NavigationState

        Public Sub New(ByVal state As NavigationState)
            _navigationState = state
        End Sub

        Public ReadOnly Property NavigationState As NavigationState
            Get
                Return _navigationState
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The task wizard's navigator: a subclass adds its pages in Initialize; PopulatePageContainerPanelControls shows
    ''' the first page in the form's panel. Next and Finish check the page shown (Validate) and write it back (Save);
    ''' Back leaves it as it is.
    ''' </summary>
    Public MustInherit Class IWizardPageNavigator
        Implements IDisposable, SourceModels.FillInWizard

        Private ReadOnly _pages As New List(Of WizardFramework.WizardPageBase)
        Private _containerPanel As Panel
        Private _currentIndex As Integer = -1
        Private _wizardBaseObject As IWizardSession

        Public Event NavigationStateChange(ByVal sender As Object, ByVal ea As NavigationEventArgs)

        Public MustOverride Sub Initialize()

        Protected Sub AddPage(ByVal page As WizardFramework.WizardPageBase)
            _pages.Add(page)
            If TypeOf page Is INavigatorPage Then DirectCast(page, INavigatorPage).TaskItem = Me
        End Sub

        ''' <summary>The wizard context of the navigator's task (the pages on WizardContext read and write the task through it).</summary>
        Public Overridable ReadOnly Property SelectedFillInfield As ApplicationHost.Document Implements SourceModels.FillInWizard.SelectedFillInfield
            Get
                Dim owner As ImportModel.ITaskSettingsReceiver = TryCast(Me, ImportModel.ITaskSettingsReceiver)
                If owner Is Nothing OrElse owner.Tasksettings Is Nothing Then Return Nothing
                Return owner.Tasksettings.WizardContext
            End Get
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                Return _pages.Count
            End Get
        End Property

        ''' <summary>The page shown, or Nothing before the first page is shown.</summary>
        Public ReadOnly Property CurrentPage As WizardFramework.WizardPageBase
            Get
                If _currentIndex < 0 Then Return Nothing
                Return _pages(_currentIndex)
            End Get
        End Property

        ''' <summary>The wizard's session (TaskConfigurator) that opened the form.</summary>
        Public ReadOnly Property WizardBaseObject As IWizardSession
            Get
                Return _wizardBaseObject
            End Get
        End Property

        Public Sub SetWizardBaseObject(ByVal value As IWizardSession)
            _wizardBaseObject = value
        End Sub

        ''' <summary>A page's values changed: it is written back when the wizard leaves it or finishes.</summary>
        Public Overridable Sub SetDirty(ByVal page As WizardFramework.WizardPageBase) Implements SourceModels.FillInWizard.SetDirty
            page.IsDirty = True
        End Sub

        ''' <summary>Shows the first page in the given panel (the form's page container).</summary>
        Public Sub PopulatePageContainerPanelControls(ByVal panel As Panel)
            _containerPanel = panel
            If _pages.Count > 0 Then ShowPage(0)
        End Sub

        Public Function Navigate(ByVal navigation As Pelvera.DocKIT.PageNavigation) As Boolean
            Dim page As WizardFramework.WizardPageBase = CurrentPage
            If page Is Nothing Then Return False
            Select Case navigation
                Case Pelvera.DocKIT.PageNavigation.Next
                    If _currentIndex >= _pages.Count - 1 OrElse Not page.Validate() Then Return False
                    page.Save()
                    ShowPage(_currentIndex + 1)
                Case Pelvera.DocKIT.PageNavigation.Back
                    If _currentIndex = 0 Then Return False
                    If page.ValidateOnBack Then
                        If Not page.Validate() Then Return False
                        page.Save()
                    End If
                    ShowPage(_currentIndex - 1)
                Case Pelvera.DocKIT.PageNavigation.Finish
                    If Not page.Validate() Then Return False
                    If page.IsDirty Then page.Save()
            End Select
            Return True
        End Function

        Private Sub ShowPage(ByVal index As Integer)
            If _currentIndex >= 0 Then
                _pages(_currentIndex).Deactivate()
                _containerPanel.Controls.Remove(_pages(_currentIndex))
            End If
            _currentIndex = index
            Dim page As WizardFramework.WizardPageBase = _pages(index)
            ' A page of the other version's wizard reads its task through its wizard (this navigator).
            Dim wizardPage As ReportData.WizardPageBase = TryCast(page, ReportData.WizardPageBase)
            If wizardPage IsNot Nothing Then wizardPage.Wizard = Me
            page.Font = _containerPanel.Font
            _containerPanel.Controls.Add(page)
            page.Activate()
            Dim state As New NavigationState With {
                .CanGoBack = index > 0,
                .CanGoNext = index < _pages.Count - 1,
                .BannerTitle = page.ViewTitle,
                .BannerDescription = page.PageDescription,
                .BannerTitleSequenceNumber = index}
            RaiseEvent NavigationStateChange(Me, New NavigationEventArgs(state))
        End Sub

        ''' <summary>Disposes the pages, the last first.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For index As Integer = _pages.Count - 1 To 0 Step -1
                _pages(index).Dispose()
            Next
            _pages.Clear()
        End Sub

    End Class

    Partial Public NotInheritable Class CredentialLookup

        ''' <summary>The designer's own folder: the program's folder (its tasks use the default settings location).</summary>
        Public Shared Function GetDesignerInstallPath() As String
            Return GetApplicationPath()
        End Function

    End Class

    Partial Public Class ConfigurationSource

        Public Function GetTaskName() As String
            Return TaskName
        End Function

        Public Function GetTaskType() As String
            Return TaskType
        End Function

    End Class

End Namespace

Namespace ImportModel

    ''' <summary>A navigator the form hands the task's settings to (TaskWizardForm; ITaskSettingsOwner, which the navigators implement, inherits it).</summary>
    Public Interface ITaskSettingsReceiver
        Property Tasksettings() As ContentSource
    End Interface

End Namespace
