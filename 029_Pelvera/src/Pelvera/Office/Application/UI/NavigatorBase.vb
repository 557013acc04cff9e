' A base class for wizard-style navigation swaps named views in and out of one container panel.
' Names in the ordered ViewNames list decide which views can be activated. ActivateView builds
' each view through the subclass's CreateFormView on first use and caches it in Views. It then
' deactivates the current view, attaches the new one to the panel and raises ViewActivated with
' the current index and the step count. Next and previous names are the neighbours of the active
' view's name in ViewNames. The CanMoveNext, CanMoveBack, CanCancel and CanFinish checks ask the
' panel's first control through IWizardViewTransition. StartNavigation runs the subclass's
' Initialize and Validate before the first move, and Dispose disposes every cached view.
Imports Pelvera.Office.Application.Logging

Namespace Pelvera.Office.Application.UI
Partial Public MustInherit Class NavigatorBase
    Implements INavigator, IDisposable

    Public Const NAVIGATE_NEXT As String = "next"
    Public Const NAVIGATE_BACK As String = "back"
    Public Const NAVIGATE_FINISH As String = "finish"

#Region "Protected Variables"

    ''' <summary>
    ''' Cache of created views keyed by each view's own ViewName; entries stay until Dispose, so a
    ''' revisited view is reused rather than rebuilt.
    ''' </summary>
    Protected Views As Dictionary(Of String, IView) = Nothing
    ''' <summary>
    ''' Ordered view names; they decide which names ActivateView accepts and the order
    ''' GetNextViewName walks.
    ''' </summary>
    Protected ViewNames As LinkedList(Of String)

    ''' <summary>
    ''' Set by ActivateView and SetFormViewHook; NextViewName and PreviousViewName are computed from
    ''' its ViewName.
    ''' </summary>
    Protected mActiveView As FormView = Nothing
    Protected ContainerPanel As Panel
#End Region

    Public Delegate Sub ViewActivatedEventHandler(ByVal sender As Object, ByVal e As ViewActivatedEventArgs)

    Public Event ViewActivated As ViewActivatedEventHandler


    ''' <summary>
    ''' Views are hosted as children of this panel, and GetActiveView and the Can checks read its
    ''' Controls(0).
    ''' </summary>
    Public Sub New(ByVal containerPanel As Panel)
        Me.ContainerPanel = containerPanel
        Me.InitializeHelper()
    End Sub
#Region "Protected Methods"

    Private Sub InitializeHelper()
        Me.Views = New Dictionary(Of String, IView)
        Me.ViewNames = New LinkedList(Of String)
    End Sub

    Protected MustOverride Sub Initialize()

#Region "Create Views and get view names"

    Protected MustOverride Function CreateFormView(ByVal viewName As String) As FormView

#End Region

