' Works on task folders stored as subfolders of AccountSettingsStore.GetRootPath(). It can copy a
' task to a new name, and it can scan every task folder for settings that match a given template
' or task name. Each method loads a TaskSettings object through the same factory call and reads
' what it needs. It then disposes that task's source and destination connections in a Finally
' block before going on. Errors go to the shared logger and are not rethrown, so callers see only
' a Boolean or a dictionary. A failure on one folder is logged, and the scan carries on with the
' next folder.
Imports System.IO
Imports System.Globalization
Imports AppHost
Imports ExportWizard
Imports Pelvera.XPlica.Exporting.Model

Namespace ActivityLogExport

Public Class TaskFolderService
   Implements ITaskFolderBase

   ''' <summary>
   ''' Returns True only when the source check passes and the copy finishes without an exception.
   ''' </summary>
   Public Function CopyTask(sourceTaskName As String, destinationTaskName As String, userName As String, password As String) As Boolean
      Dim vprofileSettings As AccountSettingsStore = Nothing
      Dim ltaskSettings As TaskSettings = Nothing
      Dim ldr As DataRow
      Dim ltb As DataTable = Nothing
      Dim isCopied As Boolean = False
      ldr = Nothing
      Try
         ' Nothing is read or written unless TaskExists accepts the source name. The function then
         ' returns False.
         If (AccountSettingsStore.TaskExists(sourceTaskName)) Then
            Dim profileStorePath As String
            Dim taskFilePath As String
            Dim ldefaultLookupTemplate As String
            ' The template string from Strings2.hxd() is only passed to the settings loader.
            ldefaultLookupTemplate = Strings2.hxd()
            profileStorePath = AccountSettingsStore.GetRootPath() & Strings2.dqh() & sourceTaskName
            taskFilePath = AccountSettingsStore.GetRootPath() & Strings2.dqh() & destinationTaskName
            ' Settings are loaded under the source name. They are saved only after SetTaskName has been
            ' given the destination name.
            ltaskSettings = TaskSettings.__n7c6805c69d6f2747d1d935f8(sourceTaskName, ldefaultLookupTemplate)
            ' The loaded settings are renamed to the destination and also keep the source name, so
            ' the Save below writes them under the destination task.
            ltaskSettings.SetTaskName(destinationTaskName)
            ltaskSettings.SetSourceTaskName(sourceTaskName)
            ltaskSettings.ScheduleSettings.UserName = userName
            ltaskSettings.ScheduleSettings.Password = password
            ' The caller's credentials replace the ones read from the source task, and
            ' HasPasswordChanged is set True on every copy.
            ltaskSettings.ScheduleSettings.HasPasswordChanged = True
            ' Convert.ToDateTime parses with the current culture, and the result is rewritten in
            ' the format from Strings2.ªҜ(). If the stored value does not parse, this throws and
            ' the Catch logs it. Nothing after this line then runs, so no settings are saved, no
            ' files are copied, and the function returns False.
            ltaskSettings.ScheduleSettings.StartTime = Convert.ToDateTime(ltaskSettings.ScheduleSettings.StartTime).ToString(Strings2.ªҜ())
            ' Settings are saved before any file is copied. If copying then fails partway, the
            ' destination settings already exist while the function still returns False.
            ltaskSettings.Save()


            '' Copying all profiles to the new file
            If Directory.Exists(profileStorePath) Then
               If (Not Directory.Exists(taskFilePath)) Then
                  Directory.CreateDirectory(taskFilePath)
               End If
               Dim profilesArray As String() = Directory.GetFiles(profileStorePath)
               ' Only files directly in the source folder are copied, and existing destination
               ' files are overwritten. A file whose extension differs, ignoring case, from the
               ' one from Strings2.fyf() is always copied. A file with that extension is copied
               ' only when its name equals the one from Strings2.µΈ().
               For Each profile As String In profilesArray
                  Dim profileFilePath As FileInfo = New FileInfo(profile)
                  If String.Compare(profileFilePath.Extension, Strings2.fyf(), True, CultureInfo.InvariantCulture) <> 0 Then
                     File.Copy(profileFilePath.FullName, taskFilePath & Strings2.dqh() & profileFilePath.Name, True)
                  Else
                     If String.Compare(profileFilePath.Name, Strings2.µΈ(), True, CultureInfo.InvariantCulture) = 0 Then
                        File.Copy(profileFilePath.FullName, taskFilePath & Strings2.dqh() & profileFilePath.Name, True)
                     End If
                  End If
                  profileFilePath = Nothing
               Next
            End If
            isCopied = True
         End If


      Catch ex As Exception
         ' The log entry holds both task names, the user name and the message. The password is not
         ' written.
         Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.µΉ(), sourceTaskName, destinationTaskName, userName, ex.Message)
      Finally
         If Not (ltb Is Nothing) Then
            ltb.Dispose()
            ltb = Nothing
         End If

         If vprofileSettings IsNot Nothing Then
            vprofileSettings.GetConnection().Dispose()
            vprofileSettings = Nothing
         End If

         ' The connections held by the loaded settings are disposed whether or not the copy
         ' succeeded.
         If (ltaskSettings IsNot Nothing) Then
            If ltaskSettings.GetSourceConnection() IsNot Nothing Then
               ltaskSettings.GetSourceConnection().Dispose()
            End If
            If ltaskSettings.DestinationConnection() IsNot Nothing Then
               ltaskSettings.DestinationConnection().Dispose()
            End If
            ltaskSettings = Nothing
         End If
      End Try
      Return isCopied
   End Function
   ''' <summary>
   ''' Scans every task folder under GetRootPath for a task whose ItemOptions.ReferenceTemplateName equals
   ''' taskName, ignoring case. It stops at the first match.
   ''' </summary>
   Public Function HasReferenceTemplate(taskName As String) As Boolean
      ' The function name serves as the result variable. It is reset to False for each folder and
      ' set True only at a match.
      HasReferenceTemplate = False
      Dim lTask As TaskSettings = Nothing
      Dim columnMappingFilePath As String
      Dim fileName As String
      Dim ldr As DataRow = Nothing

      Try

         If Directory.Exists(AccountSettingsStore.GetRootPath()) Then

            Dim profilestoreArray As String()
            profilestoreArray = Directory.GetDirectories(AccountSettingsStore.GetRootPath())
            For Each filePath As String In profilestoreArray

               ' The folder name is the text after the last separator. If there is no separator,
               ' LastIndexOf gives -1, so Substring(0) keeps the whole path.
               fileName = filePath.Substring(filePath.LastIndexOf(Strings2.dqh()) + 1)
               HasReferenceTemplate = False

               Try
                  lTask = TaskSettings.__n7c6805c69d6f2747d1d935f8(fileName, columnMappingFilePath)

                  columnMappingFilePath = lTask.GetTaskType()

                  If (String.Compare(lTask.ItemOptions.ReferenceTemplateName, taskName, True, CultureInfo.InvariantCulture) = 0) Then
                     HasReferenceTemplate = True


                     ' Exit For inside the Try still runs the Finally, so the matching task's
                     ' connections are disposed before the function returns.
                     Exit For
                  End If
               Catch ex As Exception
                  ' A folder whose settings fail to load or compare is logged and skipped. The
                  ' result stays False for that folder.
                  Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.hxb(), taskName, ex.Message)
                  Continue For
               Finally
                  If (lTask IsNot Nothing) Then
                     If lTask.DestinationConnection() IsNot Nothing Then
                        lTask.DestinationConnection().Dispose()
                     End If
                     If lTask.GetSourceConnection() IsNot Nothing Then
                        lTask.GetSourceConnection().Dispose()
                     End If

                     If lTask.DestinationConnection() IsNot Nothing Then
                        lTask.DestinationConnection().Dispose()
                     End If
                     lTask = Nothing
                  End If
               End Try
            Next
         End If
      Catch ex As Exception
         ' A failure while listing folders ends the scan, and the function returns False.
         Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.hxc(), taskName, ex.Message)
      End Try
      Return HasReferenceTemplate
   End Function

   ''' <summary>
   ''' Maps a task folder name to its GetTaskType value. Only tasks whose value
   ''' equals eia or ªΕ, ignoring case, are included. Returns an empty map when the folder is
   ''' missing, and a partial map if listing fails.
   ''' </summary>
   Public Function GetTaskTypeMap() As Dictionary(Of String, String)
      Dim lTask As TaskSettings = Nothing
      Dim columnMappingFilePath As String
      Dim fileName As String
      Dim ldr As DataRow = Nothing
      Dim lTaskExists As Boolean
      lTaskExists = False
      ' Keys are folder names. Folders in one GetDirectories listing have distinct names, so Add
      ' does not meet a duplicate key.
      Dim lDictionary As New Dictionary(Of String, String)

      Try


         If Directory.Exists(AccountSettingsStore.GetRootPath()) Then
            Dim profilestoreArray As String()
            profilestoreArray = Directory.GetDirectories(AccountSettingsStore.GetRootPath())

            For Each filePath As String In profilestoreArray

               fileName = filePath.Substring(filePath.LastIndexOf(Strings2.dqh()) + 1)
               lTaskExists = False

               Try
                  lTask = TaskSettings.__n7c6805c69d6f2747d1d935f8(fileName, columnMappingFilePath)
                  columnMappingFilePath = lTask.GetTaskType()
                  ' Or evaluates both comparisons, but the outcome equals OrElse. A task type
                  ' matching Strings2.eia() in any letter case is added with its value as stored.
                  If String.Equals(columnMappingFilePath, Strings2.eia(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(columnMappingFilePath, Strings2.ªΕ(), StringComparison.InvariantCultureIgnoreCase) Then
                     lDictionary.Add(fileName, columnMappingFilePath)
                  End If
               Catch ex As Exception
                  ' When there is an inner exception, its message is logged before the outer
                  ' message. The folder is then skipped.
                  If ex.InnerException IsNot Nothing Then
                     Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.hwz(), ex.InnerException.Message.ToString)
                  End If
                  Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.hwz(), ex.Message)
                  Continue For

               Finally
                  If (lTask IsNot Nothing) Then
                     If lTask.GetSourceConnection() IsNot Nothing Then
                        lTask.GetSourceConnection().Dispose()
                     End If
                     If lTask.DestinationConnection() IsNot Nothing Then
                        lTask.DestinationConnection().Dispose()
                     End If
                     lTask = Nothing
                  End If
               End Try
            Next
         End If
      Catch ex As Exception
         If ex.InnerException IsNot Nothing Then
            Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.hwz(), ex.InnerException.Message.ToString())
         End If
         ' Entries added before a listing failure stay in the returned dictionary.
         Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.hxa(), ex.Message)
      End Try
      Return lDictionary
   End Function
   ''' <summary>
   ''' Type chooses which template field of each task is compared, ignoring case: 1 is the domain
   ''' template, 2 the user template, 0 column mapping, 6 reference template, 4 column creation
   ''' option, 3 list creation option and 7 permission mapping. Any other value, such as 5, matches
   ''' nothing. Every folder is then loaded and the function returns False.
   ''' </summary>
   Public Function ExistsWithTemplate(templateName As String, [Type] As Integer) As Boolean


      Dim lTask As TaskSettings = Nothing
      Dim fileName As String
      Dim ldr As DataRow = Nothing
      fileName = String.Empty
      Dim columnMappingFilePath As String = String.Empty
      Dim lTaskExists As Boolean
      lTaskExists = False

      Try


         If Directory.Exists(AccountSettingsStore.GetRootPath()) Then
            Dim profilestoreArray As String()
            profilestoreArray = Directory.GetDirectories(AccountSettingsStore.GetRootPath())

            For Each filePath As String In profilestoreArray

               fileName = filePath.Substring(filePath.LastIndexOf(Strings2.dqh()) + 1)
               ' columnMappingFilePath and lTaskExists are reset per folder, so a loop that ends
               ' without a match returns False.
               columnMappingFilePath = String.Empty
               lTaskExists = False
               Try
                  lTask = TaskSettings.__n7c6805c69d6f2747d1d935f8(fileName, columnMappingFilePath)
                  columnMappingFilePath = lTask.GetTaskType()

                  ' A task whose GetTaskType is null or empty is skipped without any comparison.
                  If Not String.IsNullOrEmpty(columnMappingFilePath) Then


                     If [Type] = 1 Then
                        If (String.Compare(lTask.Lookup.DomainTemplateName, templateName, True, CultureInfo.InvariantCulture) <> 0) Then
                           ' Continue For inside the Try still runs the Finally, so each
                           ' non-matching task's connections are disposed before the next folder
                           ' loads.
                           Continue For
                        End If
                        lTaskExists = True
                        Exit For
                     ElseIf [Type] = 2 Then
                        If (String.Compare(lTask.Lookup.UserTemplateName, templateName, True, CultureInfo.InvariantCulture) <> 0) Then
                           Continue For
                        End If
                        lTaskExists = True
                        Exit For
                     ElseIf [Type] = 0 Then
                        If (String.Compare(lTask.Lookup.ColumnMappingTemplate, templateName, True, CultureInfo.InvariantCulture) <> 0) Then
                           Continue For
                        End If

                        lTaskExists = True
                        Exit For
                     ElseIf [Type] = 6 Then
                        If (String.Compare(lTask.ItemOptions.ReferenceTemplateName, templateName, True, CultureInfo.InvariantCulture) <> 0) Then
                           Continue For
                        End If

                        lTaskExists = True
                        Exit For
                     ElseIf [Type] = 4 Then
                        If (String.Compare(lTask.Lookup.ColumnCreationOptionTemplateName, templateName, True, CultureInfo.InvariantCulture) <> 0) Then
                           Continue For
                        End If

                        lTaskExists = True
                        Exit For
                     ElseIf [Type] = 3 Then
                        If (String.Compare(lTask.Lookup.ListCreationOptionTemplateName, templateName, True, CultureInfo.InvariantCulture) <> 0) Then
                           Continue For
                        End If

                        lTaskExists = True
                        Exit For
                     ElseIf [Type] = 7 Then
                        If (String.Compare(lTask.Lookup.PermissionMappingTemplate, templateName, True, CultureInfo.InvariantCulture) <> 0) Then
                           Continue For
                        Else
                           lTaskExists = True
                           Exit For
                        End If
                     End If


                  End If
               Catch ex As Exception
                  ' A failure to load one folder is logged with the template name, and the scan
                  ' goes on.
                  Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.µº(), templateName, ex.Message)
                  Continue For
               Finally
                  If (lTask IsNot Nothing) Then
                     If lTask.GetSourceConnection() IsNot Nothing Then
                        lTask.GetSourceConnection().Dispose()
                     End If
                     If lTask.DestinationConnection() IsNot Nothing Then
                        lTask.DestinationConnection().Dispose()
                     End If
                     lTask = Nothing
                  End If
               End Try
            Next
         End If
      Catch ex As Exception
         Logging.LogManager.GetLogger().WriteToLog(Strings2.hwy(), Strings2.µº(), templateName, ex.Message)
      End Try
      ' The result is True only when some folder matched before the loop ended or an error stopped
      ' it.
      Return lTaskExists

   End Function


End Class
End Namespace
