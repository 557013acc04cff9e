Imports System.ComponentModel
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Windows.Application.UI

''' <summary>
''' Derived classes list the step order in ViewNames and create views on demand. Each view is
''' created on first activation and reused afterwards.
''' </summary>
Public MustInherit Class NavigatorBase
    Implements INavigator, IDisposable

    ''' <summary>
    ''' Navigate compares against resource strings, not these constants.
    ''' </summary>
    Public Const NAVIGATE_NEXT As String = "next"
    Public Const NAVIGATE_BACK As String = "back"
    Public Const NAVIGATE_FINISH As String = "finish"

    'A Dictionary to store each Views, add each ViewUC when you implementing in Derived class.
    Protected ViewContainer As Dictionary(Of String, IView) = Nothing
    'Use For Navigate Next/Back and the last/first view
    Protected ViewNames As LinkedList(Of String)
    'Current ViewUC in either Wizard or Windows
    Protected CurrentView As FormView = Nothing
    Protected ContainerPanel As System.Windows.Forms.Panel
    'True when the last ActivateView call logged an error
    Private _activationFailed As Boolean = False

    ''' <summary>
    ''' Called once per view name, the first time that view is activated.
    ''' </summary>
    Protected MustOverride Function CreateFormView(ByVal viewName As String) As FormView
    ''' <summary>
    ''' StartNavigation calls this before Validate and the step count, so it must fill ViewNames.
    ''' </summary>
    Protected MustOverride Sub Initialize()

#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="containerPanel">The placeholder</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal containerPanel As System.Windows.Forms.Panel)
        Me.ContainerPanel = containerPanel
        'Initialize the view dictionary and list
        InitializeViewList()
    End Sub

#End Region

#Region "Navigation Methods"

    ''' <summary>
    ''' This method controls deactivation of current ViewUC and activation of a selected ViewUC
    ''' </summary>
    ''' <param name="viewName">ViewUC to be activated</param>
    ''' <remarks></remarks>
    Private Sub ActivateView(ByVal viewName As String) Implements INavigator.ActivateView

        _activationFailed = False
        'Prevent Flickering of Screen
        Try
            ' The redraw lock is always released in Finally, even when an error is logged. The
            ' panel must sit on a form for FindForm to return a handle.
            UIManagement.LockWindowUpdate(Me.ContainerPanel.FindForm().Handle)
            'Call different kinds of operation before deactivation of current View.
            OnBeforeDeactiviate()

            ' Only names listed in ViewNames are shown. For an empty or unknown name,
            ' OnBeforeDeactiviate has still run, but the current view stays.
            If (viewName <> String.Empty) And ViewNames.Contains(viewName) Then

                'Deactivate Current View
                '---------------------------------------------------------
                DeactivateCurrentView()

                'Initialize a new ViewUC
                '---------------------------------------------------------
                Dim aView As FormView

                ' Views are created once and cached under their own ViewName. CreateFormView must
                ' return a view whose ViewName equals the requested name, or this lookup never
                ' finds it again. IsLoaded is reset only for a new view, so a cached view keeps
                ' its loaded state.
                If ViewContainer.ContainsKey(viewName) Then

                    'Get the view from Dictionary
                    aView = ViewContainer(viewName)
                    'Have to do manually because of Usercontrol Dispose issue in xp.
                    aView.Navigator = Me

                Else

                    'Create FormView
                    '---------------------------------------------------------
                    'If view is not available then create and add the view in dictionary.
                    aView = CreateFormView(viewName)
                    'Have to do manually because of Usercontrol Dispose issue in xp.
                    aView.Navigator = Me
                    'Add the View in collection, so that it can be further used.
                    Me.ViewContainer.Add(aView.ViewName, aView)
                    'Reset ViewUC Load
                    '-----------------------------------------------
                    aView.IsLoaded = False

                End If

                ' The font is copied on every activation, so cached views follow changes to the
                ' panel font.
                aView.Font = ContainerPanel.Font

                'Add ViewUC in Panel if not exists
                AddFormView(aView)
                ' CurrentView is set before Activate and the event, so NextViewName and
                ' PreviousViewName already describe the new view while they run.
                CurrentView = aView

                'Activate the ViewUC
                '---------------------------------------------------------

                aView.Activate()
                OnViewActivated(aView)

            End If
        Catch ex As Exception
            ' Errors are logged and not rethrown; the failure is recorded in _activationFailed.
            _activationFailed = True
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.LOG_SOURCE_WIZARD, My.Resources.LOG_ACTIVATEVIEW_PROCESS, viewName, ex.Message)
        Finally
            'Set back to default
            UIManagement.LockWindowUpdate(0)
        End Try
    End Sub

    ''' <summary>
    ''' This method deactivates current ViewUC.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeactivateCurrentView() Implements INavigator.DeactivateCurrentView
        If Not (CurrentView Is Nothing) Then
            CurrentView.Deactivate()
            ' The panel is expected to hold only the current view. The view is detached, not
            ' disposed, because it stays cached in ViewContainer.
            If ContainerPanel.Controls.Count = 1 Then
                ContainerPanel.Controls.RemoveAt(0)
            End If
        End If
    End Sub

