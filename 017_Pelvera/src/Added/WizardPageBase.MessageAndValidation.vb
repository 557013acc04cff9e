Imports System.Windows.Forms

Namespace WizardFramework

''' <summary>
''' What part 039's metadata file page (App\Export\Ui\MetadataLookupPage) calls on its base: the navigation buttons
''' follow the page's entries again (ValidateControls), the error shown beside a control, and whether the page is the
''' navigator's current view; and the banner text its date options page's designer sets (Message, the page's description).
''' </summary>
Partial Public Class WizardPageBase

    Public Property Message() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property

    Protected Sub ValidateControls()
        RefreshButtons()
    End Sub

    Protected Function GetControlError(ByVal targetControl As Control) As String
        Return GetError(targetControl)
    End Function

    Protected Function IsActivePage() As Boolean
        Return IsActiveView()
    End Function

End Class

End Namespace
