' Turns a task id and its schedule-task id into a SourceSettings record for the activity log
' viewer. A leading scheduled marker is first removed from the schedule id, and the remaining text
' picks the loader. Sync ids try the task-settings store first and fall back to the export-task
' store. Change-monitor ids use task settings only, file-system and batch ids use export tasks,
' and any other id gets a blank record. Each loader copies category, trimmed transfer settings,
' description, lists, schedule data and destination authentication, and builds a location from the
' source site and view URLs. Errors are logged; only the sync path turns a failure into a blank
' record, and other failures leave the result as Nothing.
Imports Core
Imports Export
Imports RibbonLibrary
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Tasks
    Partial Public Class MainForm
        Inherits Form
        Implements IActivityLogView, IActivityLogFilter, IActionHost, IActivityLogDialog, IProcessStatusUpdatable, IActions

        ''' <summary>
        ''' Callers must handle a Nothing result, which comes back whenever an exception reaches the
        ''' outermost handler.
        ''' </summary>
        Private Function LoadTaskInfo(taskId As String, scheduleTaskId As String) As SourceSettings

            ' Stays Nothing until a branch builds a record, so any path that leaves through the
            ' outer Catch returns Nothing.
            Dim syncDetails As SourceSettings = Nothing

            Try
                Dim exportTaskInfo As ExportTask
                Dim category As String = String.Empty
                Dim taskDescription As String = String.Empty
                Dim transferMode As String = String.Empty

                ' Held as Object, so StartsWith and the equality test below are resolved at run
                ' time against the string it holds.
                Dim scheduleTaskIdNew As Object = String.Empty
                scheduleTaskIdNew = scheduleTaskId
                If scheduleTaskIdNew.StartsWith(ResourceStrings.ScheduledPrefix()) Then
                    ' Removes exactly one leading character, and the shortened id is then both the
                    ' branch selector and the key passed to every loader.
                    scheduleTaskIdNew = scheduleTaskId.Substring(1)
                End If
                ' An exact match is required here, unlike the prefix tests of the later branches.
                If scheduleTaskIdNew = ResourceStrings.SyncCategory() Then
                    Try
                        Dim settings As TaskSettings = Nothing
                        ' Loaded with the session context, and any exception from here on in the
                        ' settings path moves control to the export-task fallback in the outer
                        ' Catch.
                        settings = TaskSettings.LoadTask(taskId, CStr(scheduleTaskIdNew), AppSession.GetContext())
                        taskDescription = settings.GetTransferSettings().Trim
                        ' A view name equal to the sync category, empty, or Nothing (Visual Basic
                        ' compares Nothing equal to an empty string) sends the task to the
                        ' export-task reader instead.
                        If settings.GetViewName() <> ResourceStrings.SyncCategory() And settings.GetViewName() <> "" Then
                            category = ""
                            transferMode = ""

                            ' A Nothing category name also compares equal to String.Empty, so
                            ' category stays an empty string rather than Nothing.
                            If settings.CategoryName <> String.Empty Then
                                category = settings.CategoryName
                            End If
                            ' Trimming first means a transfer-settings value made only of
                            ' whitespace ends up as an empty transfer mode.
                            If taskDescription <> String.Empty Then
                                transferMode = taskDescription
                            End If
                            GetCategoryOrFolderPath(taskId)
                            Dim taskDescriptionName As String = settings.Description
                            Dim completePath As String = settings.GetLocation()

                            ' The location is the site URL, then PathSeparator, then the view URL,
                            ' then PathTerminator; site S and view V give S, separator, V,
                            ' terminator joined in that order.
                            completePath = settings.GetSourceSiteUrl() & ResourceStrings.PathSeparator() & settings.GetSourceViewUrl() & ResourceStrings.PathTerminator()
                            Dim sourceSiteUrl As String = settings.GetSourceSiteUrl()
                            Dim sourceViewUrl As String = settings.GetSourceViewUrl()
                            ' Settings-based records always pass False for the filter flag, and
                            ' the last argument is True only when the destination site uses
                            ' Windows authentication.
                            syncDetails = New SourceSettings(settings.GetTaskId(), taskDescriptionName, transferMode, settings.GetSourceList(), settings.GetDestinationList(), completePath, settings.GetScheduledInfo(), sourceSiteUrl, sourceViewUrl, category, False, settings.IsRunRequires, settings.ScheduleSettings.EnableSchedule, settings.DestinationSite.Authentication = SPAuthenticationMode.Windows)
                        Else
                            Try
                                ' Reached when the view name does not mark a settings-based task,
                                ' and the same shortened id is reused as the export-task key.
                                exportTaskInfo = New ExportTask(taskId, CStr(scheduleTaskIdNew))

                                If Not exportTaskInfo Is Nothing Then
                                    category = ""
                                    transferMode = ""

                                    If exportTaskInfo.GetCategoryName() <> String.Empty Then
                                        category = exportTaskInfo.GetCategoryName()
                                    End If
                                    taskDescription = exportTaskInfo.GetTransferSettings().Trim
                                    If taskDescription <> String.Empty Then
                                        transferMode = taskDescription
                                    End If
                                    GetCategoryOrFolderPath(taskId)
                                    Dim taskDescriptionName As String = exportTaskInfo.GetDescription()
                                    Dim completePath As String = exportTaskInfo.GetLocation()
                                    completePath = exportTaskInfo.GetSourceSiteUrl() & ResourceStrings.PathSeparator() & exportTaskInfo.GetSourceViewUrl() & ResourceStrings.PathTerminator()
                                    Dim sourceSiteUrl As String = exportTaskInfo.GetSourceSiteUrl()
                                    Dim sourceViewUrl As String = exportTaskInfo.GetSourceViewUrl()
                                    ' Unlike the settings path, the filter flag comes from the
                                    ' source options of the export task.
                                    syncDetails = New SourceSettings(exportTaskInfo.GetTaskId(), taskDescriptionName, transferMode, exportTaskInfo.GetSourceList(), exportTaskInfo.GetDestinationList(), completePath, exportTaskInfo.GetScheduledInfo(), sourceSiteUrl, sourceViewUrl, category, exportTaskInfo.GetSourceOptions().HasFilter(), exportTaskInfo.IsRunRequired(), exportTaskInfo.GetScheduleSettings().EnableSchedule, exportTaskInfo.GetDestinationSite().GetAuthentication() = SPAuthenticationMode.Windows)
                                    Return syncDetails
                                End If
                            Catch innerEx As Exception
                                ' Logs a fixed resource message rather than the exception text.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName(), ResourceStrings.LogModuleName(), ResourceStrings.LoadTaskErrorMessage())
                                ' Rethrowing hands control to the outer Catch, which makes a
                                ' second export-task read with the same arguments.
                                Throw innerEx
                            End Try
                        End If
                        Return syncDetails
                    Catch ex As Exception
                        Try

                            ' Runs when loading or reading task settings failed, or when the first
                            ' export read rethrew, and repeats the export read.
                            exportTaskInfo = New ExportTask(taskId, CStr(scheduleTaskIdNew))

                            If Not exportTaskInfo Is Nothing Then
                                category = ""
                                transferMode = ""

                                If exportTaskInfo.GetCategoryName() <> String.Empty Then
                                    category = exportTaskInfo.GetCategoryName()
                                End If
                                taskDescription = exportTaskInfo.GetTransferSettings().Trim
                                If taskDescription <> String.Empty Then
                                    transferMode = taskDescription
                                End If
                                GetCategoryOrFolderPath(taskId)
                                Dim taskDescriptionName As String = exportTaskInfo.GetDescription()
                                Dim completePath As String = exportTaskInfo.GetLocation()
                                completePath = exportTaskInfo.GetSourceSiteUrl() & ResourceStrings.PathSeparator() & exportTaskInfo.GetSourceViewUrl() & ResourceStrings.PathTerminator()
                                Dim sourceSiteUrl As String = exportTaskInfo.GetSourceSiteUrl()
                                Dim sourceViewUrl As String = exportTaskInfo.GetSourceViewUrl()
                                syncDetails = New SourceSettings(exportTaskInfo.GetTaskId(), taskDescriptionName, transferMode, exportTaskInfo.GetSourceList(), exportTaskInfo.GetDestinationList(), completePath, exportTaskInfo.GetScheduledInfo(), sourceSiteUrl, sourceViewUrl, category, exportTaskInfo.GetSourceOptions().HasFilter(), exportTaskInfo.IsRunRequired(), exportTaskInfo.GetScheduleSettings().EnableSchedule, exportTaskInfo.GetDestinationSite().GetAuthentication() = SPAuthenticationMode.Windows)
                                Return syncDetails
                            End If
                        Catch ex1 As Exception
                            ' This second failure is the last attempt, so it is logged and then
                            ' replaced by a blank record instead of being propagated.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName(), ResourceStrings.LogModuleName(), ResourceStrings.LoadTaskErrorMessage())
                            ' The blank record keeps only the task id, so the row stays
                            ' identifiable; every text field is empty and all four flags are
                            ' False.
                            syncDetails = New SourceSettings(taskId, "", "", "", "", "", "", "", "", "", False, False, False, False)
                            Return syncDetails
                        End Try
                    End Try
                ElseIf scheduleTaskIdNew.StartsWith(ResourceStrings.ChangeMonitorCategory()) Then
                    Dim settings As TaskSettings = Nothing

                    ' Loaded without the session context, and there is no fallback in this branch,
                    ' so a failure goes to the outer handler and the method returns Nothing.
                    settings = TaskSettings.LoadTask(taskId, CStr(scheduleTaskIdNew))
                    taskDescription = settings.GetTransferSettings().Trim()
                    category = ""
                    transferMode = ""
                    If settings.CategoryName <> String.Empty Then
                        category = settings.CategoryName
                    End If
                    If taskDescription <> String.Empty Then
                        transferMode = taskDescription
                    End If
                    GetCategoryOrFolderPath(taskId)
                    Dim taskDescriptionName As String = settings.Description
                    Dim locationName As String = settings.GetLocation()
                    locationName = settings.GetSourceSiteUrl() & ResourceStrings.PathSeparator() & settings.GetSourceViewUrl() & ResourceStrings.PathTerminator()
                    ' Same argument layout as the sync settings path, with the filter flag again
                    ' fixed at False.
                    syncDetails = New SourceSettings(settings.GetTaskId(), taskDescriptionName, transferMode, settings.GetSourceList(), settings.GetDestinationList(), locationName, settings.GetScheduledInfo(), settings.GetSourceSiteUrl(), settings.GetSourceViewUrl(), category, False, settings.IsRunRequires, settings.ScheduleSettings.EnableSchedule, settings.DestinationSite.Authentication = SPAuthenticationMode.Windows)
                    Return syncDetails
                ElseIf scheduleTaskIdNew.StartsWith(ResourceStrings.FileSystemCategory()) Or scheduleTaskIdNew.StartsWith(ResourceStrings.BatchCategory()) Then
                    exportTaskInfo = New ExportTask(taskId, CStr(scheduleTaskIdNew))
                    If Not exportTaskInfo Is Nothing Then
                        category = ""
                        transferMode = ""
                        If exportTaskInfo.GetCategoryName() <> String.Empty Then
                            category = exportTaskInfo.GetCategoryName()
                        End If
                        taskDescription = exportTaskInfo.GetTransferSettings().Trim
                        If taskDescription <> String.Empty Then
                            transferMode = taskDescription
                        End If
                        GetCategoryOrFolderPath(taskId)
                        Dim taskDescriptionName As String = exportTaskInfo.GetDescription()
                        Dim locationName As String = exportTaskInfo.GetLocation()
                        locationName = exportTaskInfo.GetSourceSiteUrl() & ResourceStrings.PathSeparator() & exportTaskInfo.GetSourceViewUrl() & ResourceStrings.PathTerminator()
                        ' Built the same way as the sync export path, with the filter flag taken
                        ' from the source options.
                        syncDetails = New SourceSettings(exportTaskInfo.GetTaskId(), taskDescriptionName, transferMode, exportTaskInfo.GetSourceList(), exportTaskInfo.GetDestinationList(), locationName, exportTaskInfo.GetScheduledInfo(), exportTaskInfo.GetSourceSiteUrl(), exportTaskInfo.GetSourceViewUrl(), category, exportTaskInfo.GetSourceOptions().HasFilter(), exportTaskInfo.IsRunRequired(), exportTaskInfo.GetScheduleSettings().EnableSchedule, exportTaskInfo.GetDestinationSite().GetAuthentication() = SPAuthenticationMode.Windows)
                        Return syncDetails
                    End If
                Else
                    ' An id matching no known category still gets a record, with only the task id
                    ' filled in and all flags False.
                    syncDetails = New SourceSettings(taskId, "", "", "", "", "", "", "", "", "", False, False, False, False)
                    Return syncDetails
                End If
            Catch ex As Exception
                ' Logs the exception message; execution then reaches End Function with no Return,
                ' so the caller receives Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName(), ResourceStrings.LogModuleName(), ex.Message)
            End Try
        End Function
    End Class
End Namespace