#Region "Activate and Deactivate View"

    ''' <summary>
    ''' Activates the view. If the _views already holds the view in the internal
    ''' list viewName param will be ignored and the _views entity will be activated.
    ''' </summary>
    ''' <param name="viewName"></param>
    ''' <remarks></remarks>
    Private Sub ActivateView(ByVal viewName As String) Implements INavigator.ActivateView

        Dim previousView As FormView = Nothing
        Dim deactivated As Boolean = False
        Try

            ' Window updates of the owning form are locked for the swap and released with handle 0
            ' in Finally, so the release also runs after a failure; the panel must already sit on
            ' a form for FindForm to return one.
            UIManagement.LockWindowUpdate(ContainerPanel.FindForm().Handle)
            ' IsDirty is reset before every activation attempt, even one whose name is rejected
            ' below.
            Me.OnBeforeDeactiviate()

            ' An empty or unregistered name changes nothing else: the current view stays active
            ' and no event is raised.
            If viewName <> String.Empty And ViewNames.Contains(viewName) Then

                'deactivate current view
                previousView = Me.mActiveView
                Me.DeactivateCurrentView()
                deactivated = True

                Dim view As FormView

                'get view from cache or create it
                If (Me.Views.ContainsKey(viewName)) Then

                    view = CType(Me.Views(viewName), FormView)
                    view.Navigator = Me

                Else

                    ' A new view is stored under its own ViewName and flagged as not loaded; the
                    ' cached path leaves IsLoaded as it was.
                    view = Me.CreateFormView(viewName)
                    view.Navigator = Me
                    Me.Views.Add(view.ViewName, view)
                    view.IsLoaded = False

                End If

                ' Each view takes the panel's font again on every activation.
                view.Font = Me.ContainerPanel.Font
                Me.AttachView(view)

                Me.mActiveView = view
                view.Activate()

                Me.OnViewActivated(view)

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("NavigatorBase", "ActivateView", viewName, ex.Message)
            ' If the failure happens after the old view was deactivated but before the new one
            ' became active, the old view is reattached and reactivated and the exception is
            ' rethrown; failures before deactivation or after the switch are only logged.
            If deactivated AndAlso Me.mActiveView Is previousView Then
                If previousView IsNot Nothing Then
                    Me.AttachView(previousView)
                    previousView.Activate()
                End If
                Throw
            End If

        Finally
            UIManagement.LockWindowUpdate(0)
        End Try
    End Sub

    Private Sub DeactivateCurrentView() Implements INavigator.DeactivateCurrentView

        If Me.mActiveView IsNot Nothing Then
            Me.mActiveView.Deactivate()

            ' The child is removed only when it is the panel's sole control; if there are more
            ' controls, they all stay attached.
            If Me.ContainerPanel.Controls.Count = 1 Then
                Me.ContainerPanel.Controls.RemoveAt(0)
            End If
        End If

    End Sub

#End Region

#Region "View name Navigation Properties"

    ''' <summary>
    ''' Both properties need at least one registered name, because on an empty list First and Last
    ''' are Nothing.
    ''' </summary>
    Protected ReadOnly Property LastViewName() As String
        Get
            Return Me.ViewNames.Last.Value
        End Get
    End Property

    Protected ReadOnly Property FirstViewName() As String
        Get
            Return Me.ViewNames.First.Value
        End Get
    End Property

    ''' <summary>
    ''' Without an active view this returns an empty string, the same value GetNextViewName gives at
    ''' either end of the list.
    ''' </summary>
    Public ReadOnly Property NextViewName() As String Implements INavigator.NextViewName
        Get
            If Me.mActiveView IsNot Nothing Then
                Return GetNextViewName(Me.mActiveView.ViewName, True)
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property PreviousViewName() As String Implements INavigator.PreviousViewName
        Get
            If Me.mActiveView IsNot Nothing Then
                Return GetNextViewName(Me.mActiveView.ViewName, False)
            End If
            Return ""
        End Get
    End Property

