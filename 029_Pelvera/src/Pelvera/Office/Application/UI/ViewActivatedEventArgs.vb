' Carries a wizard view and its step position to event handlers, and builds banner text from them.
' The constructor is Friend, so only code in the same assembly can create these arguments, and
' both banner properties cast the view to FormView on every read.
Namespace Pelvera.Office.Application.UI

  Public Class ViewActivatedEventArgs
    Inherits EventArgs

    Private _view As IWizardViewTransition
    Private _currentStep As Integer
    Private _maxStep As Integer

    ''' <summary>
    ''' Values are stored as given, with no check that current lies between 0 and max.
    ''' </summary>
    Friend Sub New(ByVal view As IWizardViewTransition, ByVal current As Integer, ByVal max As Integer)
      _view = view
      _currentStep = current
      _maxStep = max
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

    ''' <summary>
    ''' Step 0 gives the bare title. Step 2 of 5 gives "Step 2 of 5: " followed by the title. The
    ''' view must be a FormView, since the cast above the Try throws otherwise.
    ''' </summary>
    Public ReadOnly Property BannerTitle() As String
      Get
        Dim result As String = ""
        Dim v As FormView = CType(_view, FormView)
        Try
          If _currentStep = 0 Then
            result = ""
          Else
            result = "Step " & _currentStep & " of " & _maxStep & ": "
          End If
          result += v.Title
        Catch ex As Exception
          result = v.Title
        End Try
        Return result
      End Get
    End Property

    Public ReadOnly Property BannerDescription() As String
      Get
        Dim result As String
        ' As in BannerTitle, the cast throws unless the view is a FormView; the description gets
        ' no step prefix.
        Dim v As FormView = CType(_view, FormView)
        result = v.Description
        Return result
      End Get
    End Property

  End Class

End Namespace
