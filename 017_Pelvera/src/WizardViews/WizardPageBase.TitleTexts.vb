Imports System.ComponentModel

Namespace WizardViews

''' <summary>
''' The banner setters under the names that part 039's export wizard pages use.
''' </summary>
Partial Public Class FormView

    ''' <summary>
    ''' The page's banner title (FormView.Title), as SetHeading.
    ''' </summary>
    Public Sub SetTitle(ByVal title As String)
        Me.Title = title
    End Sub

End Class

Partial Public Class WizardPageBase

    ''' <summary>
    ''' The page's banner description (FormView.Description).
    ''' </summary>
    <Browsable(False)>
    Public Property SubTitleText() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property

End Class

End Namespace