#End Region
#Region "Properties"

    Protected ReadOnly Property LastViewName() As String
        Get
            ' Throws if ViewNames is empty. Initialize in the derived class must fill it first.
            Return ViewNames.Last.Value
        End Get
    End Property

    Protected ReadOnly Property FirstViewName() As String
        Get
            Return ViewNames.First.Value
        End Get
    End Property
#End Region

#Region "Get View/Methods"
    ''' <summary>
    ''' Get the next view name Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NextViewName() As String Implements INavigator.NextViewName
        Get
            If Not (CurrentView Is Nothing) Then
                Return GetViewName(CurrentView.ViewName)
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Get the previous view name Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PreviousViewName() As String Implements INavigator.PreviousViewName
        Get
            If Not (CurrentView Is Nothing) Then
                Return GetViewName(CurrentView.ViewName, False)
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' This method returns Active View
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetActiveView() As IView
        If ContainerPanel.Controls.Count > 0 Then
            ' The first control is converted to IView, so it must implement IView or the
            ' conversion throws.
            Return ContainerPanel.Controls(0)
        End If
        Return Nothing
    End Function
    Private Function IGetActiveView() As IView Implements INavigator.GetActiveView
        Return GetActiveView()
    End Function
    Protected Function GetCurrentTransition() As IWizardViewTransition
        If ContainerPanel.Controls.Count > 0 Then
            Return ContainerPanel.Controls(0)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' This method returns Active View transition
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetActiveWizardViewTransition() As IWizardViewTransition
        ' The active view must also implement IWizardViewTransition for this conversion to
        ' succeed.
        Return GetActiveView()

    End Function
    Private Function IGetActiveWizardViewTransition() As IWizardViewTransition Implements INavigator.GetActiveWizardViewTransition
        Return GetActiveWizardViewTransition()
    End Function

    ''' <summary>
    ''' Checks if view is displayed
    ''' </summary>
    ''' <param name="view"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function IsViewDisplayed(ByRef view As IView) As Boolean
        Dim hasControl As Boolean = False
        If ContainerPanel.Controls.Count > 0 Then
            Dim activeView As Control = ContainerPanel.Controls(0)
            ' The check compares references, not view names.
            hasControl = IIf(Not activeView Is Nothing AndAlso activeView Is view, True, False)

        End If
        Return hasControl
    End Function
    ''' <summary>
    ''' Retrieve the Next/Previous Step/View based on currentViewName
    ''' </summary>
    ''' <param name="currentViewName"></param>
    ''' <param name="goNext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetViewName(ByVal currentViewName As String, Optional goNext As Boolean = True) As String
        Dim currentLink As LinkedListNode(Of String) = Nothing
        Dim nextLink As LinkedListNode(Of String) = Nothing
        Dim nextViewName As String = String.Empty
        Try
            ' Find returns the first node with that value, so view names must be unique. A
            ' duplicate would also fail when added as a key in ViewContainer.
            currentLink = ViewNames.Find(currentViewName)

            If Not currentLink Is Nothing Then
                nextLink = IIf(goNext, currentLink.Next, currentLink.Previous)
                If Not nextLink Is Nothing Then
                    nextViewName = nextLink.Value
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.LOG_SOURCE_WIZARD, My.Resources.LOG_NAVIGATION_PROCESS, ex.Message)
            nextViewName = String.Empty
        Finally
            currentLink = Nothing
            nextLink = Nothing
        End Try

        ' Empty when the name is not listed, at either end of the list, or after a logged error.
        Return nextViewName
    End Function
#End Region

#Region "SetAll/Invalidate"
    ''' <summary>
    ''' Set All ViewUCs IsDirty Property to true so that all the views can be Validated through IConfiguration.
    ''' This is used while wizard is active.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SetAllViewDirty(Optional isDirty As Boolean = True)
        ' This overwrites CurrentView with whatever control is shown in the panel.
        CurrentView = GetActiveView()
        For Each view As FormView In ViewContainer.Values
            'Active View is partially validated, So ignore the same.
            If view IsNot CurrentView Then
                view.IsDirty = isDirty
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as SetViewDirty, except only current view will be set dirty.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Invalidate(ByVal view As IWizardViewTransition)
        ' The flag is True only while the event is raised, so handlers can tell a refresh from
        ' real navigation. No view is activated and the step does not change.
        _isCalledByInvalidateRequest = True
        OnViewActivated(view)
        _isCalledByInvalidateRequest = False
    End Sub

    Public Sub SendInvalidateRequest(ByVal view As IWizardViewTransition) Implements INavigator.SendInvalidateRequest
        Invalidate(view)
    End Sub

