' What the single sign-on credentials page (MetadataExportPages/SingleSignOnCredentialsPage) names and no file holds:
' its logger (AppServices.GetLogger = the program's LogManager), the account helper (AppPaths' domain/user split), the
' profile manager under the search namespace (ItemImport.ProfileManagerForm, the first commit's profile manager), its
' designer's help topic and settings store, and its texts (missing string-table members, each returns its own name).
Namespace MetadataExportPages

    Partial Public Class SingleSignOnCredentialsPage

        Private Shared ReadOnly MessageDisplay As String = NameOf(MessageDisplay)

        ''' <summary>The page's help topic (the designer sets it; the help link opens it).</summary>
        Public Property HelpLink As String = String.Empty

        ''' <summary>Where the page's settings are kept, as the designer sets it (nothing reads it).</summary>
        Public Property StorageLocation As Global.Pelvera.Management.SettingsStorageLocation

        ''' <summary>The program that opens the help topic (as the sibling pages' links).</summary>
        Private Function GetHelpLinkFileName() As String
            Return "explorer.exe"
        End Function

    End Class

    Friend NotInheritable Class AppServices
        Private Sub New()
        End Sub
        Public Shared Function GetLogger() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Logging.LogManager.GetLogger()
        End Function
    End Class

    Friend NotInheritable Class AccountHelper
        Private Sub New()
        End Sub
        ''' <summary>Splits "domain\user" or "user@domain" into the user and the domain.</summary>
        Public Shared Sub ProvideValuesForUserCredentials(ByVal profileName As String, ByRef userName As String, ByRef domainName As String)
            AppEnvironment.AppPaths.GetUserDomain(profileName, userName, domainName)
        End Sub
        Public Shared Sub SetFormatedUserInfo(ByVal profileName As String, ByRef userName As String, ByRef domainName As String)
            ProvideValuesForUserCredentials(profileName, userName, domainName)
        End Sub
        ''' <summary>The folder the favorites are kept in (AppPaths.GetWorkingDirectory).</summary>
        Public Shared Function GetDataDirectoryPath() As String
            Return AppEnvironment.AppPaths.GetWorkingDirectory()
        End Function
        Public Shared Function GetPipeName() As String
            Return AppEnvironment.AppPaths.GetPipeName()
        End Function
        ''' <summary>The folder of the program's help: the first commit names none, so it is empty.</summary>
        Public Shared Function GetHelpFilePath() As String
            Return String.Empty
        End Function
        Public Shared Function GetApplicationPath() As String
            Return GetHelpFilePath()
        End Function
    End Class

End Namespace

Namespace SharePointSearch

    ''' <summary>The profile manager the single sign-on credentials page opens: the first commit's (ItemImport).</summary>
    Public Class ProfileManagerForm
        Inherits ItemImport.ProfileManagerForm
    End Class

End Namespace

Namespace Pelvera.SPListX

    Friend NotInheritable Class SPListXSettings
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property TraceCategory As String = NameOf(TraceCategory)
    End Class

End Namespace

Namespace Pelvera.Management

    ''' <summary>Where a page's settings are kept.</summary>
    Public Enum SettingsStorageLocation
        Database
    End Enum

End Namespace
