Imports System.ComponentModel
Imports System.Windows.Forms

Namespace WizardViews

''' <summary>
''' The page base's warning, banner, error-clearing and re-show members under the names the list exporter's pages
''' (015 App.Export.Forms.SiteConnectionPage and its designer, ExportRulesPage) use: each hands on to the FormView or
''' navigator member it stands for.
''' </summary>
Partial Public Class WizardPageBase

    ''' <summary>The page's banner description (FormView.Description).</summary>
    <Browsable(False)>
    Public Property ViewDescription() As String
        Get
            Return Description
        End Get
        Set(ByVal value As String)
            Description = value
        End Set
    End Property

    ''' <summary>The banner image of the page as its designer stores it (a resource text).</summary>
    <Browsable(False)>
    Public Property ImageStream() As String

    ''' <summary>The page's help topic as its designer stores it (015's folder page).</summary>
    <Browsable(False)>
    Public Property HelpString() As String

    ''' <summary>Caption first, then the message: ShowControlError under the name 015's folder page calls.</summary>
    Protected Sub ShowErr(ByVal targetControl As Control, ByVal caption As String, ByVal message As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
        ShowControlError(targetControl, message, caption, buttons, icon)
    End Sub

    ''' <summary>Marks the control with the page's error icon and shows the message (FormView.ShowErrorMessage).</summary>
    Protected Sub ShowWarning(ByVal targetControl As Control, ByVal message As String, Optional ByVal caption As String = "", Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation)
        ShowErrorMessage(targetControl, message, caption, buttons, icon)
    End Sub

    ''' <summary>The single sign-on credentials page's name for NotifyStateChanged.</summary>
    Protected Sub StateChanged()
        NotifyStateChanged()
    End Sub

    ''' <summary>The version options page's name for ShowWarning.</summary>
    Protected Sub ShowInvalidControl(ByVal targetControl As Control, ByVal message As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
        ShowErrorMessage(targetControl, message, caption, buttons, icon)
    End Sub

    ''' <summary>Clears the page's error icons (FormView.ClearError), as each edit of the page's fields does.</summary>
    Protected Sub ShowImportSettingsPage()
        ClearError()
    End Sub

    ''' <summary>Shows this page again in its navigator (as a failed check leaves the user on it).</summary>
    Protected Sub ActivateView()
        Navigator.ActivateView(ViewName)
    End Sub

End Class

End Namespace
