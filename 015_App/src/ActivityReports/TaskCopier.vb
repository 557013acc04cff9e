Imports Logging
Imports AppEnvironment
Imports Pelvera.SPListX.Exporting.Model
Imports System.IO
Imports App.Export.Forms


Namespace ActivityReports
    ''' <summary>
    ''' Copies a saved task, its schedule account and its files under a new name.
    ''' </summary>
    Public Class TaskCopier
        Implements ITaskCopier


        ''' <summary>
        ''' Method is used to copy the Task(All task settings) into a new copy of Task
        ''' </summary>
        ''' <param name="sourceTaskName">Current Task Name</param>
        ''' <param name="destinationTaskName">New Task Name</param>
        ''' <returns>Returns boolean values</returns>
        Public Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean Implements ITaskCopier.CopyTask
            Dim taskSrvMgr As AppPaths = Nothing
            Dim objTaskSetting As TaskSettings = Nothing
            Dim dr As DataRow = Nothing
            Dim dt As DataTable = Nothing
            Try
                ' A missing source task is not treated as an error. Nothing is copied, and the
                ' result is still True.
                If AppPaths.TaskExists(sourceTaskName) Then
                    Dim taskType As String = ReportStrings.DefaultTaskType
                    Dim taskPath As String = AppPaths.ApplicationPath() & ReportStrings.PathSeparator & sourceTaskName
                    Dim taskDestinationPath As String = AppPaths.ApplicationPath() & ReportStrings.PathSeparator & destinationTaskName
                    objTaskSetting = TaskSettings.CreateInstance(sourceTaskName, taskType)

                    objTaskSetting.CopyTask(destinationTaskName)
                    objTaskSetting.CopyTaskFiles(sourceTaskName)

                    ' The new credentials are set on the copy before Save so they are saved with
                    ' it.
                    objTaskSetting.ScheduleSettings.UserName = userName
                    objTaskSetting.ScheduleSettings.Password = password
                    objTaskSetting.ScheduleSettings.HasPasswordChanged = True
                    ' StartTime is parsed with the current culture and written back in
                    ' StartTimeFormat. A value that does not parse throws, which skips Save and
                    ' the file copy, and the failure is logged and False is returned.
                    objTaskSetting.ScheduleSettings.StartTime = Convert.ToDateTime(objTaskSetting.ScheduleSettings.StartTime).ToString(ReportStrings.StartTimeFormat)
                    objTaskSetting.Save()
                    If Directory.Exists(taskPath) Then
                        If Not (Directory.Exists(taskDestinationPath)) Then
                            Directory.CreateDirectory(taskDestinationPath)
                        End If
                        Dim pathExcel As String

                        ' Only files directly inside the task folder are copied. Subfolders are
                        ' not.
                        For Each filePath As String In Directory.GetFiles(taskPath)
                            pathExcel = filePath
                            Dim fileInfo As FileInfo = New FileInfo(pathExcel)
                            ' The extension test ignores case. Files already at the destination
                            ' are overwritten.
                            If String.Compare(fileInfo.Extension, ReportStrings.ExcludedFileExtension, True, System.Globalization.CultureInfo.InvariantCulture) <> 0 Then
                                File.Copy(fileInfo.FullName, taskDestinationPath & ReportStrings.PathSeparator & fileInfo.Name, True)
                            End If
                            fileInfo = Nothing
                        Next
                    End If
                End If
            Catch ex As Exception
                LogManager.Instance().WriteToLog(ReportStrings.CopyTaskLogSource, ReportStrings.CopyTaskLogMessage, sourceTaskName, destinationTaskName, userName, ex.Message)
                Return False
            Finally
                If dt IsNot Nothing Then
                    dt.Dispose()
                    dt = Nothing
                End If

                If taskSrvMgr IsNot Nothing Then
                    taskSrvMgr.GetConnection().Dispose()
                    taskSrvMgr = Nothing
                End If
            End Try
            ' Returns True unless a failure was logged above.
            Return True
        End Function
    End Class

End Namespace
