Imports System.Windows.Forms
Imports App.Logging

Namespace MacroDialogs

	''' <summary>
	''' Encapsulates common functionality used for custom wizards.
	''' </summary>
	Partial Public MustInherit Class WizardBase
		Implements IWizardNavigator, IDisposable

#Region " UI Definitions "

		''' <summary>
		''' The location for the event handler for the <see cref="ViewActivated"/> 
		''' event that is raised when a view is activated. 
		''' </summary>
		''' <param name="sender">The instance containing the event data.</param>
		''' <param name="e">The <see cref="WizardViewEventArgs"/> that contains the event data.</param>
		Public Delegate Sub ViewActivatedEventHandler(ByVal sender As Object, ByVal e As WizardViewEventArgs)

#End Region

#Region " Member Variables "

		''' <summary>
		''' Raised when a view is activated.
		''' </summary>
		''' <remarks></remarks>
		Public Event ViewActivated As ViewActivatedEventHandler

		''' <summary>
		''' Holds a collection of views used internally by this control 
		''' </summary>
		''' <remarks></remarks>
		Protected Views As Dictionary(Of String, IWizardView) = Nothing

		''' <summary>
		''' Holds a collection of views names that are used to setup the navigation sequence of the 
		''' custom wizard
		''' </summary>
		''' <remarks></remarks>
		Protected ViewHistory As LinkedList(Of String)

		''' <summary>
		''' Holds the current wizard step view.
		''' </summary>
		''' <remarks></remarks>
		Protected CurrentView As WizardFormView = Nothing

		''' <summary>
		''' Holds the panel that hosts the views.
		''' </summary>
		''' <remarks></remarks>
		Protected HostPanel As Panel

		''' <summary>
		''' Holds the current wizard view state
		''' </summary>
		''' <remarks></remarks>
		Dim m_SeletctedViewState As Integer

		''' <summary>
		''' Holds the total views available in the wizard. If the last step is excluded 
		''' this will not contain the last view.
		''' </summary>
		''' <remarks></remarks>
		Dim m_TotalViews As Integer

		''' <summary>
		''' Gets/sets a value indicating whether some data was modified
		''' </summary>
		''' <remarks></remarks>
		Private m_bIsDirty As Boolean

		''' <summary>
		''' Indicates whether the <see cref="ViewActivated"/> event is processed to repaint current 
		''' view.
		''' </summary>
		''' <remarks></remarks>
		Private m_bInvalidateView As Boolean

		''' <summary>
		''' Holds a value indicating whether the last step is excluded from the total views.
		''' </summary>
		''' <remarks></remarks>
		Private m_bExcludeLastStep As Boolean

		''' <summary>
		''' Holds a value that determines whether the object is disposed
		''' </summary>
		''' <remarks></remarks> 
		Private m_disposed As Boolean = False

#End Region

