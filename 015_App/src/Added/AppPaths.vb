' The list exporter's paths and formats (AppEnvironment.AppPaths), missing from the first commit and
' written from its callers as they come into the build.
Imports System.IO

Namespace AppEnvironment

    Public NotInheritable Class AppPaths

        Private ReadOnly taskTable As New DataTable()

        Public Sub New()
        End Sub

        ''' <summary>The folder that holds the saved tasks, one folder each.</summary>
        Public Shared Function ApplicationPath() As String
            Return Pelvera.SPListX.TaskBase.TasksRoot
        End Function

        ''' <summary>Whether a task of the name is saved.</summary>
        Public Shared Function TaskExists(ByVal taskName As String) As Boolean
            Return File.Exists(Pelvera.SPListX.TaskBase.BuildSettingsPath(taskName))
        End Function

        ''' <summary>Connection to the task store's data; released by the callers when done.</summary>
        Public Function GetConnection() As IDisposable
            Return taskTable
        End Function

        ''' <summary>The format of a date and time in macro samples (the culture's general pattern).</summary>
        Public Shared Function DateTimeFormat() As String
            Return "G"
        End Function

        ''' <summary>Splits "domain\user" or "user@domain" into the user and the domain.</summary>
        Public Shared Function GetUserDomain(ByVal profileName As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return Global.Pelvera.DMS.ProfileManagerBase.SplitUserAndDomain(profileName, userName, domainName)
        End Function

        ''' <summary>The folder the favorites are kept in (where the favorites form saves them), with a trailing separator.</summary>
        Public Shared Function GetWorkingDirectory() As String
            Return ConfigHelpers.AppDataPaths.GetLocalStoragePath()
        End Function

        ''' <summary>The name of the program's remote session pipe (the product's short name and the user's, as 006's session names it).</summary>
        Public Shared Function GetPipeName() As String
            Return Pelvera.Windows.Application.Usage.Product.ShortName & Environment.UserName
        End Function

        ''' <summary>The address of the program's online documentation: the first commit names none, so it is empty.</summary>
        Public Shared Function GetToolUpdateUrl() As String
            Return String.Empty
        End Function

        Public Shared Function DecomposeUserDomian(ByVal profileName As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return GetUserDomain(profileName, userName, domainName)
        End Function

        ''' <summary>The address of the program's help: the first commit names none, so it is empty.</summary>
        Public Shared Function HelpUrl() As String
            Return String.Empty
        End Function

        ''' <summary>The program's data folder (ConfigHelpers.AppDataPaths), which holds the task categories.</summary>
        Public Shared Function GetDataFolder() As String
            Return ConfigHelpers.AppDataPaths.GetDataFolder().TrimEnd(Path.DirectorySeparatorChar)
        End Function

        ''' <summary>Whether a task name holds no character that a file name can't hold (the task is saved in a folder of its name).</summary>
        Public Shared Function IsValidTaskName(ByVal taskName As String) As Boolean
            Return Global.ExportHostModel.PathValidator.IsValid(taskName)
        End Function

        ''' <summary>Whether a folder name mask, its macros taken out by the caller, holds no character that a folder name can't
        ''' hold; what is left may be empty (a mask of macros only), as the caller checks the mask's emptiness itself.</summary>
        Public Shared Function IsValidFolderName(ByVal folderName As String) As Boolean
            Return folderName.IndexOfAny(Path.GetInvalidFileNameChars()) < 0
        End Function

        ''' <summary>Whether a file name holds no character that a file name can't hold.</summary>
        Public Shared Function ValidFileName(ByVal fileName As String) As Boolean
            Return Global.ExportHostModel.PathValidator.IsValid(fileName)
        End Function

        ''' <summary>The format of the current-date macro's sample.</summary>
        Public Shared Function CurrentDateFormatMacro() As String
            Return DateTimeFormat()
        End Function

        Public Shared Function IsValidPathName(ByVal pathName As String) As Boolean
            Return Global.ExportHostModel.PathValidator.IsValid(pathName)
        End Function

        ''' <summary>The format of the time-stamp macro's sample.</summary>
        Public Shared Function GetTimestampFormat() As String
            Return DateTimeFormat()
        End Function

        Public Shared Function GetDateFormat() As String
            Return DateTimeFormat()
        End Function

        ''' <summary>Whether the task being edited is to run at once (the schedule page's Run now option).</summary>
        Public Shared ReadOnly Property RunNow As Boolean

        Public Shared Sub SetRunNow(ByVal runNow As Boolean)
            _RunNow = runNow
        End Sub

    End Class

End Namespace
