' Copies saved tasks and answers questions about which tasks use which templates, working over one
' folder per task under CredentialHelper.GetRootPath(). CopyTask loads the source task's settings,
' renames them to the destination, sets new schedule credentials and saves, then copies selected
' files from the source folder into the destination folder. The three query methods each walk
' every subdirectory of the root, take the last path segment as the task name, load its
' TaskSettings and compare template names case-insensitively. A failure on one task is logged and
' the scan moves on, and each loaded settings object has its source and destination connections
' disposed before the next task is loaded. No method throws to its caller: errors are logged and
' the method returns False, or whatever it has gathered so far.
Imports System.IO
Imports System.Globalization
Imports Pelvera.XPlica.Exporting.Model
Imports External = Pelvera.XPlica.Exporting
Imports System.Data
Imports Contracts
Imports Logging
Imports ExportTemplateWizard


Namespace ActivityLogReports
    ''' <summary>
    ''' Query and copy operations over the per-task folders and their saved TaskSettings.
    ''' </summary>
    Public Class TaskOperations
        Inherits TaskOperationsBase

        ''' <summary>
        ''' This method is used to copy a task to different destination.
        ''' </summary>
        ''' <param name="sourceTaskName">source task name</param>
        ''' <param name="destinationTaskName">destination task name</param>
        ''' <param name="userName">UserName for Schedule Settings</param>
        ''' <param name="password">Password for Schedule Settings</param>
        ''' <returns>returns</returns>
        ''' <remarks></remarks>
        Public Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean
            Dim helper As CredentialHelper = Nothing
            Dim taskSettings As External.Model.TaskSettings = Nothing
            Dim mainTask As DataRow
            Dim mainTasks As DataTable = Nothing
            Dim isCopied As Boolean = False
            mainTask = Nothing

            Try

                ' An unknown source task skips all work, so the method returns False without
                ' writing a log entry.
                If CredentialHelper.TaskExists(sourceTaskName) = True Then

                    Dim xmlFilePath As String = ReportStrings.XmlFilePath()
                    Dim sourceTaskFolder As String = String.Concat(CredentialHelper.GetRootPath(), ReportStrings.FolderSeparator(), sourceTaskName)
                    Dim destinationTaskFolder As String = String.Concat(CredentialHelper.GetRootPath(), ReportStrings.FolderSeparator(), destinationTaskName)
                    ' The settings are loaded under the source name and then renamed, so the Save
                    ' below writes them as the destination task while recording which task they
                    ' came from.
                    taskSettings = External.Model.TaskSettings.Load(sourceTaskName, xmlFilePath)
                    taskSettings.SetTaskName(destinationTaskName)
                    taskSettings.SetSourceTaskName(sourceTaskName)
                    ' The caller's schedule credentials replace the source task's ones, and the
                    ' password is flagged as changed alongside them.
                    taskSettings.ScheduleSettings.UserName = userName
                    taskSettings.ScheduleSettings.Password = password
                    taskSettings.ScheduleSettings.HasPasswordChanged = True
                    ' StartTime is parsed with Convert.ToDateTime under the current culture and
                    ' rewritten in the StartTime format; text that cannot be parsed throws, which
                    ' is caught below and yields False.
                    taskSettings.ScheduleSettings.StartTime = Convert.ToDateTime(taskSettings.ScheduleSettings.StartTime).ToString(ReportStrings.StartTimeFormat())
                    ' Saving happens before any file is copied, so a failure while copying leaves
                    ' the destination settings saved even though the method returns False.
                    taskSettings.Save()

                    ' A missing source folder is not an error: the settings are already saved and
                    ' the method still returns True.
                    If Directory.Exists(sourceTaskFolder) Then
                        If Not Directory.Exists(destinationTaskFolder) Then
                            Directory.CreateDirectory(destinationTaskFolder)
                        End If
                        ' Only files directly in the source folder are copied; subfolders are not
                        ' walked.
                        For Each srcFilePath As String In Directory.GetFiles(sourceTaskFolder)
                            Dim srcFileInfo As New FileInfo(srcFilePath)
                            ' FileInfo.Extension includes the leading dot and is compared
                            ' case-insensitively; every non-XML file is copied, overwriting any
                            ' file of the same name in the destination.
                            If String.Compare(srcFileInfo.Extension, ReportStrings.XmlExtension(), True, CultureInfo.InvariantCulture) <> 0 Then
                                File.Copy(srcFileInfo.FullName, String.Concat(destinationTaskFolder, ReportStrings.FolderSeparator(), srcFileInfo.Name), True)
                            Else
                                ' Among XML files only the activity log file is copied; every
                                ' other XML file in the source folder is left behind.
                                If String.Compare(srcFileInfo.Name, ReportStrings.ActivityLogFileName(), True, CultureInfo.InvariantCulture) = 0 Then
                                    File.Copy(srcFileInfo.FullName, String.Concat(destinationTaskFolder, ReportStrings.FolderSeparator(), srcFileInfo.Name), True)
                                End If
                            End If
                            srcFileInfo = Nothing
                        Next
                    End If
                    isCopied = True

                End If

            Catch ex As Exception

                ' Any failure is logged with both task names and the user name, and isCopied stays
                ' False.
                LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.CopyTaskCategory(), sourceTaskName, destinationTaskName, userName, ex.Message)

            Finally
                If mainTasks IsNot Nothing Then
                    mainTasks.Dispose()
                    mainTasks = Nothing
                End If
                If helper IsNot Nothing Then
                    helper.GetConnection().Dispose()
                    helper = Nothing
                End If
            End Try

            Return isCopied
        End Function


        ''' <summary>
        ''' This function is used to check if the template is used by a task as its reference template.
        ''' </summary>
        ''' <param name="name" >Template Name</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function HasReferenceTemplate(ByVal name As String) As Boolean
            Dim taskExists As Boolean
            Dim taskSettings As External.Model.TaskSettings = Nothing
            Dim taskName As String
            Dim mainTask As DataRow = Nothing
            taskExists = False
            Dim templateName As String = Nothing
            Try

                ' With no root folder there are no tasks to check and the result is False.
                If (IO.Directory.Exists(CredentialHelper.GetRootPath())) Then
                    Dim taskDirectories As String() = IO.Directory.GetDirectories(CredentialHelper.GetRootPath())
                    For Each taskDirPath As String In taskDirectories
                        ' The task name is the text after the last folder separator; if no
                        ' separator is found, LastIndexOf gives -1 and the whole path becomes the
                        ' name.
                        taskName = taskDirPath.Substring(taskDirPath.LastIndexOf(ReportStrings.FolderSeparator()) + 1)
                        ' Reset for each task so that only a match found in this iteration can
                        ' survive the loop.
                        taskExists = False
                        Try
                            taskSettings = External.Model.TaskSettings.Load(taskName, templateName)

                            templateName = taskSettings.GetTemplateName()

                            ' Exit For inside this Try still runs the Finally below, so the
                            ' matching task's connections are disposed before the loop ends.
                            If (String.Compare(taskSettings.ItemOptions.ReferenceTemplateName, name, True, CultureInfo.InvariantCulture) = 0) Then
                                taskExists = True
                                Exit For
                            End If
                        Catch ex As Exception
                            LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.IsTemplateMappedCategory(), name, ex.Message)
                        Finally
                            If Not (taskSettings Is Nothing) Then
                                If Not (taskSettings.GetDestinationConnection() Is Nothing) Then
                                    taskSettings.GetDestinationConnection().Dispose()
                                End If
                                If Not (taskSettings.GetSourceConnection() Is Nothing) Then
                                    taskSettings.GetSourceConnection().Dispose()
                                End If
                                If Not (taskSettings.GetDestinationConnection() Is Nothing) Then
                                    taskSettings.GetDestinationConnection().Dispose()
                                End If
                                taskSettings = Nothing
                            End If
                        End Try
                    Next
                End If

            Catch ex As Exception
                ' Reached when the root folder cannot be listed; the logged failure leaves the
                ' result False.
                LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.IsTemplateMappedRootCategory(), name, ex.Message)
            End Try
            Return taskExists
        End Function

        ''' <summary>
        ''' Returns task name mapped to template name for every task whose template is either of the
        ''' two import templates; tasks that fail to load are logged and left out.
        ''' </summary>
        Public Function GetTasksByStatus() As Dictionary(Of String, String)

            Dim usersTasks As Dictionary(Of String, String)
            Dim taskExists As Boolean
            Dim taskSettings As External.Model.TaskSettings = Nothing
            Dim taskName As String
            Dim mainTask As DataRow = Nothing
            taskExists = False
            usersTasks = New Dictionary(Of String, String)
            Dim templateName As String = Nothing
            Try

                If (IO.Directory.Exists(CredentialHelper.GetRootPath())) Then
                    Dim taskDirectories As String() = IO.Directory.GetDirectories(CredentialHelper.GetRootPath())
                    For Each taskDirPath As String In taskDirectories
                        taskName = taskDirPath.Substring(taskDirPath.LastIndexOf(ReportStrings.FolderSeparator()) + 1)
                        taskExists = False
                        Try
                            taskSettings = External.Model.TaskSettings.Load(taskName, templateName)

                            templateName = taskSettings.GetTemplateName()

                            ' Both names are compared ignoring case under the invariant culture,
                            ' so a template saved as, for example, "IMPORT" still matches
                            ' "Import".
                            If String.Equals(templateName, ReportStrings.TaskNameImport(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(templateName, ReportStrings.TaskNameUserSecurityGroupsImport(), StringComparison.InvariantCultureIgnoreCase) Then

                                ' Keys are directory names taken from one folder listing, so each
                                ' task name reaches Add once.
                                usersTasks.Add(taskName, templateName)

                            End If

                        Catch ex As Exception
                            ' When present, the inner exception's message is logged before the
                            ' outer one, giving two entries for a single failing task.
                            If ex.InnerException IsNot Nothing Then
                                LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.TaskMappedWithColumnMappingTemplateCategory(), ex.InnerException.Message.ToString())
                            End If
                            LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.TaskMappedWithColumnMappingTemplateCategory(), ex.Message)
                        Finally
                            ' Connections are released whether or not the task matched or failed,
                            ' so only one task's connections are open at a time.
                            If Not (taskSettings Is Nothing) Then
                                If Not (taskSettings.GetSourceConnection() Is Nothing) Then
                                    taskSettings.GetSourceConnection().Dispose()
                                End If
                                If Not (taskSettings.GetDestinationConnection() Is Nothing) Then
                                    taskSettings.GetDestinationConnection().Dispose()
                                End If
                                taskSettings = Nothing
                            End If
                        End Try
                    Next
                End If

            Catch ex As Exception
                ' A root-level failure still returns the dictionary with any tasks added before
                ' it, not an empty one.
                If ex.InnerException IsNot Nothing Then
                    LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.TaskMappedWithColumnMappingTemplateCategory(), ex.InnerException.Message.ToString())
                End If
                LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.TaskMappedWithColumnMappingTemplateRootCategory(), ex.Message)
            End Try

            Return usersTasks
        End Function

        ''' <summary>
        ''' templateOption picks which template reference on the task is compared: 0 column mapping,
        ''' 1 domain, 2 user, 3 list creation, 4 column creation, 6 reference template, 7 permission
        ''' mapping; any other value, such as 5, matches nothing, so every task is scanned and False
        ''' is returned.
        ''' </summary>
        Public Function HasTemplateOfKind(ByVal templateBasicOptionsName As String, ByVal templateOption As Int32) As Boolean
            Dim taskExists As Boolean
            Dim taskSettings As External.Model.TaskSettings = Nothing
            Dim taskName As String
            Dim mainTask As DataRow = Nothing

            taskName = String.Empty
            Dim templateName As String = String.Empty
            taskExists = False

            Try

                If (IO.Directory.Exists(CredentialHelper.GetRootPath())) Then
                    Dim taskDirectories As String() = IO.Directory.GetDirectories(CredentialHelper.GetRootPath())
                    For Each taskDirPath As String In taskDirectories
                        taskName = taskDirPath.Substring(taskDirPath.LastIndexOf(ReportStrings.FolderSeparator()) + 1)
                        ' Cleared for each task so the emptiness check below reflects only this
                        ' task's settings.
                        templateName = String.Empty
                        taskExists = False
                        Try
                            taskSettings = External.Model.TaskSettings.Load(taskName, templateName)

                            templateName = taskSettings.GetTemplateName()
                            ' Tasks with no template name are skipped entirely, whatever their
                            ' lookup values hold.
                            If ((Not String.IsNullOrEmpty(templateName))) Then
                                If templateOption = 1 Then
                                    ' For example, option 2 with "Users" matches a task whose
                                    ' Lookup.UserTemplateName is "users", because comparison
                                    ' ignores case under the invariant culture.
                                    If (String.Compare(taskSettings.Lookup.DomainTemplateName, templateBasicOptionsName, True, CultureInfo.InvariantCulture) = 0) Then
                                        taskExists = True
                                        Exit For
                                    End If
                                ElseIf templateOption = 2 Then
                                    If (String.Compare(taskSettings.Lookup.UserTemplateName, templateBasicOptionsName, True, CultureInfo.InvariantCulture) = 0) Then
                                        taskExists = True
                                        Exit For
                                    End If
                                ElseIf templateOption = 0 Then
                                    If (String.Compare(taskSettings.Lookup.ColumnMappingTemplate, templateBasicOptionsName, True, CultureInfo.InvariantCulture) = 0) Then
                                        taskExists = True
                                        Exit For
                                    End If
                                ElseIf templateOption = 6 Then
                                    ' Unlike the other options, option 6 reads ItemOptions rather
                                    ' than Lookup, giving the same check as HasReferenceTemplate
                                    ' but only for tasks that have a template name.
                                    If (String.Compare(taskSettings.ItemOptions.ReferenceTemplateName, templateBasicOptionsName, True, CultureInfo.InvariantCulture) = 0) Then
                                        taskExists = True
                                        Exit For
                                    End If
                                ElseIf templateOption = 4 Then
                                    If (String.Compare(taskSettings.Lookup.ColumnCreationOptionTemplateName, templateBasicOptionsName, True, CultureInfo.InvariantCulture) = 0) Then
                                        taskExists = True
                                        Exit For
                                    End If
                                ElseIf templateOption = 3 Then
                                    If (String.Compare(taskSettings.Lookup.ListCreationOptionTemplateName, templateBasicOptionsName, True, CultureInfo.InvariantCulture) = 0) Then
                                        taskExists = True
                                        Exit For
                                    End If
                                ElseIf templateOption = 7 Then
                                    If (String.Compare(taskSettings.Lookup.PermissionMappingTemplate, templateBasicOptionsName, True, CultureInfo.InvariantCulture) = 0) Then
                                        taskExists = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' Load and comparison failures for one task are logged under the
                            ' searched name, and the scan carries on with the next folder.
                            LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.IsTemplateMappedOrNotCategory(), templateBasicOptionsName, ex.Message)
                        Finally
                            If Not (taskSettings Is Nothing) Then
                                If Not (taskSettings.GetSourceConnection() Is Nothing) Then
                                    taskSettings.GetSourceConnection().Dispose()
                                End If
                                If Not (taskSettings.GetDestinationConnection() Is Nothing) Then
                                    taskSettings.GetDestinationConnection().Dispose()
                                End If
                                taskSettings = Nothing
                            End If
                        End Try
                    Next
                End If

            Catch ex As Exception
                ' Uses the same log category as the per-task failures, so root-level and per-task
                ' errors from this method are logged under one category.
                LogService.GetLogger().WriteToLog(ReportStrings.LogName(), ReportStrings.IsTemplateMappedOrNotCategory(), templateBasicOptionsName, ex.Message)
            End Try
            Return taskExists
        End Function
    End Class
End Namespace
