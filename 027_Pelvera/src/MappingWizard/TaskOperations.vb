' Works on the scheduled tasks kept as subfolders of Contracts.AppPaths.TasksDirectoryPath, where
' each subfolder's name is taken as a task name. Each task's settings are loaded through
' App2.TaskSettings2. When its GetStatus returns null or empty, the methods use the TaskSettings
' model from TaskSettings.GetTaskSettings instead. CopyTask clones one task's settings under a new
' name and copies its folder's files. The other methods walk every task folder, either looking for
' a matching lookup or template name or collecting task statuses. Exceptions are caught, written
' to ErrorLog.ActiveErrorLogWriter under LOG_CONTEXT_NAME and turned into a False or partial
' result, and every TaskSettings2 has its XML members disposed in a Finally block.
Imports System.IO
Imports System.ServiceModel
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Importing
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Management
Imports Pelvera.Windows.Management.SchTasksKi
Imports Pelvera.Windows.Settings

Namespace MappingWizard
''' <summary>
''' Each call reads task folders and settings from disk at that moment, so results reflect the
''' current contents of the tasks directory.
''' </summary>
Public Class TaskOperations
    Implements Contracts.ITaskOperations
#Region "Scheduler Internal APIs supported in this version"

#Region "Deprecated methods"

    ''' <summary>
    ''' Method to copy a task and create a new task.
    ''' </summary>
    ''' <param name="sourceTaskName"></param>
    ''' <param name="destinationTaskName"></param>
    ''' <param name="userName"></param>
    ''' <param name="password"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean Implements Contracts.ITaskOperations.CopyTask
        ' Returns True only when the copy ran to the end; a skipped or failed copy returns False,
        ' and a failure is also written to the error log.
        Dim objTaskSettings As App2.TaskSettings2 = Nothing
        Dim copied As Boolean = False
        'creates the directory and copy all contained files of source to the destination task.
        Dim strDestPath As String
        Dim strFile As String
        Dim oFileInfo As FileInfo
        Try
            ' The copy runs only when IsDuplicateTaskName reports the source name; otherwise
            ' nothing is written or copied and the method returns False.
            If Contracts.AppPaths.IsDuplicateTaskName(sourceTaskName) Then
                Dim strLogPath As String = "", strActivityLogPathWithTaskName As String = ""
                ' Both paths are the tasks directory, a backslash and the task name; for example,
                ' a tasks directory of C:\T with destination name B gives C:\T\B.
                strActivityLogPathWithTaskName = Contracts.AppPaths.TasksDirectoryPath + "\" + sourceTaskName
                strDestPath = Contracts.AppPaths.TasksDirectoryPath + "\" + destinationTaskName
                ' strLogPath is still empty here; the GetStatus result of this object decides
                ' which settings object is cloned and saved below.
                objTaskSettings = New App2.TaskSettings2(sourceTaskName, strLogPath)
                ' On a null or empty status, the TaskSettings model is cloned instead. Both
                ' branches run the same order: rename to the destination, call CloneTaskSettings
                ' with the source name, overwrite the schedule credentials, then Save.
                If String.IsNullOrEmpty(objTaskSettings.GetStatus()) Then
                    Dim objTasksettingsModel As TaskSettings = Nothing
                    objTasksettingsModel = TaskSettings.GetTaskSettings(sourceTaskName, strLogPath)
                    objTasksettingsModel.TaskName = destinationTaskName
                    objTasksettingsModel.CloneTaskSettings(sourceTaskName)
                    objTasksettingsModel.ScheduleSettings.UserName = userName
                    objTasksettingsModel.ScheduleSettings.Password = password
                    objTasksettingsModel.ScheduleSettings.HasPasswordChanged = True
                    ' StartTime is parsed with Convert.ToDateTime using the current culture, then
                    ' re-emitted in the SCHDUELE_TIME_TO_STRING format; a value that cannot be
                    ' parsed throws before Save, so the Catch logs it and nothing is saved from
                    ' this branch.
                    objTasksettingsModel.ScheduleSettings.StartTime = Convert.ToDateTime(objTasksettingsModel.ScheduleSettings.StartTime).ToString(RepositoryAPIs.ScheduleSettings.SCHDUELE_TIME_TO_STRING)
                    objTasksettingsModel.Save()
                Else
                    strLogPath = objTaskSettings.GetStatus()
                    objTaskSettings.TaskName = destinationTaskName
                    objTaskSettings.CloneTaskSettings(sourceTaskName)
                    objTaskSettings.ScheduleSettings.UserName = userName
                    objTaskSettings.ScheduleSettings.Password = password
                    objTaskSettings.ScheduleSettings.HasPasswordChanged = True
                    ' The same start-time round trip as in the other branch; only this branch also
                    ' calls SetSilentSuccess with an empty string before saving.
                    objTaskSettings.ScheduleSettings.StartTime = Convert.ToDateTime(objTaskSettings.ScheduleSettings.StartTime).ToString(RepositoryAPIs.ScheduleSettings.SCHDUELE_TIME_TO_STRING)
                    objTaskSettings.SetSilentSuccess("")
                    objTaskSettings.Save()
                End If

                ' Settings have already been saved at this point, so a source folder that is
                ' missing still ends with copied set to True and no files copied.
                If (Directory.Exists(strActivityLogPathWithTaskName)) Then
                    ' An existing destination folder is reused as is, not cleared first.
                    If Not Directory.Exists(strDestPath) Then
                        Directory.CreateDirectory(strDestPath)
                    End If
                    For Each strFile In Directory.GetFiles(strActivityLogPathWithTaskName)
                        oFileInfo = New FileInfo(strFile)

                        'Don't copy the taskstatusinfo file during task copy operation.
                        If String.Compare(oFileInfo.Extension, RepositoryAPIs.RepositoryUtility.TEXT_FILE_EXTENSION, True, Globalization.CultureInfo.InvariantCulture) <> 0 Then
                            ' FileInfo.Extension includes the leading dot and the comparison
                            ' ignores case, so only files whose extension equals
                            ' TEXT_FILE_EXTENSION exactly are skipped. Copying with overwrite True
                            ' replaces same-named files already in the destination folder.
                            File.Copy(oFileInfo.FullName, (strDestPath + "\" + oFileInfo.Name), True)
                        End If
                        oFileInfo = Nothing
                    Next
                End If
                copied = True
            End If
        Catch ex As Exception
            ' The log entry carries the user name but not the password. An exception thrown after
            ' Save leaves the new task's settings written while the method still returns False.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in CopyTask(string sourceTaskName, string destinationTaskName, string userName, string password) method in the SchedulerAPIs class - Parameters: Source Task Name= {0}, Destination Task Name= {1}, User Name={2},ErrorMessage= {3}", New Object() {sourceTaskName, destinationTaskName, userName, ex.Message})
            Return False
        Finally
            ' Runs after success, after the Return False in the Catch, and when the copy was
            ' skipped; it releases the three XML members of the TaskSettings2 object only when
            ' each is set.
            If (Not objTaskSettings Is Nothing) Then
                If Not objTaskSettings.XMLDocument Is Nothing Then
                    objTaskSettings.XMLDocument.Dispose()
                End If
                If Not objTaskSettings.XMLManager Is Nothing Then
                    objTaskSettings.XMLManager.Dispose()
                End If
                If Not objTaskSettings.xmlnavignavig Is Nothing Then
                    objTaskSettings.xmlnavignavig.Dispose()
                End If
            End If
        End Try
        Return copied

    End Function

    ''' <summary>
    ''' Method to determine whether a schedule task name exists or not.
    ''' </summary>
    ''' <param name="taskName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsScheduleTaskNameExists(ByVal taskName As String) As Boolean Implements Contracts.ITaskOperations.IsScheduleTaskNameExists
        Dim objTaskSettings As App2.TaskSettings2 = Nothing
        Dim strTaskName As String
        Dim xrTaskRow As DataRow = Nothing
        Dim found As Boolean = False
        Dim taskStatus As String
        Dim arrDirectory As String()
        Dim directoryName As String
        Try
            Dim startPath As String = Contracts.AppPaths.TasksDirectoryPath
            If Directory.Exists(startPath) Then
                arrDirectory = Directory.GetDirectories(startPath)
                For Each directoryName In arrDirectory
                    ' The task name is the text after the last backslash, so C:\T\Weekly gives
                    ' Weekly; with no backslash, LastIndexOf gives -1 and the whole string is
                    ' used.
                    strTaskName = directoryName.Substring(directoryName.LastIndexOf("\") + 1)
                    found = False
                    Try
                        ' taskStatus is Nothing for the first folder and holds the previous
                        ' folder's status for later ones when passed here.
                        objTaskSettings = New App2.TaskSettings2(strTaskName, taskStatus)
                        taskStatus = objTaskSettings.GetStatus()
                        '( Update done for 5.2. If the defined schedule task is based on ProjectOfficeServer2007, 
                        'then retrieve the taskname from "ProjectOnline" and "ProjectOfficeServer2007" lookup names. )
                        If String.Compare(objTaskSettings.ProjectOnlineLookup.Name, taskName, True, Globalization.CultureInfo.InvariantCulture) = 0 OrElse String.Compare(objTaskSettings.ProjectOfficeServer2007Lookup.Name, taskName, True, Globalization.CultureInfo.InvariantCulture) = 0 Then
                            ' The argument matches when it equals, ignoring case, either the
                            ' ProjectOnlineLookup or the ProjectOfficeServer2007Lookup name, not
                            ' the folder name; the status read above does not change the outcome.
                            found = True
                            ' Leaving the loop from inside the Try still runs the Finally, so the
                            ' matched folder's settings are disposed before returning.
                            Exit For
                        End If
                    Catch ex As Exception
                        ' A folder whose settings fail to load is logged and skipped, so one bad
                        ' task does not stop the search.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in IsScheduleTaskNameExists(string taskName) method in the SchedulerAPIs class - Parameters: Source Task Name= {0}, ErrorMessage= {1}", New Object() {taskName, ex.Message})
                    Finally
                        If Not objTaskSettings Is Nothing Then
                            If Not objTaskSettings.XMLDocument Is Nothing Then
                                objTaskSettings.XMLDocument.Dispose()
                            End If
                            If Not objTaskSettings.XMLManager Is Nothing Then
                                objTaskSettings.XMLManager.Dispose()
                            End If
                            If Not objTaskSettings.xmlnavignavig Is Nothing Then
                                objTaskSettings.xmlnavignavig.Dispose()
                            End If
                            ' Resetting to Nothing keeps the next folder's Finally from disposing
                            ' this object a second time if the next constructor throws before
                            ' assignment.
                            objTaskSettings = Nothing
                        End If
                    End Try
                Next
            End If

        Catch ex As Exception
            ' Reached mainly when listing the directories fails; found keeps its last value, which
            ' is False unless a match was already recorded.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in IsScheduleTaskNameExists(string taskName) method in the SchedulerAPIs class - Parameters: Source Task Name= {0}, ErrorMessage= {1}", New Object() {taskName, ex.Message})

        End Try

        ' A missing tasks directory or no matching lookup name gives False.
        Return found 'result

    End Function

    ''' <summary>
    ''' Verify all schedule tasks and check wheather the same template name is available.
    ''' </summary>
    ''' <param name="templateName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasTaskWithTemplate(ByVal templateName As String) As Boolean Implements Contracts.ITaskOperations.HasTaskWithTemplate

        Dim objTaskSettings As App2.TaskSettings2 = Nothing, strTaskName As String, xrTaskRow As DataRow = Nothing, arrDirectory As String(), directoryName As String, taskStatus As String = String.Empty, flag As Boolean = False
        Dim taskSettingsModel As TaskSettings = Nothing
        strTaskName = String.Empty
        flag = False
        Try
            Dim startPath As String = Contracts.AppPaths.TasksDirectoryPath
            If Directory.Exists(startPath) Then
                arrDirectory = Directory.GetDirectories(startPath)
                For Each directoryName In arrDirectory
                    strTaskName = directoryName.Substring(directoryName.LastIndexOf("\") + 1)
                    taskStatus = String.Empty
                    ' flag is reset for each folder and only set just before Exit For, so it ends
                    ' True only when some folder matched.
                    flag = False
                    Try

                        ' taskStatus is reset to empty above, so this constructor always receives
                        ' an empty status string.
                        objTaskSettings = New App2.TaskSettings2(strTaskName, taskStatus)
                        taskStatus = objTaskSettings.GetStatus()
                        ' With an empty status, only the TaskSettings model's Lookup.TemplateName
                        ' is compared, and the folder is finished either way. The TaskSettings2
                        ' comparison below therefore runs only for tasks with a non-empty status.
                        If String.IsNullOrEmpty(taskStatus) Then
                            taskSettingsModel = New TaskSettings()
                            taskSettingsModel = TaskSettings.GetTaskSettings(strTaskName, taskStatus)
                            taskStatus = taskSettingsModel.GetStatus()
                            If String.Compare(taskSettingsModel.Lookup.TemplateName, templateName, True, Globalization.CultureInfo.InvariantCulture) = 0 Then
                                flag = True
                                Exit For
                            Else
                                Continue For
                            End If
                        End If

                        ' Case-insensitive invariant comparison, so a template named "Weekly"
                        ' matches an argument of "WEEKLY".
                        If String.Compare(objTaskSettings.Lookup.TemplateName, templateName, True, Globalization.CultureInfo.InvariantCulture) = 0 Then
                            flag = True
                            Exit For
                        End If
                    Catch ex As Exception
                        ' A failure for one folder is logged and the loop moves on with flag still
                        ' False for that folder.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in GetTemplateNameExistsForSchedule(string templateName) method in the SchedulerAPIs class - Parameters: Template Name= {0}, ErrorMessage= {1}", New Object() {templateName, ex.Message})
                    Finally
                        If Not objTaskSettings Is Nothing Then
                            If Not objTaskSettings.XMLDocument Is Nothing Then
                                objTaskSettings.XMLDocument.Dispose()
                            End If
                            If Not objTaskSettings.XMLManager Is Nothing Then
                                objTaskSettings.XMLManager.Dispose()
                            End If
                            If Not objTaskSettings.xmlnavignavig Is Nothing Then
                                objTaskSettings.xmlnavignavig.Dispose()
                            End If
                            ' Cleared so that a constructor failure on the next folder does not
                            ' dispose this object again.
                            objTaskSettings = Nothing
                        End If
                    End Try

                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in IsScheduleTaskNameExists(string taskName) method in the SchedulerAPIs class - Parameters: Source Task Name= {0}, ErrorMessage= {1}", New Object() {templateName, ex.Message})

        End Try

        ' True only when some folder's template name matched; the search stops at the first match.
        Return flag 'result
    End Function

    ''' <summary>
    ''' Gets the status of every schedule task.
    ''' </summary>
    ''' <returns>the dictionary object( key represents task name and value represents task status).</returns>
    ''' <remarks></remarks>
    Public Function GetTaskStatuses() As Dictionary(Of String, String) Implements Contracts.ITaskOperations.GetTaskStatuses
        ' Keys are task folder names and values are the status strings read from each task's
        ' settings.
        Dim stret As New Dictionary(Of String, String)
        Dim objTaskSettings As App2.TaskSettings2 = Nothing, strTaskName As String, xrTaskRow As DataRow = Nothing, taskStatus As String, flag As Boolean = False
        Dim arrDirectory As String() = Nothing
        Dim directoryName As String
        flag = False

        Try
            Dim startPath As String = Contracts.AppPaths.TasksDirectoryPath
            If Directory.Exists(startPath) Then
                arrDirectory = Directory.GetDirectories(startPath)
                For Each directoryName In arrDirectory
                    strTaskName = directoryName.Substring(directoryName.LastIndexOf("\") + 1)
                    flag = False
                    Try
                        ' taskStatus carries the previous folder's status into this constructor,
                        ' and is Nothing on the first folder.
                        objTaskSettings = New App2.TaskSettings2(strTaskName, taskStatus)
                        taskStatus = objTaskSettings.GetStatus()
                        ' Only statuses equal, ignoring case, to Enabled, Disabled, TaskRunning or
                        ' Remove are kept; any other status, including empty, leaves the task out
                        ' of the result. Or evaluates all four comparisons, which has no effect on
                        ' the result here.
                        If String.Equals(taskStatus, RepositoryAPIs.JobStatus.Enabled, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(taskStatus, RepositoryAPIs.JobStatus.Disabled, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(taskStatus, RepositoryAPIs.JobStatus.TaskRunning, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(taskStatus, RepositoryAPIs.JobStatus.Remove, StringComparison.InvariantCultureIgnoreCase) Then

                            ' Folder names from one directory listing are distinct, so Add does
                            ' not meet a duplicate key within a single call.
                            stret.Add(strTaskName, taskStatus)
                        End If

                    Catch ex As Exception
                        ' A task whose settings fail to load is logged and left out while the
                        ' remaining folders are still read.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in GetTemplateNamesAndTaskNames() method in the SchedulerAPIs class - Error Message= {0}", ex.Message)
                    Finally
                        If Not objTaskSettings Is Nothing Then
                            If Not objTaskSettings.XMLDocument Is Nothing Then
                                objTaskSettings.XMLDocument.Dispose()
                            End If
                            If Not objTaskSettings.XMLManager Is Nothing Then
                                objTaskSettings.XMLManager.Dispose()
                            End If
                            If Not objTaskSettings.xmlnavignavig Is Nothing Then
                                objTaskSettings.xmlnavignavig.Dispose()
                            End If
                            objTaskSettings = Nothing
                        End If

                    End Try
                Next
            End If
        Catch ex As Exception
            ' An exception here can stop the scan partway through, and the entries added so far
            ' are still returned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in GetTemplateNamesAndTaskNames() method in the SchedulerAPIs class - Error Message= {0}", ex.Message)
        End Try


        ' Empty when the tasks directory is missing or no task has one of the four statuses.
        Return stret
    End Function

#End Region

#Region "latest methods"

    ''' <summary>
    ''' Verify all schedule tasks and check whether the same Template name & Task name is available.
    ''' </summary>
    ''' <param name="taskOrTemplateName">The template name to be verified</param>
    ''' <param name="option">1-ProjectServer 2-ProjectOnline 3-ProjectOfficeServer2007</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasTaskMatching(ByVal taskOrTemplateName As String, ByVal [option] As Integer) As Boolean Implements Contracts.ITaskOperations.HasTaskMatching
        Dim objTaskSettings As App2.TaskSettings2 = Nothing, strTaskName As String, xrTaskRow As DataRow = Nothing, arrDirectory As String(), directoryName As String, taskStatus As String = String.Empty, flag As Boolean = False
        Dim taskSettingsModel As TaskSettings = Nothing
        strTaskName = String.Empty
        flag = False
        Try
            Dim startPath As String = Contracts.AppPaths.TasksDirectoryPath
            If Directory.Exists(startPath) Then
                arrDirectory = Directory.GetDirectories(startPath)
                For Each directoryName In arrDirectory
                    strTaskName = directoryName.Substring(directoryName.LastIndexOf("\") + 1)
                    taskStatus = String.Empty
                    flag = False
                    Try
                        ' taskStatus was reset to empty just above, so every folder is loaded with
                        ' an empty status argument.
                        objTaskSettings = New App2.TaskSettings2(strTaskName, taskStatus)
                        taskStatus = objTaskSettings.GetStatus()
                        ' Tasks with an empty status are matched on the model's
                        ' Lookup.TemplateName whatever option is passed, and are then finished
                        ' with by Continue For.
                        If String.IsNullOrEmpty(taskStatus) Then
                            taskSettingsModel = New TaskSettings()
                            taskSettingsModel = TaskSettings.GetTaskSettings(strTaskName, taskStatus)
                            taskStatus = taskSettingsModel.GetStatus()
                            If String.Compare(taskSettingsModel.Lookup.TemplateName, taskOrTemplateName, True, Globalization.CultureInfo.InvariantCulture) = 0 Then
                                flag = True
                                Exit For
                            Else
                                Continue For
                            End If
                        End If

                        ' option selects which TemplateNames property of TaskSettings2 is
                        ' compared: 1 is ProjectServer, 2 is ProjectOnline and 3 is
                        ' ProjectOfficeServer2007. For example, option 2 with the name "Plan"
                        ' matches a task whose TemplateNames.ProjectOnline is "plan". Any other
                        ' option compares nothing, so only empty-status tasks can match.
                        If [option] = 1 Then
                            If String.Compare(objTaskSettings.TemplateNames.ProjectServer, taskOrTemplateName, True, Globalization.CultureInfo.InvariantCulture) = 0 Then
                                flag = True
                                Exit For
                            Else
                                ' Continue For ends this folder's check; the Finally still runs
                                ' and disposes the settings before the next folder.
                                Continue For
                            End If
                        ElseIf [option] = 2 Then
                            If String.Compare(objTaskSettings.TemplateNames.ProjectOnline, taskOrTemplateName, True, Globalization.CultureInfo.InvariantCulture) = 0 Then
                                flag = True
                                Exit For
                            Else
                                Continue For
                            End If
                        ElseIf [option] = 3 Then
                            If String.Compare(objTaskSettings.TemplateNames.ProjectOfficeServer2007, taskOrTemplateName, True, Globalization.CultureInfo.InvariantCulture) = 0 Then
                                flag = True
                                Exit For
                            Else
                                Continue For
                            End If
                        End If
                    Catch ex As Exception
                        ' A failure on one folder is logged and skipped, leaving flag False for
                        ' it.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in GetTemplateNameExistsForSchedule(string templateName) method in the SchedulerAPIs class - Parameters: Template Name= {0}, ErrorMessage= {1}", New Object() {taskOrTemplateName, ex.Message})
                    Finally
                        If Not objTaskSettings Is Nothing Then
                            If Not objTaskSettings.XMLDocument Is Nothing Then
                                objTaskSettings.XMLDocument.Dispose()
                            End If
                            If Not objTaskSettings.XMLManager Is Nothing Then
                                objTaskSettings.XMLManager.Dispose()
                            End If
                            If Not objTaskSettings.xmlnavignavig Is Nothing Then
                                objTaskSettings.xmlnavignavig.Dispose()
                            End If
                            ' Cleared so that a constructor failure on the next folder cannot
                            ' dispose this object twice.
                            objTaskSettings = Nothing
                        End If
                    End Try

                Next
            End If
        Catch ex As Exception
            ' Covers failures outside the per-folder Try, such as listing the directories; flag
            ' then keeps its last value.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(LOG_CONTEXT_NAME, "Error occurred in IsScheduleTaskNameExists(string taskName) method in the SchedulerAPIs class - Parameters: Source Task Name= {0}, ErrorMessage= {1}", New Object() {taskOrTemplateName, ex.Message})
        End Try

        ' True only when the loop left through a match; a missing tasks directory gives False.
        Return flag 'result
    End Function

#End Region

#End Region
End Class
End Namespace
