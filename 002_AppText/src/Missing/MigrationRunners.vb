' The importer's runner under the name that MigrationProgressForm creates it by (missing from the first
' commit). It is part 010's TaskRunner (Pelvera.Dockit.Importing.ProcessManagement), whose run loop is not
' in the build yet; until it is, an importer task (a title with the marker) stops here.
Imports System.Net

Namespace MigrationRunners

    Public Class MigrationTaskRunner

        Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal userName As String, ByVal authenticationType As Integer, _
                       ByVal credentials As ICredentials, ByVal isTaskValidationRun As Boolean, ByVal isSuppressed As Boolean, ByVal isAlreadyRunning As Boolean)
            Throw New NotSupportedException("The importer's runner (part 010's TaskRunner) is not in this build.")
        End Sub

    End Class

End Namespace