#End Region

#Region "Navigation - FormView Related Methods"

    Private Sub AddFormView(ByRef view As FormView)

        If Not view Is Nothing AndAlso ContainerPanel.Controls.Contains(view) = False Then
            ContainerPanel.Controls.Add(view)
        End If

    End Sub

    Private Function ActivateStep(ByVal viewName As String, ByVal stepChange As Integer) As Boolean
        Dim previousViewName As String = CurrentView.ViewName
        _currentStep = (_currentStep + stepChange)
        ActivateView(viewName)
        If Not _activationFailed Then
            Return True
        End If
        _currentStep = (_currentStep - stepChange)
        ActivateView(previousViewName)
        Return False
    End Function

#End Region
#Region "INavigator Implementation"
    ''' <summary>
    ''' Set to true, if navigator is tracking any changes after wizard is completed.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property IsDirty() As Boolean Implements INavigator.IsDirty
        Get
            Return _isDirty
        End Get
        Set(ByVal value As Boolean)
            _isDirty = value
        End Set
    End Property
    Private _isDirty As Boolean
    ''' <summary>
    ''' Check if Invalidate is called through SendInvalidateRequest
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property IsCalledByInvalidateRequest As Boolean Implements INavigator.IsCalledByInvalidateRequest
        Get
            Return _isCalledByInvalidateRequest
        End Get
    End Property
    Private _isCalledByInvalidateRequest As Boolean

    ''' <summary>
    '''  Is welcome step attached. 
    '''  This property will be used to decide whether welcome step need to be incremented or not.
    '''  Eg: Is WelcomeView part of Wizard OR Independant View.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property IsWelcomeViewAttached() As Boolean
        Get
            Return _isWelcomeViewAttached
        End Get
        Set(ByVal value As Boolean)
            _isWelcomeViewAttached = value
            ' Changing this recalculates the maximum step at once.
            CalculateWizardSteps()
        End Set
    End Property
    Private _isWelcomeViewAttached As Boolean
    ''' <summary>
    ''' Find out if you can move to next ViewUC
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanMoveNext() As Boolean Implements INavigator.CanMoveNext

        Dim canMove As Boolean = True
        ' With no view shown, every Can method returns True.
        Dim view As IWizardViewTransition = Me.GetCurrentTransition()

        If Not view Is Nothing Then
            canMove = view.SupportsNext
        End If

        Return canMove

    End Function

    ''' <summary>
    ''' Find out if you can move to back ViewUC
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanMoveBack() As Boolean Implements INavigator.CanMoveBack

        Dim canMove As Boolean = True
        Dim view As IWizardViewTransition = Me.GetCurrentTransition()

        If Not view Is Nothing Then
            canMove = view.SupportsBack
        End If

        Return canMove

    End Function

    ''' <summary>
    ''' Find if you are permitted to cancel back
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanCancel() As Boolean Implements INavigator.CanCancel

        Dim cancelAllowed As Boolean = True
        Dim view As IWizardViewTransition = Me.GetCurrentTransition()

        If Not view Is Nothing Then
            cancelAllowed = view.SupportsCancel
        End If

        Return cancelAllowed

    End Function

    ''' <summary>
    ''' Find if you are permitted to finish
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanFinish() As Boolean Implements INavigator.CanFinish

        Dim finishAllowed As Boolean = True
        Dim view As IWizardViewTransition = Me.GetCurrentTransition()

        If Not view Is Nothing Then
            finishAllowed = view.SupportsFinish
        End If

        Return finishAllowed

    End Function

    ''' <summary>
    ''' Manages navigation to next/back/finish ViewUC
    ''' </summary>
    ''' <param name="navigateValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Navigate(ByVal navigateValue As String) As Boolean Implements INavigator.Navigate
        Dim success As Boolean = False
        Dim nextViewName As String = String.Empty
        ' The first call only shows the first view and returns False, whatever navigateValue is.
        ' StartNavigation relies on this to show the first step without validating anything.
        If CurrentView Is Nothing Then
            ActivateView(FirstViewName)
            Return success
        End If

        ' The comparison is against the resource strings, not the constants above, so callers must
        ' pass values equal to those resources.
        If navigateValue = My.Resources.NAVIGATE_NEXT Then

            If CanMoveNext() AndAlso CurrentView.Validate() Then
                CurrentView.Save()
                ' IsDirty is reset to False in OnBeforeDeactiviate on every activation, so the
                ' whole-wizard Validate here runs only if something set it since the last view was
                ' shown.
                If IsDirty Then
                    Validate()
                End If

                nextViewName = GetViewName(CurrentView.ViewName)
                If nextViewName <> String.Empty Then
                    ' The step changes before ActivateView, so the ViewActivated event already
                    ' carries the new step number. When there is no next view, neither the step
                    ' nor the view changes.
                    success = ActivateStep(nextViewName, 1)
                End If
            End If

        ElseIf navigateValue = My.Resources.NAVIGATE_BACK Then

            If CanMoveBack() Then
                Dim aView As IWizardViewTransition = Me.GetCurrentTransition()
                ' Going back saves only when the view asks to validate on back. A failed
                ' validation keeps the current view and returns False.
                If aView.ValidateOnBack Then
                    If CurrentView.Validate() Then
                        CurrentView.Save()
                    Else
                        Return False
                    End If
                End If
                If IsDirty Then
                    Validate()
                End If
                nextViewName = GetViewName(CurrentView.ViewName, False)
                If nextViewName <> String.Empty Then
                    success = ActivateStep(nextViewName, -1)
                End If
            End If

        ElseIf navigateValue = My.Resources.NAVIGATE_FINISH Then

            ' Finish neither moves to another view nor changes the step. It saves only a view
            ' marked dirty.
            If CanFinish() AndAlso CurrentView.Validate Then

                If CurrentView.IsDirty Then
                    CurrentView.Save()
                End If
                success = True
            End If

        End If

        Return success

    End Function

