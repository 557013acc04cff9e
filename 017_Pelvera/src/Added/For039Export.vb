Namespace WizardFramework

''' <summary>
''' The page helpers under the names that part 039's export wizard pages (App\Export\Ui) call on their base: the
''' banner title and description, the title and product name as a message caption, the footer text their designers
''' set, the navigation buttons refreshed, and the error shown beside a control cleared when the user changes an
''' entry (ResetState, RemoveCredentialWithoutPrompt).
''' </summary>
Partial Public Class WizardPageBase

    Public Property Footer() As String

    Public Sub SetPageTitle(ByVal title As String)
        Me.Title = title
    End Sub

    Public Sub SetPageDescription(ByVal description As String)
        Me.Description = description
    End Sub

    Public Function GetTitle() As String
        Return Me.Title
    End Function

    Public Function GetProductName() As String
        Return Pelvera.Windows.Application.Usage.Product.ShortName
    End Function

    Protected Sub RefreshNavigation()
        RefreshButtons()
    End Sub

    Protected Sub ResetState()
        ClearError()
    End Sub

    Protected Sub RemoveCredentialWithoutPrompt()
        ClearError()
    End Sub

End Class

End Namespace