#Region " Properties "

		''' <summary>
		''' The control name of the next button in the wizard.
		''' </summary>
		''' <remarks></remarks>
		Public Const NextKey As String = "next"

		''' <summary>
		''' The control name of the back button in the wizard.
		''' </summary>
		''' <remarks></remarks>
		Public Const BackKey As String = "back"

		''' <summary>
		''' The control name of the end button in the wizard.
		''' </summary>
		''' <remarks></remarks>
		Public Const FinishKey As String = "finish"

		''' <summary>
		''' Gets the view name of the last view. 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Protected ReadOnly Property LastViewName() As String
			Get
				' LinkedList.Last is Nothing when ViewHistory is empty, so reading Value throws
				' until at least one view name has been added.
				Return ViewHistory.Last.Value
			End Get
		End Property

		''' <summary>
		''' Gets the view name of the first view. 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Protected ReadOnly Property FirstViewName() As String
			Get
				' First is Nothing on an empty ViewHistory, so this throws before any view name
				' has been added.
				Return ViewHistory.First.Value
			End Get
		End Property

		''' <summary>
		''' Gets the view name after the current view. 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property NextViewName() As String
			Get
				' An empty string here means the same as an empty string from GetAdjacentViewName:
				' there is no current view, it is last, or its name is not in ViewHistory.
				If CurrentView IsNot Nothing Then
					Return GetAdjacentViewName(CurrentView.BmtMh, True)
				End If

				Return ""
			End Get
		End Property

		''' <summary>
		''' Gets the view name before the current view. 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property PreviousViewName() As String
			Get
				' As with NextViewName, an empty string covers no current view, the first view,
				' and a name that is not in ViewHistory.
				If CurrentView IsNot Nothing Then
					Return GetAdjacentViewName(CurrentView.BmtMh, False)
				End If

				Return ""
			End Get
		End Property

		''' <summary>
		''' Gets a value indicating whether some data was modified
		''' </summary>
		''' <remarks></remarks>
		Public Property IsDirty() As Boolean
			Get
				Return m_bIsDirty
			End Get
			Set(ByVal Value As Boolean)
				m_bIsDirty = Value
			End Set
		End Property

		''' <summary>
		''' Gets a value indicating whether the current activation was caused by an invalidate request.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property IsCalledByInvalidateRequest() As Boolean
			Get
				Return m_bInvalidateView
			End Get
		End Property

		''' <summary>
		''' Gets or sets a value indicating whether the last step is excluded from the total views 
		''' of the wizard.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property ExcludeLastStep() As Boolean
			Get
				Return m_bExcludeLastStep
			End Get
			Set(ByVal value As Boolean)
				m_bExcludeLastStep = value
				' The total depends on this flag, so it is recalculated on every set. The new
				' count reaches handlers with the next ViewActivated event.
				UpdateTotalViews()
			End Set
		End Property

#End Region

#Region " Constructors "

		''' <summary>
		''' Initializes a new instance of the <see cref="WizardBase"/> class.
		''' </summary>
		''' <param name="frmContainer">The panel holding the views</param>
		''' <remarks></remarks>
		Public Sub New(ByVal frmContainer As Panel)
			' The panel is stored before Construct runs. Every view lookup and activation reads
			' HostPanel.Controls.
			HostPanel = frmContainer

			Construct()
		End Sub

#End Region