#End Region
#Region "Step Calculation - OnViewActivated"
    ''' <summary>
    ''' Calculate CurrentStep and MaxStep of the wizard and to raise the next view activated event.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StepCalculate(ByVal fview As FormView, ByVal isActivationRequired As Boolean)
        CalculateWizardSteps()
        If isActivationRequired Then
            OnViewActivated(fview)
        End If
    End Sub

    ''' <summary>
    '''  Initializes the views, validates the wizard and navigates to the first step.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartNavigation()
        Initialize()
        'Validate wizard and make documents fresh.
        Validate()
        ' The welcome view, when attached, counts as step 0, so the first real step reads 1 either
        ' way. Without a welcome view, counting starts at 1 and the first view shown is already
        ' step 1.
        _currentStep = 0
        CalculateWizardSteps()

        If Not _isWelcomeViewAttached Then
            _currentStep = 1

        End If
        ' This shows the first view only while CurrentView is Nothing. Once a view is shown, it
        ' validates and moves next instead.
        Navigate(My.Resources.NAVIGATE_NEXT)
    End Sub
    ''' <summary>
    ''' Calculate MaxStep Now based on views given.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateWizardSteps()

        ' The maximum is the number of view names, less one when a welcome view is attached. For
        ' example, 5 names with a welcome view give steps 0 to 4; 5 names without one give steps 1
        ' to 5.
        _maxStep = ViewNames.Count
        If _isWelcomeViewAttached Then
            _maxStep = _maxStep - 1
        End If
    End Sub


    Private _maxStep As Integer
    ''' <summary>
    ''' Tracks the  current step of wizard
    ''' when viewactivted event is raised, the view will set the current step of the wizard
    ''' </summary>
    ''' <remarks></remarks>
    Private _currentStep As Integer


#End Region
#Region "INotifyWizard"
    ''' <summary>
    ''' Event raised when a view is activated
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs)

    ''' <summary>
    ''' Raise an event to indicate that the focussed ViewUC in wizard changed
    ''' </summary>
    ''' <param name="view"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub OnViewActivated(ByVal view As IWizardViewTransition)
        RaiseEvent ViewActivated(Me, New ViewActivatedEventArgs(view, _currentStep, _maxStep))
    End Sub


    ''' <summary>
    ''' Validate Wizard have to be done partially.
    ''' Hook method.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub Validate()

        'To calculate wizard steps.
        CalculateWizardSteps()

    End Sub

