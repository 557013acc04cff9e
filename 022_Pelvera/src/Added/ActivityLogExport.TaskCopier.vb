' What the task copier (ActivityLogExport/TaskCopier.vb) names and no file of the first commit holds, written from it:
' its base class (no member of it is called), the updater's task list and task folder under the names it reads them by
' (AppUtilities.CredentialParser: a task's folder is TaskManager.TasksFolderPath\<task>, as 020's TaskBase keeps it), and
' its string table AppResources.ResourceStrings (placeholders: each member returns its own name).
Imports System.Data
Imports System.IO

Namespace AppUtilities

    Public MustInherit Class DockitIntegratorBase
    End Class

    Partial Public NotInheritable Class CredentialParser

        ''' <summary>The folder that holds one folder per saved task.</summary>
        Public Shared Function GetWorkingDirectory() As String
            Return Pelvera.DMS.TaskManager.TasksFolderPath
        End Function

        ''' <summary>
        ''' The saved tasks: one row per task folder with a settings file, keyed by the task name, with the task's
        ''' type in the library column (the type that opens its settings).
        ''' </summary>
        Public Function GetTaskData() As DataSet
            If _taskData Is Nothing Then
                _taskData = New DataSet()
                Dim table As DataTable = _taskData.Tables.Add(AppResources.ResourceStrings.TaskTableName())
                Dim nameColumn As DataColumn = table.Columns.Add(AppResources.ResourceStrings.TaskNameColumnName(), GetType(String))
                table.Columns.Add(AppResources.ResourceStrings.LibraryColumnName(), GetType(String))
                table.PrimaryKey = New DataColumn() {nameColumn}
                If Directory.Exists(GetWorkingDirectory()) Then
                    For Each taskFolder As String In Directory.GetDirectories(GetWorkingDirectory())
                        Dim taskName As String = Path.GetFileName(taskFolder)
                        If File.Exists(Pelvera.DocKIT.TaskBase.GetTaskSettingsFile(taskName)) Then
                            Dim settings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings = Pelvera.DocKIT.AllList.Updating.Model.TaskSettings.CreateInstance(taskName, String.Empty)
                            table.Rows.Add(taskName, settings.TaskType)
                        End If
                    Next
                End If
            End If
            Return _taskData
        End Function

        Private _taskData As DataSet

    End Class

End Namespace

Namespace AppResources

    Friend NotInheritable Class ResourceStrings
        Public Shared Function [TaskTableName]() As String
            Return NameOf([TaskTableName])
        End Function
        Public Shared Function [TaskNameColumnName]() As String
            Return NameOf([TaskNameColumnName])
        End Function
        Public Shared Function [LibraryColumnName]() As String
            Return NameOf([LibraryColumnName])
        End Function
        Public Shared Function [PathSeparator]() As String
            Return NameOf([PathSeparator])
        End Function
        Public Shared Function [StartTimeFormat]() As String
            Return NameOf([StartTimeFormat])
        End Function
        Public Shared Function [ExcludedFileExtension]() As String
            Return NameOf([ExcludedFileExtension])
        End Function
        Public Shared Function [CopyTaskLogSource]() As String
            Return NameOf([CopyTaskLogSource])
        End Function
        Public Shared Function [CopyTaskLogMethod]() As String
            Return NameOf([CopyTaskLogMethod])
        End Function
    End Class

End Namespace