#Region " Methods "

		''' <summary>
		''' Raises the view activated event for the given view as an invalidate request.
		''' </summary>
		''' <remarks></remarks>
		Private Sub InvalidateViewState(ByVal view As IWizardNavigationSupport)
			' The flag is True only while OnViewActivated runs. This lets handlers tell a repaint
			' request from a real navigation through IsCalledByInvalidateRequest.
			m_bInvalidateView = True
			OnViewActivated(view)
			m_bInvalidateView = False
		End Sub

		''' <summary>
		''' Supports child classed to initialize themselves
		''' </summary>
		''' <remarks></remarks>
		Protected MustOverride Sub Initialize()

		''' <summary>
		''' Creates a view instance with the view name specified
		''' </summary>
		''' <param name="viewName">Name of the view to be created</param>
		''' <returns>return created instance of <see cref="WizardFormView"/></returns>
		''' <remarks></remarks>
		Protected MustOverride Function CreateFormView(ByVal viewName As String) As WizardFormView

		''' <summary>
		''' Gets the view name before or after the specified view name.
		''' </summary>
		''' <param name="viewName">View name next to which the view name is obtained</param>
		''' <param name="onPageReady">Indicates whether the operation should return the view name 
		''' after the specified view name or before the specified view name.</param>
		''' <returns>The view name before/after the specified view name depending on the 
		''' onPageReady parameter.</returns>
		''' <remarks></remarks>
		Protected Function GetAdjacentViewName(ByVal viewName As String, _
			Optional ByVal onPageReady As Boolean = True) As String

			Dim oNode As LinkedListNode(Of String) = Nothing
			Dim oResultNode As LinkedListNode(Of String) = Nothing
			Dim sResult As String = String.Empty

			Try
				' Find returns the first node holding the name. If a name appears twice, the
				' neighbours of its first occurrence are used.
				oNode = ViewHistory.Find(viewName)

				If oNode IsNot Nothing Then
					' IIf evaluates both oNode.Next and oNode.Previous before choosing one. For
					' history a,b,c and view b, True gives c and False gives a. For c with True
					' the result node is Nothing, so an empty string is returned.
					oResultNode = CType(IIf(onPageReady, oNode.Next, oNode.Previous), LinkedListNode(Of String))

					If oResultNode IsNot Nothing Then
						sResult = oResultNode.Value
					End If
				End If
			Catch ex As Exception
				' A failure is logged and reported as an empty string, the same result as having
				' no neighbour.
				LogManager.ActiveLogger.WriteToLog(LocalizedText.ґ(), LocalizedText.қ(), ex.Message)
				sResult = String.Empty
			Finally
				oNode = Nothing
				oResultNode = Nothing
			End Try

			Return sResult
		End Function

		''' <summary>
		''' Sets the given state on all views other than the active one.
		''' </summary>
		''' <param name="enableNext">The state to set.</param>
		''' <remarks></remarks>
		Protected Sub SetOtherViewsEnabled(Optional ByVal enableNext As Boolean = True)

			' CurrentView is refreshed from the panel's first control before the loop, so the view
			' actually shown is the one skipped. With an empty panel it becomes Nothing and every
			' view gets the state.
			CurrentView = CType(GetActiveView(), WizardFormView)

			' Set all other views to this state
			For Each oView As WizardFormView In Views.Values
				' This is a reference comparison, so only the instance currently in the panel is
				' excluded.
				If oView IsNot CurrentView Then
					oView.s3WBlZ = enableNext
				End If
			Next

		End Sub

		''' <summary>
		''' Adds a new view to the container view.
		''' </summary>
		''' <param name="view"></param>
		''' <remarks></remarks>
		Private Sub AddView(ByRef view As WizardFormView)

			If view IsNot Nothing Then

				' The Contains check stops a cached view from being added to the panel a second
				' time when it is reactivated.
				If Not HostPanel.Controls.Contains(view) Then
					' Add the view to the panel.
					HostPanel.Controls.Add(view)
				End If

			End If

		End Sub

		''' <summary>
		''' Calculates the total number of views.
		''' </summary>
		''' <remarks></remarks>
		Private Sub UpdateTotalViews()
			' Example: with 5 names in ViewHistory and ExcludeLastStep set, the total is 4. An
			' empty history with the flag set gives -1.
			m_TotalViews = ViewHistory.Count

			If m_bExcludeLastStep Then
				m_TotalViews = m_TotalViews - 1
			End If
		End Sub

#End Region

#Region " Functions "

		''' <summary>
		''' Determines whether the next button can be clicked.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function CanMoveNext() As Boolean Implements IWizardNavigator.CanMoveNext
			' With no control in the panel, all four Can functions return True. The cast throws if
			' the panel's first control does not implement IWizardNavigationSupport.
			Dim oPage As IWizardNavigationSupport = GetActiveTransitionView()

			If oPage Is Nothing Then
				Return True
			Else
				' Call the CanMoveNext method of the current page.
				Return oPage.SupportsNext
			End If
		End Function

		''' <summary>
		''' Determines whether the back button can be clicked based on the current view state.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function CanMoveBack() As Boolean Implements IWizardNavigator.CanMoveBack

			Dim oPage As IWizardNavigationSupport = GetActiveTransitionView()

			If oPage Is Nothing Then
				Return True
			Else
				' Call the CanMoveBack method of the current page.
				Return oPage.SupportsBack
			End If
		End Function

		''' <summary>
		''' Determines whether the cancel button can be clicked based on the current view state.
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function CanCancel() As Boolean Implements IWizardNavigator.CanCancel

			Dim oPage As IWizardNavigationSupport = GetActiveTransitionView()

			If oPage Is Nothing Then
				Return True
			Else
				' Call the CanCancel method of the current page.
				Return oPage.SupportsCancel
			End If
		End Function

		''' <summary>
		''' Determines whether the End button can be clicked based on the current view state.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Function CanFinish() As Boolean Implements IWizardNavigator.CanFinish

			Dim oPage As IWizardNavigationSupport = GetActiveTransitionView()

			If oPage Is Nothing Then
				Return True
			Else
				' Call the CanFinish method of the current page.
				Return oPage.SupportsFinish
			End If
		End Function

		''' <summary>
		''' Gets the currently active view
		''' </summary>
		''' <returns><see cref="IWizardView"/></returns>
		''' <remarks></remarks>
		Protected Function GetActiveView() As IWizardView Implements IWizardNavigator.GetActiveView
			' The active view is always the panel's first control. DeactivateCurrentView removes
			' the old view before AddView adds the new one, so during navigation the panel holds
			' one view.
			If HostPanel.Controls.Count > 0 Then
				Return CType(HostPanel.Controls(0), IWizardView)
			End If

			Return Nothing
		End Function

		''' <summary>
		''' Gets the control currently hosted in the panel accessible as an 
		''' <see cref="IWizardNavigationSupport"/> object.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Protected Function GetActiveTransitionView() As IWizardNavigationSupport
			If HostPanel.Controls.Count > 0 Then
				Return CType(HostPanel.Controls(0), IWizardNavigationSupport)
			End If

			Return Nothing
		End Function

		''' <summary>
		''' Gets the currently active view accessible as an <see cref="IWizardNavigationSupport"/> object.
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Protected Function GetActiveWizardViewTransition() As IWizardNavigationSupport _
			Implements IWizardNavigator.GetActiveWizardViewTransition

			Return CType(GetActiveView(), IWizardNavigationSupport)
		End Function

		''' <summary>
		''' Indicates whether the specified view is currently active
		''' </summary>
		''' <param name="view">View to be checked</param>
		''' <returns><c>True</c> if the view is active, <c>False</c> otherwise</returns>
		''' <remarks></remarks>
		Protected Function IsActiveView(ByRef view As IWizardView) As Boolean
			Dim bResult As Boolean = False

			If HostPanel.Controls.Count > 0 Then
				Dim oControl As Control = HostPanel.Controls(0)

				' IIf returns Object, hence the CBool. The test is by reference, so only the
				' identical instance counts as active.
				bResult = CBool( _
					IIf(oControl IsNot Nothing AndAlso oControl Is view, True, False) _
				)
			End If

			Return bResult
		End Function

		''' <summary>
		''' Call the <em>ViewActivated</em> event and enable the recalculate of the navigation 
		''' buttons to repaint the current view.
		''' </summary>
		''' <param name="view">The sender of the event.</param>
		''' <remarks></remarks>
		Public Sub SendInvalidateRequest(ByVal view As IWizardNavigationSupport) _
			Implements IWizardNavigator.SendInvalidateRequest

			InvalidateViewState(view)
		End Sub

#End Region

#Region " Subs "

		''' <summary>
		''' Activates the specified view with the given name.
		''' </summary>
		''' <param name="viewName">Name of the view to activated</param>
		''' <remarks></remarks>
		Private Sub ActivateView(ByVal viewName As String) _
			Implements IWizardNavigator.ActivateView

			' The window lock suspends painting of the whole form while views are swapped. The
			' Finally releases it with a zero handle even when activation throws, including when
			' FindForm returns Nothing.
			Try
				' Disable the repaint of the target window to prevent flickering.
				NativeMethods.LockWindowUpdate(HostPanel.FindForm().Handle)

				' Send before deactivate event
				OnBeforeDeactiviate()

				' And does not short-circuit, so Contains also runs for an empty name. Only names
				' already in ViewHistory are activated. For any other name OnBeforeDeactiviate has
				' still run, and the current view stays.
				If Not viewName = String.Empty And ViewHistory.Contains(viewName) Then

					' Deactivate the currently active view
					DeactivateCurrentView()

					Dim oNewView As WizardFormView

					' Views is keyed by BmtMh. This cache lookup only hits if CreateFormView
					' returns a view whose BmtMh equals the requested viewName.
					If Views.ContainsKey(viewName) Then
						' Make sure that each view always handles its own instance of the wizard
						oNewView = CType(Views(viewName), WizardFormView)
						' Cached views get Navigator reassigned on every activation, not only when
						' they are created.
						oNewView.Navigator = Me
					Else
						' Create the requested view through the abstract method overridden
						' in the descendant classes
						oNewView = CreateFormView(viewName)
						oNewView.Navigator = Me

						' Add throws if the key already exists. The exception is logged below, and
						' the panel is left without a view because the old one has already been
						' removed.
						Views.Add(oNewView.BmtMh, oNewView)

						' After activating view
						oNewView.IsLoaded = False
					End If

					' Ensure that visual settings remain consistent
					oNewView.Font = HostPanel.Font

					' Add the view to the UI
					AddView(oNewView)

					' Hold a reference to the current view
					CurrentView = oNewView

					' Show the view
					oNewView.Activate()

					' Send after activate event
					OnViewActivated(oNewView)
				End If

			Catch ex As Exception
				' The requested name is logged with the error. Steps already done, such as
				' deactivating the previous view, are not undone.
				LogManager.ActiveLogger.WriteToLog(LocalizedText.ґ(), LocalizedText.Ҝ(), viewName, ex.Message)

			Finally
				' Enable the repaint of the target window to prevent flickering.
				NativeMethods.LockWindowUpdate(CType(0, IntPtr))
			End Try
		End Sub

		''' <summary>
		''' Deactivates the currently active view.
		''' </summary>
		''' <remarks></remarks>
		Private Sub DeactivateCurrentView() _
			Implements IWizardNavigator.DeactivateCurrentView

			' CurrentView is Nothing before the first activation, so the first call removes
			' nothing.
			If CurrentView IsNot Nothing Then
				' First deactivate the current view 
				CurrentView.Deactivate()

				' A control is removed only when the panel holds exactly one. With any other
				' count, Controls(0) remains what GetActiveView returns.
				If HostPanel.Controls.Count = 1 Then
					HostPanel.Controls.RemoveAt(0)
				End If
			End If
		End Sub

