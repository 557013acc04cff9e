' The single sign-on credentials page's (MetadataExportPages.SingleSignOnCredentialsPage) names that no file holds: the
' stored logon profiles and the account split under its names (016's profile store), its log category, and its page
' members (help link, where its settings are kept, its message caption, the state change its edits report).
Imports System.Net

Namespace MetadataExportPages

    Partial Public Class SingleSignOnCredentialsPage

        ''' <summary>The page's help topic as its designer stores it.</summary>
        Public Property HelpLink As String

        ''' <summary>Where the page's settings are kept, as its designer sets it.</summary>
        Public Property StorageLocation As Pelvera.Management.SettingsStorageLocation

        Private ReadOnly Property MessageDisplay As String
            Get
                Return ApplicationInfo.ProductName
            End Get
        End Property

        ''' <summary>The page's state changed: its buttons are read again (usynL.WizardPageBase.NotifyStateChanged).</summary>
        Private Sub StateChanged()
            NotifyStateChanged()
        End Sub

        ''' <summary>The program the help link opens with (the sibling credential pages' link program).</summary>
        Private Function GetHelpLinkFileName() As String
            Return Pelvera.SPListX.Shared.SiteCredentialsText.KnowledgeBaseArticleLinkText
        End Function

    End Class

End Namespace

Namespace Pelvera.Management

    ''' <summary>Where a page's settings are kept (the single sign-on page's designer names the database).</summary>
    Public Enum SettingsStorageLocation
        Database
    End Enum

End Namespace

Namespace Pelvera.SPListX

    ''' <summary>The log category of the list exporter's credential pages (a placeholder that returns its own name).</summary>
    Friend NotInheritable Class SPListXSettings

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property TraceCategory As String = NameOf(TraceCategory)

    End Class

End Namespace

Namespace AppEnvironment

    ''' <summary>The stored logon profiles and the account split under the single sign-on page's names.</summary>
    Partial Public Class CredentialHelper

        Public Shared Function CredentialExists(ByVal profileName As String) As Boolean
            Return IsProfileExists(profileName)
        End Function

        Public Shared Function AddCredential(ByVal profileName As String, ByVal password As String) As Boolean
            Return AddProfile(profileName, password)
        End Function

        Public Shared Function AddCredentialPassword(ByVal profileName As String, ByVal password As String) As Boolean
            Return UpdateProfile(profileName, password)
        End Function

        Public Shared Function GetCredential(ByVal profileName As String) As ICredentials
            Return GetNetworkCredential(profileName)
        End Function

        Public Shared Function GetCredentialUserNames(ByVal sortAsListed As Boolean) As String()
            Return GetProfiles(sortAsListed)
        End Function

        ''' <summary>The user and domain of a domain\user account (016 ProfileManagerBase.SplitUserAndDomain).</summary>
        Public Shared Sub ProvideValuesForUserCredentials(ByVal account As String, ByRef userName As String, ByRef domainName As String)
            SplitUserAndDomain(account, userName, domainName)
        End Sub

        ''' <summary>The folder of the program's help (the program's folder).</summary>
        Public Shared Function GetHelpFilePath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

End Namespace