#End Region

    Protected Function GetActiveView() As IView Implements INavigator.GetActiveView
        If Me.ContainerPanel.Controls.Count > 0 Then
            Return CType(Me.ContainerPanel.Controls(0), IView)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty panel, which each Can check treats as permission.
    ''' </summary>
    Protected Function GetActiveWizardView() As IWizardViewTransition
        If Me.ContainerPanel.Controls.Count > 0 Then
            Return CType(Me.ContainerPanel.Controls(0), IWizardViewTransition)
        End If
        Return Nothing
    End Function

    Protected Function GetActiveWizardViewTransition() As IWizardViewTransition Implements INavigator.GetActiveWizardViewTransition
        Return CType(GetActiveView(), IWizardViewTransition)
    End Function

#Region "Object Validations"

    ''' <summary>
    ''' Returns True only when the panel's first control is the given view, and False when the panel
    ''' is empty.
    ''' </summary>
    Protected Function IsViewValidityUndetermined(ByRef view As IView) As Boolean
        Dim IsInvalidationRequired As Boolean = False

        If Me.ContainerPanel.Controls.Count > 0 Then

            Dim control As Control = Me.ContainerPanel.Controls(0)
            Dim temp As Integer = If(control IsNot Nothing AndAlso _
                                            control Is view, 1, 0)

            IsInvalidationRequired = CBool(IIf(temp <> 0, True, False))
        End If

        Return IsInvalidationRequired
    End Function
#End Region

#Region "Next and Previous Navigation"

    Protected Function GetNextViewName( _
            ByVal viewName As String, _
            Optional ByVal NextViewRequired As Boolean = True) As String

        Dim currentNode As LinkedListNode(Of String) = Nothing
        Dim requiredNode As LinkedListNode(Of String) = Nothing
        Dim requiredViewName As String = String.Empty
        Try

            'Find the view node
            currentNode = Me.ViewNames.Find(viewName)
            If currentNode IsNot Nothing Then
                ' With names Welcome, Data and Summary, starting from Data gives Summary when
                ' NextViewRequired is True and Welcome when it is False. Moving forward from
                ' Summary finds Next as Nothing, so the result is an empty string, as it is for a
                ' name not in the list.
                requiredNode = CType( _
                            IIf(NextViewRequired, _
                            currentNode.Next, _
                            currentNode.Previous), LinkedListNode(Of String))

                If requiredNode IsNot Nothing Then
                    requiredViewName = requiredNode.Value
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("NavigatorBase", "GetViewName", ex.Message)
            requiredViewName = String.Empty
        Finally
            currentNode = Nothing
            requiredNode = Nothing
        End Try

        Return requiredViewName
    End Function

#End Region

    ''' <summary>
    ''' Makes the panel's current child the active view, then sets IsDirty to the given flag on
    ''' every other cached view, leaving the active view's own flag untouched.
    ''' </summary>
    Protected Sub SetFormViewHook(Optional ByVal isDirty As Boolean = True)

        'Set the hook
        Me.mActiveView = CType(GetActiveView(), FormView)

        Dim view As FormView
        For Each view In Views.Values
            If Not view Is Me.mActiveView Then view.IsDirty = isDirty
        Next

    End Sub

#End Region

#Region "Private Methods"

    Private Sub AttachView(ByRef view As FormView)

        If view IsNot Nothing Then
            ' The Contains check keeps a reattached view from being added to the panel twice.
            If Not Me.ContainerPanel.Controls.Contains(view) Then
                Me.ContainerPanel.Controls.Add(view)
            End If
        End If
    End Sub

    Private Sub UpdateTrueViewCount()
        ' Example: five registered names with the welcome view attached give a step count of four,
        ' the total reported in ViewActivated.
        Me.mTrueViewCount = Me.ViewNames.Count
        If Me.bIsWelcomeViewAttached Then
            Me.mTrueViewCount = Me.mTrueViewCount - 1
        End If
    End Sub

#End Region

#Region "Public Methods and properties"

    Private Sub OnInvalidateRequest(ByVal view As IWizardViewTransition)

        ' The flag is True only while ViewActivated handlers run, so they can use
        ' IsCalledByInvalidateRequest to tell a view's invalidate request from a real navigation.
        Me.bIsCalledByInvalidateRequest = True
        Me.OnViewActivated(view)
        Me.bIsCalledByInvalidateRequest = False

    End Sub

    Public Sub SendInvalidateRequest(ByVal view As IWizardViewTransition) _
            Implements INavigator.SendInvalidateRequest

        Me.OnInvalidateRequest(view)

    End Sub

#Region "Declaration and Private variables"

    Public Property IsDirty() As Boolean Implements INavigator.IsDirty
        Get
            Return Me.bIsDirty
        End Get
        Set(ByVal value As Boolean)
            Me.bIsDirty = value
        End Set
    End Property

    Public ReadOnly Property IsCalledByInvalidateRequest() As Boolean Implements INavigator.IsCalledByInvalidateRequest
        Get
            Return Me.bIsCalledByInvalidateRequest
        End Get
    End Property

    Public Property IsWelcomeViewAttached() As Boolean
        Get
            Return bIsWelcomeViewAttached
        End Get
        Set(ByVal value As Boolean)
            ' Setting this recomputes the step count at once.
            bIsWelcomeViewAttached = value

            UpdateTrueViewCount()
        End Set
    End Property

    Private bIsDirty As Boolean

#End Region

    Public Function CanMoveNext() As Boolean Implements INavigator.CanMoveNext
        Dim wizardView As IWizardViewTransition = GetActiveWizardView()
        ' With no view in the panel, this check and the three below it return True; otherwise the
        ' active view decides.
        If wizardView Is Nothing Then
            Return True
        Else
            Return wizardView.SupportsNext()
        End If

    End Function

    Public Function CanMoveBack() As Boolean Implements INavigator.CanMoveBack
        Dim wizardView As IWizardViewTransition = GetActiveWizardView()
        If wizardView Is Nothing Then
            Return True
        Else
            Return wizardView.SupportsBack()
        End If

    End Function

    Public Function CanCancel() As Boolean Implements INavigator.CanCancel
        Dim wizardView As IWizardViewTransition = GetActiveWizardView()
        If wizardView Is Nothing Then
            Return True
        Else
            Return wizardView.SupportsCancel()
        End If
    End Function

    Public Function CanFinish() As Boolean Implements INavigator.CanFinish
        Dim wizradView As IWizardViewTransition = GetActiveWizardView()
        If wizradView Is Nothing Then
            Return True
        Else
            Return wizradView.SupportsFinish()
        End If
    End Function

    Public Sub StartNavigation()
        Me.Initialize()
        Me.Validate()

        ' The subclass's Initialize runs first, Validate then refreshes the step count, and the
        ' index is reset to 0 before the first move with NAVIGATE_NEXT.
        Me.mActiveWizardViewIndex = 0
        Me.UpdateTrueViewCount()
        Me.Navigate(NAVIGATE_NEXT)

    End Sub

#End Region

#Region "Events"
    Protected Overridable Sub OnViewActivated( _
            ByVal view As IWizardViewTransition)

        ' The event arguments carry the view together with the index and step count as currently
        ' stored in the fields.
        RaiseEvent ViewActivated(Me, _
            New ViewActivatedEventArgs( _
                view, _
                mActiveWizardViewIndex, _
                mTrueViewCount))

    End Sub

    Protected Overridable Sub Validate()
        Me.UpdateTrueViewCount()
    End Sub

    Protected Overridable Sub OnBeforeDeactiviate()
        Me.IsDirty = False
    End Sub


#End Region

#Region "Properties"
    Private mActiveWizardViewIndex As Integer
    Private mTrueViewCount As Integer
    Private bIsCalledByInvalidateRequest As Boolean
    Private bIsWelcomeViewAttached As Boolean

#End Region

#Region "Validation Methods"


#End Region

#Region "IDisposable Support"
    Private bIsDisposed As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.bIsDisposed Then
            If disposing Then

                Try
                    If Me.Views IsNot Nothing Then

                        ' Keys are copied into an array so the loop does not enumerate the
                        ' dictionary directly; with no views, Count - 1 is -1 and the array is
                        ' empty. Each view has its own handler, so one failing Dispose does not
                        ' stop the rest.
                        Dim tEnum(Me.Views.Count - 1) As String
                        Me.Views.Keys.CopyTo(tEnum, 0)

                        For Each viewName As String In tEnum
                            Dim view As FormView = Nothing
                            Try
                                view = CType(Me.Views(viewName), FormView)
                                view.Dispose()
                                view = Nothing
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("NavigatorBase", "Dispose", "View", ex.Message)
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("NavigatorBase", "Dispose", ex.Message)
                End Try
            End If

        End If
        ' This is set even when disposing is False, so a later Dispose(True) skips the view
        ' cleanup.
        Me.bIsDisposed = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
End Namespace
