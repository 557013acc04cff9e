' Carries the activated wizard view together with its current and last step number, and builds the
' banner title and description from them.
Namespace Pelvera.Windows.Application.UI
  Public Class ViewActivatedEventArgs : Inherits EventArgs

    Private _view As IWizardViewTransition
    Private _currentStep As Integer
    Private _maxStep As Integer

    Friend Sub New(ByVal view As IWizardViewTransition, ByVal currentStep As Integer, ByVal maxStep As Integer)
      _view = view
      _currentStep = currentStep
      _maxStep = maxStep
    End Sub

    Public ReadOnly Property View() As IWizardViewTransition
      Get
        Return _view
      End Get
    End Property

    Public ReadOnly Property CurrentStep() As Integer
      Get
        Return _currentStep
      End Get
    End Property

    Public ReadOnly Property MaxStep() As Integer
      Get
        Return _maxStep
      End Get
    End Property

    Public ReadOnly Property BannerTitle() As String
      Get
        Dim title As String = ""
        ' The view must be a FormView; this cast sits outside the Try, so any other view type
        ' throws InvalidCastException here.
        Dim fv As FormView = CType(_view, FormView)
        Try
          ' Step 0 shows the bare title, while step 2 of 5 puts the resource step text, 2, the
          ' resource 'of' text, 5 and a colon before it; if building that prefix throws, the catch
          ' falls back to the bare title.
          If _currentStep = 0 Then
            title = ""
          Else
            title = My.Resources.Language.UIStep & CStr(_currentStep) & My.Resources.Language.UIStepOf & CStr(_maxStep) & ": "
          End If
          title &= fv.Title
        Catch ex As Exception
          title = fv.Title
        End Try
        Return title
      End Get
    End Property

    Public ReadOnly Property BannerDescription() As String
      Get
        Dim fv As FormView = CType(_view, FormView)
        Return fv.Description
      End Get
    End Property
  End Class
End Namespace
