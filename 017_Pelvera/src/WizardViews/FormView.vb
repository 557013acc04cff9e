Namespace WizardViews

''' <summary>
''' A wizard page as the WizardViews navigators (FormViewBase) create and cache it: the FormView of
''' Pelvera.Windows.Application.UI, plus ValidateView, which rechecks a page that is already built,
''' and the banner setters the page designers call.
''' </summary>
Public Class FormView
    Inherits Pelvera.Windows.Application.UI.FormView

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal viewName As String)
        MyBase.New(viewName)
    End Sub

    ''' <summary>
    ''' Runs the page's Validate again after another page changed the shared settings. With
    ''' showErrors False its messages are not shown and the error marks that Validate sets are cleared again.
    ''' </summary>
    Public Function ValidateView(ByVal showErrors As Boolean) As Boolean
        Dim wasQuiet As Boolean = QuietCheck
        _QuietCheck = Not showErrors
        Dim valid As Boolean
        Try
            valid = Validate()
        Finally
            _QuietCheck = wasQuiet
        End Try
        If Not showErrors Then
            ClearError()
        End If
        Return valid
    End Function

    ''' <summary>
    ''' True while ValidateView(False) runs: the page's validation messages (ShowMessage) are not shown then.
    ''' </summary>
    Protected ReadOnly Property QuietCheck As Boolean

    ''' <summary>
    ''' The page's banner title (FormView.Title), as the page designers set it.
    ''' </summary>
    Public Sub SetHeading(ByVal heading As String)
        Title = heading
    End Sub

    ''' <summary>
    ''' The page's banner description (FormView.Description).
    ''' </summary>
    Public Sub SetDescription(ByVal description As String)
        Me.Description = description
    End Sub

End Class

''' <summary>
''' The page type the wizard forms read a shown page's ViewName through.
''' </summary>
Partial Public Class WizardView
    Inherits FormView

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal viewName As String)
        MyBase.New(viewName)
    End Sub

End Class

End Namespace
