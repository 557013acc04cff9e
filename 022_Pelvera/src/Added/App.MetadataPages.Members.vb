' What the account page App/MetadataPages/CredentialsWizardPage calls and no file of the first commit holds, under
' the names it calls (the page sits on WizardViews.WizardPageBase and 023's TaskSettings.DestinationSite):
' - the page's banner and buttons: SetCaption = SetHeaderText, SetDescription = PageDescription, RefreshNavigation =
'   RefreshButtons, WarningDialog = ShowWarning (the control marked with the page's error icon and the message shown);
' - AppHost.CredentialStore: the stored accounts (Added/AppHost.CredentialStore.vb, shared with 039's pages);
'   AppHost.CredentialNameHelper: DOMAIN\account split (027's CredentialLookup.SplitUserName)
'   and the help file's folder (027's ApplicationHost.AppDirectories.HelpDirectory);
' - PageDialogs.CredentialBrowserDialog: the stored accounts dialog that the page's "..." button opens, as the run-as dialog
'   (CredentialDialogs/CredentialsForm) opens it: 039's ProfileManagerDialog;
' - ReportingFramework.MessageCaption: the warning's caption, a string-table member (its own name as placeholder).
Imports System.Net

Namespace App.MetadataPages

    Partial Public Class CredentialsWizardPage

        Private Sub SetCaption(ByVal caption As String)
            SetHeaderText(caption)
        End Sub

        Private Sub SetDescription(ByVal description As String)
            PageDescription = description
        End Sub

        Private Sub RefreshNavigation()
            RefreshButtons()
        End Sub

        Private Sub WarningDialog(ByVal targetControl As Control, ByVal message As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon)
            ShowWarning(targetControl, message, caption, buttons, icon)
        End Sub

    End Class

End Namespace

Namespace AppHost

    Friend NotInheritable Class CredentialNameHelper

        Private Sub New()
        End Sub

        Public Shared Sub SplitUserName(ByVal fullName As String, ByRef userName As String, ByRef domain As String)
            AppEnvironmentHost.CredentialLookup.SplitUserName(fullName, userName, domain)
        End Sub

        Public Shared Function GetHelpFolder() As String
            Return ApplicationHost.AppDirectories.HelpDirectory()
        End Function

    End Class

End Namespace

Namespace PageDialogs

    Friend Class CredentialBrowserDialog
        Inherits ProfileManagerDialog
    End Class

End Namespace

Namespace ReportingFramework

    Friend NotInheritable Class MessageCaption
        Public Const [Warning] As String = NameOf([Warning])
    End Class

End Namespace
