' Copies, inspects and lists tasks, each stored as a subfolder of
' CredentialLookup.ManagementFolderLocation and opened through a ContentSource. Whether
' ContentSource.GetItemUrl is empty decides where a task's settings live: in a TaskSettings record
' or in the ContentSource itself. CopyTask reads the settings, renames them, stores new
' credentials, rewrites the start time and saves, then copies the folder's files. The other four
' methods walk every task folder, open a ContentSource for each, and compare one field with the
' argument; three stop at the first match and GetTaskStatuses collects all matches. Every
' ContentSource has its three contexts disposed in a Finally block, and exceptions are logged
' rather than raised, so callers only get False or a partial result.
Imports System.IO
Imports System.Globalization

Imports Pelvera.Windows.Application.Logging

Imports Pelvera.DocKIT.AllList.Updating.Model

Imports AppEnvironmentHost
Imports ImportModel
Imports TaskWizard

Namespace ActivityExport
''' <summary>
''' This class acts as a public proxy for accessing internal functions related to tasks
''' </summary>
''' <remarks></remarks>
Public Class TaskManager
    Inherits AppEnvironmentHost.TaskManagerBase

    ''' <summary>
    ''' Used to copy the task, if the user uses 1 click copy option
    ''' </summary>
    ''' <param name="sourceTaskName"></param>
    ''' <param name="destinationTaskName"></param>
    ''' <param name="userName"></param>
    ''' <param name="password"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean

        ' The result is True only when the source task exists and saving and copying finish
        ' without an exception.
        Dim isCopied As Boolean = False
        Dim destinationPath As String = ""
        Dim sourcePath As String = ""
        Dim siteLocation As String = ""
        Dim taskSetObj As TaskSettings = Nothing
        Dim taskSource As ContentSource = Nothing

        Try

            ' When the source task does not exist nothing is saved or copied, nothing is logged,
            ' and False is returned.
            If CredentialLookup.TaskExists(sourceTaskName) Then

                siteLocation = ""
                ' Both folders are built by joining the management folder and a task name with
                ' UiText.PathSeparator, so the copied files land under the new task name next to
                ' the original.
                sourcePath = CredentialLookup.ManagementFolderLocation & UiText.PathSeparator & sourceTaskName
                destinationPath = CredentialLookup.ManagementFolderLocation & UiText.PathSeparator & destinationTaskName

                ' The ContentSource is opened with an empty site location, and its GetItemUrl then
                ' chooses between the two branches below.
                taskSource = New ContentSource(sourceTaskName, siteLocation)

                '---------- u can not delete the existing task before copy   ----------------
                '---------- if deleted, loosing of date while generating the reports ----------

                '-----------------------Start---------------------------------------------------

                If (String.IsNullOrEmpty(taskSource.GetItemUrl)) Then

                    ' Empty item URL branch: the settings come from TaskSettings.Get. The loaded
                    ' object gets the new name and keeps the source name as its old name before it
                    ' is saved.
                    taskSetObj = TaskSettings.Get(sourceTaskName, siteLocation)

                    taskSetObj.SetName(destinationTaskName)
                    taskSetObj.SetOldName(sourceTaskName)

                    taskSetObj.ScheduleSettings.UserName = userName
                    taskSetObj.ScheduleSettings.Password = password
                    ' The flag is set whenever a task is copied, even when the supplied password
                    ' equals the stored one.
                    taskSetObj.ScheduleSettings.HasPasswordChanged = True

                    ' The start time is parsed with Convert.ToDateTime under the current culture
                    ' and written back in UiText.DateTimeFormat. A value that cannot be parsed
                    ' throws here, before Save, so the copy is abandoned and False is returned.
                    taskSetObj.ScheduleSettings.StartTime = Convert.ToDateTime(taskSetObj.ScheduleSettings.StartTime).ToString(UiText.DateTimeFormat)

                    taskSetObj.Save()

                Else
                    siteLocation = taskSource.GetItemUrl
                    ' Non-empty item URL branch: the same rename, credential and start-time steps
                    ' are applied to taskSource.Configurations and saved through the
                    ' ContentSource.
                    taskSource.SetName(destinationTaskName)
                    taskSource.SetOldName(sourceTaskName)

                    taskSource.Configurations.UserName = userName
                    taskSource.Configurations.Password = password
                    taskSource.Configurations.HasPasswordChanged = True

                    taskSource.Configurations.StartTime = Convert.ToDateTime(taskSource.Configurations.StartTime).ToString(UiText.DateTimeFormat)

                    taskSource.Save()

                End If

                '-----------------------End---------------------------------------------------

                If System.IO.Directory.Exists(sourcePath) Then

                    ' An existing destination folder is reused rather than recreated, so files
                    ' already in it stay there unless a copied file of the same name replaces
                    ' them.
                    If Not System.IO.Directory.Exists(destinationPath) Then
                        System.IO.Directory.CreateDirectory(destinationPath)
                    End If

                    Dim files As String = ""
                    ' GetFiles returns only the top level of the source folder, so subfolders and
                    ' their contents are not copied.
                    Dim filePaths() As String = System.IO.Directory.GetFiles(sourcePath)
                    ' Copy the files and overwrite destination files if they already exist.
                    For Each files In filePaths
                        Dim fi As FileInfo
                        fi = New FileInfo(files)
                        ' A file is skipped when its extension equals UiText.TmpExtension,
                        ' compared ignoring case under the invariant culture.
                        If String.Compare(fi.Extension, UiText.TmpExtension, True, CultureInfo.InvariantCulture) <> 0 Then
                            System.IO.File.Copy(fi.FullName, destinationPath & UiText.PathSeparator & fi.Name, True)
                        End If
                        fi = Nothing
                    Next files

                End If
                ' This is reached even when the source folder does not exist, so saving the
                ' settings alone is enough for True.
                isCopied = True

            End If

        Catch ex As Exception
            ' The password is not passed to the log. Settings saved before a later file-copy
            ' failure stay saved, although False is returned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.CopyTaskMethod, sourceTaskName, destinationTaskName, userName, ex.Message)
        Finally
            ' taskSource is Nothing here only when the task did not exist or its constructor
            ' threw. Otherwise its contexts are released whether or not the copy succeeded.
            If Not taskSource Is Nothing Then
                If Not taskSource.SourceContext Is Nothing Then
                    taskSource.SourceContext.Dispose()
                End If
                If Not taskSource.DestinationContext Is Nothing Then
                    taskSource.DestinationContext.Dispose()
                End If
                If Not taskSource.MetadataContext Is Nothing Then
                    taskSource.MetadataContext.Dispose()
                End If
            End If
        End Try

        Return isCopied

    End Function

    ''' <summary>
    ''' Used to check whether the template is already used or not.
    ''' </summary>
    ''' <param name="templateName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsTemplateUsed(ByVal templateName As String) As Boolean

        Dim taskSource As ContentSource = Nothing
        Dim taskName As String
        Dim dtTasksettings As DataRow = Nothing
        Dim isTemplateFound As Boolean = False
        Dim siteLocation As String = Nothing


        Try

            ' A missing management folder gives False without any log entry.
            If System.IO.Directory.Exists(CredentialLookup.ManagementFolderLocation) Then
                For Each folder As String In System.IO.Directory.GetDirectories(CredentialLookup.ManagementFolderLocation)
                    ' The task name is the text after the last UiText.PathSeparator in the folder
                    ' path. If the separator does not occur, LastIndexOf gives -1, so the whole
                    ' path is used as the name.
                    taskName = folder.Substring(folder.LastIndexOf(UiText.PathSeparator) + 1)

                    ' Because a match leaves the loop at once, the flag is only ever True for the
                    ' folder that matched.
                    isTemplateFound = False
                    Try
                        ' siteLocation is reset to Nothing for every folder.
                        siteLocation = Nothing
                        taskSource = New ContentSource(taskName, siteLocation)
                        siteLocation = taskSource.GetItemUrl
                        ' Either the source lookup or the destination lookup may hold the
                        ' template, compared ignoring case. Exit For still runs the Finally block
                        ' below before the loop is left.
                        If String.Compare(taskSource.Lookup.TemplateName, templateName, True, CultureInfo.InvariantCulture) = 0 OrElse String.Compare(taskSource.DestinationLookup.TemplateName, templateName, True, CultureInfo.InvariantCulture) = 0 Then
                            isTemplateFound = True
                            Exit For
                        End If
                    Catch ex1 As Exception
                        ' A task that cannot be opened or read is logged and skipped, and the scan
                        ' goes on with the next folder.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.IsTemplateUsedMethod, templateName, ex1.Message)
                    Finally
                        If Not taskSource Is Nothing Then
                            If Not taskSource.SourceContext Is Nothing Then
                                taskSource.SourceContext.Dispose()
                            End If
                            If Not taskSource.DestinationContext Is Nothing Then
                                taskSource.DestinationContext.Dispose()
                            End If
                            If Not taskSource.MetadataContext Is Nothing Then
                                taskSource.MetadataContext.Dispose()
                            End If
                            ' Clearing the reference stops a failure in the next folder's
                            ' constructor from making this Finally dispose the previous task's
                            ' contexts a second time.
                            taskSource = Nothing
                        End If
                    End Try
                Next
            End If

        Catch ex As Exception
            ' This catches failures outside the per-folder handling, such as listing the
            ' directories. The flag then keeps the False it holds, because a match would already
            ' have left the loop.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.IsTemplateUsedMethod, templateName, ex.Message)
        End Try

        Return isTemplateFound

    End Function

    ''' <summary>
    ''' Used to check whether the template is already used in source or not.
    ''' </summary>
    ''' <param name="sourceName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindTaskByTemplate(ByVal sourceName As String) As Boolean

        Dim taskSource As ContentSource = Nothing
        Dim taskName As String = String.Empty
        Dim dtTasksettings As DataRow = Nothing
        Dim taskSettingsObj As TaskSettings = Nothing
        Dim siteLocation As String = String.Empty
        Dim isSourceFound As Boolean = False

        Try

            If System.IO.Directory.Exists(CredentialLookup.ManagementFolderLocation) Then
                For Each folder As String In System.IO.Directory.GetDirectories(CredentialLookup.ManagementFolderLocation)
                    taskName = folder.Substring(folder.LastIndexOf(UiText.PathSeparator) + 1)

                    siteLocation = String.Empty
                    isSourceFound = False
                    Try
                        ' Unlike IsTemplateUsed, the site location passed here is String.Empty
                        ' rather than Nothing.
                        taskSource = New ContentSource(taskName, siteLocation)

                        siteLocation = taskSource.GetItemUrl
                        ' The argument is matched against different fields depending on the store.
                        ' With an empty item URL it is compared with the TaskSettings lookup
                        ' template name, otherwise with Sources.SourceName. Both comparisons
                        ' ignore case.
                        If String.IsNullOrEmpty(siteLocation) Then
                            taskSettingsObj = New TaskSettings()
                            taskSettingsObj = TaskSettings.Get(taskName, siteLocation)

                            siteLocation = taskSettingsObj.GetItemUrl
                            If String.Compare(taskSettingsObj.Lookup.TemplateName, sourceName, True, CultureInfo.InvariantCulture) = 0 Then
                                isSourceFound = True
                                Exit For

                            End If

                        Else
                            If String.Compare(taskSource.Sources.SourceName, sourceName, True, CultureInfo.InvariantCulture) = 0 Then
                                isSourceFound = True
                                Exit For
                            End If
                        End If

                    Catch ex1 As Exception
                        ' Per-folder failures are logged and the scan continues, as in
                        ' IsTemplateUsed.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.IsTemplateUsedInSourceMethod, sourceName, ex1.Message)
                    Finally
                        If Not taskSource Is Nothing Then
                            If Not taskSource.SourceContext Is Nothing Then
                                taskSource.SourceContext.Dispose()
                            End If
                            If Not taskSource.DestinationContext Is Nothing Then
                                taskSource.DestinationContext.Dispose()
                            End If
                            If Not taskSource.MetadataContext Is Nothing Then
                                taskSource.MetadataContext.Dispose()
                            End If
                            taskSource = Nothing
                        End If
                    End Try
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.IsTemplateUsedMethod, sourceName, ex.Message)
        End Try

        Return isSourceFound
    End Function

    ''' <summary>
    ''' Used to check whether the template is already used in source or not.
    ''' </summary>
    ''' <param name="sourceName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MatchesTaskFilter(ByVal sourceName As String, ByVal optionType As Integer) As Boolean

        Dim taskSource As ContentSource = Nothing
        Dim taskName As String = String.Empty
        Dim dtTasksettings As DataRow = Nothing
        Dim taskSettingsObj As TaskSettings = Nothing
        Dim siteLocation As String = String.Empty
        Dim isSourceFound As Boolean = False

        Try

            If System.IO.Directory.Exists(CredentialLookup.ManagementFolderLocation) Then
                For Each folder As String In System.IO.Directory.GetDirectories(CredentialLookup.ManagementFolderLocation)
                    taskName = folder.Substring(folder.LastIndexOf(UiText.PathSeparator) + 1)
                    siteLocation = String.Empty
                    isSourceFound = False

                    Try
                        ' Each folder is opened afresh with an empty site location, because
                        ' siteLocation was reset just above.
                        taskSource = New ContentSource(taskName, siteLocation)
                        siteLocation = taskSource.GetItemUrl

                        ' Tasks with an empty item URL are matched on the TaskSettings template
                        ' name whatever optionType is, so optionType only matters for the other
                        ' tasks.
                        If String.IsNullOrEmpty(siteLocation) Then

                            taskSettingsObj = New TaskSettings()
                            taskSettingsObj = TaskSettings.Get(taskName, siteLocation)

                            siteLocation = taskSettingsObj.GetItemUrl

                            If String.Compare(taskSettingsObj.Lookup.TemplateName, sourceName, True, CultureInfo.InvariantCulture) = 0 Then
                                isSourceFound = True
                                Exit For
                            End If

                        Else

                            ' optionType picks the assignment field: 1 is ProofReadBy, 2 is
                            ' ReviewedBy and 3 is SendPDFTo. For example, optionType 2 with
                            ' sourceName "abc" matches a task whose ReviewedBy is "ABC". Any other
                            ' optionType matches no task of this kind.
                            If optionType = 1 Then
                                If String.Compare(taskSource.AssignTaskTo.ProofReadBy, sourceName, True, CultureInfo.InvariantCulture) = 0 Then
                                    isSourceFound = True
                                    Exit For
                                End If
                            ElseIf optionType = 2 Then
                                If String.Compare(taskSource.AssignTaskTo.ReviewedBy, sourceName, True, CultureInfo.InvariantCulture) = 0 Then
                                    isSourceFound = True
                                    Exit For
                                End If
                            ElseIf optionType = 3 Then
                                If String.Compare(taskSource.AssignTaskTo.SendPDFTo, sourceName, True, CultureInfo.InvariantCulture) = 0 Then
                                    isSourceFound = True
                                    Exit For
                                End If
                            End If

                        End If


                    Catch ex1 As Exception
                        ' A failure for one task is logged and only that task is skipped.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.IsTemplateUsedInSourceMethod, sourceName, ex1.Message)
                    Finally
                        If Not taskSource Is Nothing Then
                            If Not taskSource.SourceContext Is Nothing Then
                                taskSource.SourceContext.Dispose()
                            End If
                            If Not taskSource.DestinationContext Is Nothing Then
                                taskSource.DestinationContext.Dispose()
                            End If
                            If Not taskSource.MetadataContext Is Nothing Then
                                taskSource.MetadataContext.Dispose()
                            End If
                            taskSource = Nothing
                        End If
                    End Try
                Next
            End If

        Catch ex As Exception
            ' An outer failure returns False, because any match would already have ended the loop
            ' with True.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.IsTemplateUsedMethod, sourceName, ex.Message)
        End Try

        Return isSourceFound
    End Function

    ''' <summary>
    ''' Used to get only when task using workflow
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTaskStatuses() As Dictionary(Of String, String)

        Dim taskSource As ContentSource = Nothing
        Dim taskName As String
        Dim dtTasksettings As DataRow = Nothing
        Dim isTemplateFound As Boolean = False
        ' The result maps task name to the item URL that matched. Only tasks whose URL equals one
        ' of the two workflow values are added.
        Dim workflowTasks As New Dictionary(Of String, String)
        Dim taskSiteLocation As String = Nothing

        Try

            If System.IO.Directory.Exists(CredentialLookup.ManagementFolderLocation) Then
                For Each folder As String In System.IO.Directory.GetDirectories(CredentialLookup.ManagementFolderLocation)
                    taskName = folder.Substring(folder.LastIndexOf(UiText.PathSeparator) + 1)
                    ' taskSiteLocation is reset here, so each task is opened without the item URL
                    ' read from the previous one.
                    taskSiteLocation = Nothing
                    isTemplateFound = False
                    Try
                        taskSource = New ContentSource(taskName, taskSiteLocation)

                        taskSiteLocation = taskSource.GetItemUrl

                        ' The item URL is compared with UiText.ApprovalWorkflow and
                        ' UiText.PublishwithoutWorkflow, ignoring case under the invariant
                        ' culture. Or evaluates both comparisons, which only costs a second string
                        ' compare.
                        If String.Equals(taskSiteLocation, UiText.ApprovalWorkflow, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(taskSiteLocation, UiText.PublishwithoutWorkflow, StringComparison.InvariantCultureIgnoreCase) Then
                            ' Keys come from the names of folders in one directory, so one scan
                            ' does not produce the same name twice.
                            workflowTasks.Add(taskName, taskSiteLocation)
                        End If

                    Catch ex As Exception
                        ' A task that fails to open is left out of the dictionary, and the scan
                        ' goes on.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.GetWorkflowTaskDictionaryMethod, ex.Message)
                    Finally
                        If Not taskSource Is Nothing Then
                            If Not taskSource.SourceContext Is Nothing Then
                                taskSource.SourceContext.Dispose()
                            End If
                            If Not taskSource.DestinationContext Is Nothing Then
                                taskSource.DestinationContext.Dispose()
                            End If
                            If Not taskSource.MetadataContext Is Nothing Then
                                taskSource.MetadataContext.Dispose()
                            End If
                            taskSource = Nothing
                        End If
                    End Try
                Next
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ClassName, UiText.GetTaskStatusesMethod, ex.Message)
        End Try

        ' The dictionary is never Nothing. It is empty when the management folder is missing, when
        ' no task matches, or when listing the folders fails before any match.
        Return workflowTasks

    End Function

End Class
End Namespace
