' The list exporter's paths and formats (AppEnvironment.AppPaths), missing from the first commit and
' written from its callers as they come into the build.
Imports System.IO

Namespace AppEnvironment

    Public NotInheritable Class AppPaths

        Private ReadOnly taskTable As New DataTable()

        Private Sub New()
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

    End Class

End Namespace
