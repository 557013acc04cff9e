' Duplicates a saved task under a new name. It finds the source task's row in the task table and
' reopens that task's settings. It renames them to the destination name, gives them new schedule
' credentials and saves them. It then copies the files in the source's working folder into a
' folder for the destination. Both folders sit under the shared working directory and are named
' after their tasks. Success is reported as a Boolean instead of an exception, and the finally
' block releases the task data on every path.
Imports Pelvera.DocKIT.AllList.Updating


Namespace ActivityLogExport
    Public Class TaskCopier
        Inherits AppUtilities.DockitIntegratorBase
        ''' <summary>
        ''' Copies the saved settings of sourceTaskName under destinationTaskName, then copies its
        ''' working files. Errors are logged and not thrown, and the result is then False.
        ''' </summary>
        Public Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean

            Dim taskDataSource As AppUtilities.CredentialParser = Nothing
            Dim taskTable As DataTable = Nothing
            Dim sourceDataRow As DataRow = Nothing
            Try

                Dim destinationTaskSettings As Model.TaskSettings
                Dim sourcePath As String
                Dim destinationPath As String
                Dim sourceTaskLibraryName As String = String.Empty

                taskDataSource = New AppUtilities.CredentialParser
                taskTable = taskDataSource.GetTaskData().Tables(AppResources.ResourceStrings.TaskTableName())

                ' Rows.Find matches against the table's primary key and throws if the table has
                ' none; that exception is caught below and the method returns False.
                sourceDataRow = taskTable.Rows.Find(sourceTaskName)

                If (sourceDataRow IsNot Nothing) Then
                    ' For example, with working directory C:\Work, a backslash separator and task
                    ' TaskA, the source folder is C:\Work\TaskA.
                    sourcePath = String.Format("{0}{1}{2}", AppUtilities.CredentialParser.GetWorkingDirectory(), AppResources.ResourceStrings.PathSeparator(), sourceTaskName)
                    destinationPath = String.Format("{0}{1}{2}", AppUtilities.CredentialParser.GetWorkingDirectory(), AppResources.ResourceStrings.PathSeparator(), destinationTaskName)


                    sourceTaskLibraryName = sourceDataRow(AppResources.ResourceStrings.LibraryColumnName()).ToString()

                    ' The library name read from the row is needed to locate the stored settings
                    ' for this task.
                    If (Not String.IsNullOrEmpty(sourceTaskName)) Then
                        destinationTaskSettings = Model.TaskSettings.Open(sourceTaskName, sourceTaskLibraryName)
                        destinationTaskSettings.ChangeTaskName(destinationTaskName)
                        destinationTaskSettings.ScheduleSettings.UserName = userName
                        destinationTaskSettings.ScheduleSettings.Password = password
                        ' Flagging the password as changed makes the new credentials part of the
                        ' saved settings.
                        destinationTaskSettings.ScheduleSettings.HasPasswordChanged = True
                        ' Round-trips the stored start time through DateTime so it is saved in the
                        ' StartTimeFormat layout.
                        destinationTaskSettings.ScheduleSettings.StartTime = Convert.ToDateTime(destinationTaskSettings.ScheduleSettings.StartTime).ToString(AppResources.ResourceStrings.StartTimeFormat())
                        destinationTaskSettings.Save(True)
                    End If

                    ' A source task with no working folder still keeps its copied settings, and no
                    ' destination folder is created.
                    If (IO.Directory.Exists(sourcePath)) Then
                        If (Not IO.Directory.Exists(destinationPath)) Then
                            IO.Directory.CreateDirectory(destinationPath)
                        End If

                        ' Only files directly in the folder are copied; subfolders are not walked.
                        For Each item As String In IO.Directory.GetFiles(sourcePath)
                            Dim filetobeCopied As IO.FileInfo = New IO.FileInfo(item)

                            ' Extension includes the leading dot and is compared
                            ' case-insensitively, so files with the excluded extension in any
                            ' casing are skipped.
                            If String.Compare(filetobeCopied.Extension, AppResources.ResourceStrings.ExcludedFileExtension(), True, Globalization.CultureInfo.InvariantCulture) <> 0 Then
                                ' Overwrite is True, so files of the same name already in the
                                ' destination folder are replaced.
                                IO.File.Copy(filetobeCopied.FullName, String.Format("{0}{1}{2}", destinationPath, AppResources.ResourceStrings.PathSeparator(), filetobeCopied.Name), True)
                            End If
                            filetobeCopied = Nothing
                        Next

                    End If
                End If


            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.ResourceStrings.CopyTaskLogSource(), AppResources.ResourceStrings.CopyTaskLogMethod(), sourceTaskName, destinationTaskName, userName, ex.Message)
                ' The Finally block still runs before False is returned.
                Return False
            Finally
                If (taskTable IsNot Nothing) Then
                    taskTable.Dispose()
                    taskTable = Nothing
                End If

                If (taskDataSource IsNot Nothing) Then
                    taskDataSource.GetTaskData().Dispose()
                    taskDataSource = Nothing
                End If

            End Try

            ' Reached whenever no exception occurred, including when the source task row was not
            ' found and nothing was copied.
            Return True

        End Function
    End Class
End Namespace