#End Region
#Region "INavigator"
    ''' <summary>
    ''' Hook Method to implement in deactivate view
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overridable Sub OnBeforeDeactiviate()
        ' Overrides should call the base method to keep the IsDirty reset on each activation.
        Me.IsDirty = False
    End Sub

#End Region
#Region "Initialize"
    ''' <summary>
    ''' Initializes the view dictionary and list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeViewList()
        ViewContainer = New Dictionary(Of String, IView)
        ViewNames = New LinkedList(Of String)
    End Sub


#End Region
#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

                Try

                    ' dispose managed state (managed objects).
                    If Not ViewContainer Is Nothing Then

                        ' The keys are copied to an array before the loop. With no views, the
                        ' array is empty and nothing runs.
                        Dim keys(ViewContainer.Count - 1) As String
                        ViewContainer.Keys.CopyTo(keys, 0)

                        For Each id As String In keys

                            Dim aView As FormView = Nothing
                            ' Each view is disposed in its own Try, so one failing Dispose does
                            ' not stop the rest.
                            Try
                                aView = ViewContainer(id)
                                aView.Dispose()
                                aView = Nothing
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.LOG_SOURCE_WIZARD,
                                                                         My.Resources.LOG_DISPOSE_PROCESS,
                                                                         My.Resources.LOG_DISPOSE_PROCESS_STEP2,
                                                                         ex.Message)
                            End Try

                        Next

                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.LOG_SOURCE_WIZARD,
                                                                         My.Resources.LOG_DISPOSE_PROCESS,
                                                                         ex.Message)
                End Try

            End If
        End If
        ' This is set whether or not disposing is True, so later calls do nothing.
        Me.disposedValue = True

    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    End Class

End Namespace