#End Region

#Region " Initializaiton "

		''' <summary>
		''' Initializes this instance.
		''' </summary>
		''' <remarks></remarks>
		Private Sub Construct()
			' Views and ViewHistory are created from the constructor, so they are never Nothing
			' once an instance exists.
			Views = New Dictionary(Of String, IWizardView)
			ViewHistory = New LinkedList(Of String)
		End Sub

		''' <summary>
		''' Starts the Configuration Wizard.
		''' </summary>
		''' <remarks></remarks>
		Public Sub StartWizard()
			' Initialize must fill ViewHistory before Validate and UpdateTotalViews count it.
			' Navigate runs last, so the first ViewActivated event already carries the computed
			' total.
			Initialize()
			Validate()

			m_SeletctedViewState = 0

			' get the total number of views
			UpdateTotalViews()

			Navigate(LocalizedText.Җ())
		End Sub

		''' <summary>
		''' Raises the <see cref="ViewActivated"/> event for the given view.
		''' </summary>
		''' <param name="view">The activated view.</param>
		''' <remarks></remarks>
		Protected Overridable Sub OnViewActivated(ByVal view As IWizardNavigationSupport)
			' The event carries m_SeletctedViewState and m_TotalViews as they stand at raise time.
			' UpdateTotalViews must therefore have run before any view is activated.
			RaiseEvent ViewActivated(Me, New WizardViewEventArgs(view, m_SeletctedViewState, m_TotalViews))
		End Sub

		''' <summary>
		''' Performs validation.
		''' </summary>
		''' <remarks></remarks>
		Protected Overridable Sub Validate()
			' get the total number of views
			UpdateTotalViews()
		End Sub

		''' <summary>
		''' Performs additional processing before deactivating the current view
		''' </summary>
		''' <remarks>
		''' Derived classes should override this method to perform additional processing
		''' </remarks>
		Protected Overridable Sub OnBeforeDeactiviate()
			' Overrides that do not call the base method leave s3WBlZ unchanged before a view
			' switch.
			s3WBlZ = False
		End Sub

#End Region

#Region " IDisposable Support "

		''' <summary>
		''' Disposal logic
		''' </summary>
		''' <param name="disposing">Flag that indicates whether the instance is being disposed</param>
		''' <remarks></remarks>
		Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
			' The m_disposed guard makes later calls skip disposing the views again.
			If Not m_disposed Then
				If disposing Then

					Try
						' dispose each view in the collection
						If Views IsNot Nothing Then
							Dim arrViewNames() As String
							' The keys are copied first so the loop does not enumerate Views
							' itself. Example: 3 views give ReDim(2), which is three slots. An
							' empty Views gives ReDim(-1), an empty array, and the loop is
							' skipped.
							ReDim arrViewNames(Views.Count - 1)
							Views.Keys.CopyTo(arrViewNames, 0)

							Dim viewInstance As WizardFormView
							For Each viewName As String In arrViewNames
								viewInstance = Nothing
								' Each view has its own Try, so one failing Dispose is logged and
								' the remaining views are still disposed.
								Try
									viewInstance = CType(Views.Item(viewName), WizardFormView)
									viewInstance.Dispose()
									viewInstance = Nothing
								Catch ex As Exception
									LogManager.ActiveLogger.WriteToLog( _
										LocalizedText.ґ(), LocalizedText.Ғ(), LocalizedText.ғ(), ex.Message _
									)
								End Try
							Next
						End If

					Catch ex As Exception
						LogManager.ActiveLogger.WriteToLog(LocalizedText.ґ(), LocalizedText.Ғ(), ex.Message)
					End Try
				End If
			End If

			' The flag is set even when disposing is False, so a later Dispose(True) will not
			' dispose the views.
			m_disposed = True
		End Sub

		''' <summary>
		''' Performs all operations needed for disposal
		''' </summary>
		''' <remarks></remarks>
		Public Overloads Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

#End Region

	End Class

End Namespace
