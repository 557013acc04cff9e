' The batch source page's (App.Export.Forms.BatchSourcePage, the batch page of another version; the fuller one is
' AdvancedSearchRuleWizard.BatchExportPage2) names that no file holds: its folders and account split, the profile store's
' names, the status dialog's names, and its page members (heading icon text, the reference-sheet button, its texts).
Imports System.Net

Namespace App.Export.Forms

    Partial Public Class BatchSourcePage

        ''' <summary>The page's icon as its designer stores it (a resource text).</summary>
        Public Property Icon As String

        Private ReadOnly Property ProcessTitle As String
            Get
                Return ApplicationInfo.ProductName
            End Get
        End Property

        ''' <summary>The reference-sheet button applies while the file's sheets can be chosen.</summary>
        Private Sub EnableOrDisableShowHiddenSheetButton()
            showHiddenSheetButton.Enabled = cboSheetName.Enabled
        End Sub

        Private Function GetControlText(ByVal control As Control) As String
            Return control.Text.Trim()
        End Function

    End Class

End Namespace

Namespace AppEnvironment

    Partial Public Class AppPaths

        Public Shared ReadOnly Property ProductName As String
            Get
                Return ApplicationInfo.ProductName
            End Get
        End Property

        ''' <summary>The program's folder, which the page makes current again after its file dialog.</summary>
        Public Shared ReadOnly Property UserAppDataPath As String
            Get
                Return AppDomain.CurrentDomain.BaseDirectory
            End Get
        End Property

        ''' <summary>Where the batch samples are written before they are opened (the program's data folder), with a trailing separator.</summary>
        Public Shared ReadOnly Property SamplesDirectory As String
            Get
                Return ConfigHelpers.AppDataPaths.GetDataFolder()
            End Get
        End Property

        ''' <summary>The user and domain of a domain\user account (016 ProfileManagerBase.SplitUserAndDomain).</summary>
        Public Shared Sub GetUserNameAndDomain(ByVal account As String, ByRef userName As String, ByRef domainName As String)
            Pelvera.DMS.ProfileManagerBase.SplitUserAndDomain(account, userName, domainName)
        End Sub

    End Class

    Partial Public Class CredentialHelper

        Public Shared Function SaveProfileAttributes(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateProfile(profileName, password)
        End Function

        Public Shared Function GetAllCredentialProfileNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

    End Class

    Partial Friend NotInheritable Class NativeHandles

        ''' <summary>The redraw lock under the batch source page's name (IntPtr.Zero releases it).</summary>
        Public Shared Sub SetForegroundWindow(ByVal windowHandle As IntPtr)
            SetActiveHandle(windowHandle)
        End Sub

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class StatusUpdater

        Public Sub SetInfo(ByVal owner As Object, ByVal key As String, ByVal argument As Object)
            Run(owner, key, argument)
        End Sub

        Public Sub SetProcessTitle(ByVal statusText As String)
            UpdateStatus(statusText)
        End Sub

        Public WriteOnly Property EnableProgressBarWhileProcessing As Boolean
            Set(ByVal value As Boolean)
                ProgressMarquee = value
            End Set
        End Property

        Public Function FindForm() As Form
            Return Dialog
        End Function

    End Class

End Namespace
