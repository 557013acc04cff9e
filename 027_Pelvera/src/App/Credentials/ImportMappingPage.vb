' Wizard page where the user picks a column-mapping profile, optional date, name and folder lists,
' and optional first-row and second-row break columns with counts for an import. UpdateView starts
' two named loader tasks. The loader's completion handler fills the combo boxes from folders under
' the application data folder and from registry columns, and creates two built-in profiles when
' they are absent. UpdateView then selects the values stored in the shared wizard context.
' DoesPageContainValidData checks the mapping and counts, and Update writes the selections back
' into that context and marks the wizard dirty. In every list and column combo, index 0 is the
' none entry, which is stored as an empty string.
Imports Pelvera.DocKIT.Importing
Imports Pelvera.DocKIT.Importing.Model
Imports Pelvera.DocKIT.Controls
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.DocKIT.AllList
Imports App.Wizard

Namespace App.Credentials
Partial Friend Class ImportMappingPage
    Inherits ReportData.WizardPageBase

    ''' <summary>
    ''' Wizard state shared with other pages. UpdateView replaces it with the wizard's current
    ''' context, so the constructor's value only serves until the first refresh.
    ''' </summary>
    Private context As SourceModels.WizardContext
    ''' <summary>
    ''' Runs named tasks. Its TaskCompleted event does all combo box loading, dispatched by task
    ''' name.
    ''' </summary>
    Private WithEvents loader As New WizardViews.BackgroundTask(False)
    ''' <summary>
    ''' Parsed count values, written while the counts are validated.
    ''' </summary>
    Private firstRowCount As Integer = 0
    Private secondRowCount As Integer = 0
    ''' <summary>
    ''' Most recently opened mapping profile. Built-in profile creation and the selection preview
    ''' check both reuse it.
    ''' </summary>
    Private currentMapping As Pelvera.DocKIT.Controls.MappingSettings
    ''' <summary>
    ''' True when the page was opened from a drop. It hides the folder and options panels and limits
    ''' what Update saves.
    ''' </summary>
    Private isFromDrop As Boolean

	Public Sub New(ByVal w As SourceModels.WizardContext, Optional ByVal isFromDropBT As Boolean = False)
		context = w
		InitializeComponent()
		isFromDrop = isFromDropBT
		If isFromDropBT = True Then
			FolderRowPanel.Visible = False
			OptionsPanel.Visible = False
		End If
	End Sub

	Public Overrides Sub UpdateView()
		MyBase.UpdateView()
		Try
			' Suspends repainting while the combos are filled and selected. The Finally passes
			' IntPtr.Zero, which releases the lock even when loading throws.
			ApplicationHost.GridPaintSuspender.LockUpdates(Me.Handle)
			' Re-reads the context from the import wizard, so values set by earlier pages are the
			' ones shown here.
			context = CType(GetWizard(), SourceModels.ImportWizard).GetContext()
			Dim registry As New ApplicationHost.MappingRegistry
			' Both loads are requested before any saved value is selected, because the selections
			' below look up items that these tasks place in the combos.
			loader.Run(Me, Strings2.LoadMappingsTaskName, Nothing)
			loader.Run(Me, Strings2.LoadListsTaskName, Nothing)

			' The Static metadata option maps to the standard radio button; any other option shows
			' advanced.
			If context.GetMappingOptions().GetMetadataOption() = MetadataOptions.Static Then
				StandardModeRadio.Checked = True
			Else
				AdvancedModeRadio.Checked = True
			End If

			' Each stored name is matched exactly against the combo items. An empty name, or a
			' name no longer listed, falls back to index 0, the none entry. For example, a stored
			' folder break column missing from the registry gives FindStringExact = -1, so none is
			' shown.
			Dim index As Integer
			If context.GetFolderBreak().GetColumnName() = "" Then
				index = 0
			Else
				index = FirstRowComboBox.FindStringExact(context.GetFolderBreak().GetColumnName())
				If index = -1 Then
					index = 0
				End If
			End If
			FirstRowComboBox.SelectedIndex = index

			If context.GetFileBreak().GetColumnName() = "" Then
				index = 0
			Else
				index = SecondRowComboBox.FindStringExact(context.GetFileBreak().GetColumnName())
				If index = -1 Then
					index = 0
				End If
			End If
			SecondRowComboBox.SelectedIndex = index

			'Break and repeat check boxes and their count boxes
			FirstRowCheckBox.Checked = (context.GetFolderBreak().GetBreakCount() > 0)
			' A stored count of 0 means the option is off. A positive count, such as 5, checks the
			' box and fills the text with 5.
			If FirstRowCheckBox.Checked Then
				FirstRowTextBox.Text = context.GetFolderBreak().GetBreakCount()
			End If
			' The second row reads the file break's repeat count, not a break count.
			SecondRowCheckBox.Checked = (context.GetFileBreak().GetRepeatCount() > 0)
			If SecondRowCheckBox.Checked Then
				SecondRowTextBox.Text = context.GetFileBreak().GetRepeatCount()
			End If

			If context.GetListSettings().GetDateList() = "" Then
				index = 0
			Else
				index = DateComboBox.FindStringExact(context.GetListSettings().GetDateList())
				If index = -1 Then
					index = 0
				End If
			End If
			DateComboBox.SelectedIndex = index

			If context.GetListSettings().GetNameList() = "" Then
				index = 0
			Else
				index = NameComboBox.FindStringExact(context.GetListSettings().GetNameList())
				If index = -1 Then
					index = 0
				End If
			End If
			NameComboBox.SelectedIndex = index
			If context.GetListSettings().GetFolderList() = "" Then
				index = 0
			Else
				index = FolderComboBox.FindStringExact(context.GetListSettings().GetFolderList())
				If index = -1 Then
					index = 0
				End If
			End If
			FolderComboBox.SelectedIndex = index
			' With no saved mapping name, the built-in default profile is preselected. A saved
			' name that has since vanished falls to index 0, which for this combo is the first
			' profile found, not a none entry.
			If context.GetMappingOptions().GetMappingName() = "" Then
				index = MappingComboBox.FindStringExact(Strings2.DefaultMappingName)
				If index = -1 Then
					index = 0
				End If
			Else
				index = MappingComboBox.FindStringExact(context.GetMappingOptions().GetMappingName())
				If index = -1 Then
					index = 0
				End If
			End If
			MappingComboBox.SelectedIndex = index

		Catch ex As Exception
			' Any failure is logged and swallowed, leaving whatever selections were already
			' applied.
			LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.UpdateViewLogSource, Strings2.UpdateViewLogMessage, ex.Message)
		Finally
			ApplicationHost.GridPaintSuspender.LockUpdates(IntPtr.Zero)
		End Try
	End Sub

	''' <summary>
	''' Verify whether page contains valid data.
	''' </summary>
	''' <returns>
	''' <b>True</b> if page does contains valid data, <b>False</b> Otherwise.</returns>
	Public Overrides Function DoesPageContainValidData() As Boolean
		' A mapping must be selected, and each checked count must parse and lie in 1 to 128. The
		' first failure shows a message and stops; ValidateCounts then checks both counts again and
		' moves focus to the bad box.
		If MyBase.DoesPageContainValidData = False Then Return False
		' An empty message still marks the combo and raises a message box with no text.
		If MappingComboBox.SelectedItem Is Nothing Then
			ShowError(MappingComboBox, "")
			Return False
		End If

		' GetCountError supplies the message here. Text such as "200" fails with the limit
		' message, and validation stops before ValidateCounts runs.
		If FirstRowCheckBox.Checked Then
			Dim firstError As String = GetCountError(FirstRowTextBox)
			If firstError <> "" Then
				ShowError(FirstRowTextBox, firstError)
				Return False
			End If
		End If

		If SecondRowCheckBox.Checked Then
			Dim secondError As String = GetCountError(SecondRowTextBox)
			If secondError <> "" Then
				ShowError(SecondRowTextBox, secondError)
				Return False
			End If
		End If

		' Reached only when every checked count already passed, so this repeats the range checks
		' and records the parsed counts.
		Return ValidateCounts()
	End Function

	''' <summary>
	''' Update Model.
	''' </summary>
	Public Overrides Sub Update()
		MyBase.Update()
		Dim index As Integer
		Dim mappingName As String = ""
		' Mirrors UpdateView: the standard radio button stores Static metadata, advanced stores
		' Dynamic.
		If StandardModeRadio.Checked Then
			context.GetMappingOptions().SetMetadataOption(MetadataOptions.Static)
		Else
			context.GetMappingOptions().SetMetadataOption(MetadataOptions.Dynamic)
		End If
		' The drop path saves only the mapping and the date and name lists. The folder list, break
		' columns and counts keep whatever values the context already held.
		If isFromDrop Then
			' Depends on validation having rejected an empty mapping selection.
			mappingName = MappingComboBox.SelectedItem.ToString
			' The default profile, matched case-insensitively, means mapping by column name and is
			' stored as an empty name. UpdateView turns that empty name back into the default
			' selection. Any other profile maps by position.
			If String.Equals(mappingName, Strings2.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase) Then
				context.GetMappingOptions().SetColumnMapping(ColumnMappingOptions.ByName)
				context.GetMappingOptions().SetMappingName("")
			Else
				context.GetMappingOptions().SetColumnMapping(ColumnMappingOptions.ByPosition)
				context.GetMappingOptions().SetMappingName(mappingName)
			End If

			index = DateComboBox.SelectedIndex
			If index = 0 Then
				context.GetListSettings().SetDateList("")
			Else
				context.GetListSettings().SetDateList(DateComboBox.Items(index))
			End If

			index = NameComboBox.SelectedIndex
			If index = 0 Then
				context.GetListSettings().SetNameList("")
			Else
				context.GetListSettings().SetNameList(NameComboBox.Items(index))
			End If

		Else
			mappingName = MappingComboBox.SelectedItem.ToString
			' Unlike the drop path, the default profile's name is stored as it is rather than as
			' an empty string.
			If String.Equals(mappingName, Strings2.DefaultMappingName, StringComparison.InvariantCultureIgnoreCase) Then
				context.GetMappingOptions().SetColumnMapping(ColumnMappingOptions.ByName)
				context.GetMappingOptions().SetMappingName(mappingName)
			Else
				context.GetMappingOptions().SetColumnMapping(ColumnMappingOptions.ByPosition)
				context.GetMappingOptions().SetMappingName(mappingName)
			End If

			' Index 0 is the none entry and is stored as an empty column name.
			index = FirstRowComboBox.SelectedIndex
			If index = 0 Then
				context.GetFolderBreak().SetColumnName("")
			Else
				context.GetFolderBreak().SetColumnName(FirstRowComboBox.Items(index))
			End If

			index = SecondRowComboBox.SelectedIndex
			If index = 0 Then
				context.GetFileBreak().SetColumnName("")
			Else
				context.GetFileBreak().SetColumnName(SecondRowComboBox.Items(index))
			End If

			If FirstRowCheckBox.Checked Then
				' Val reads the leading digits, so validated text "12" stores 12. An unchecked box
				' stores 0, which UpdateView reads as off.
				context.GetFolderBreak().SetBreakCount(CInt(Val(FirstRowTextBox.Text)))
			Else
				context.GetFolderBreak().SetBreakCount(0)
			End If
			If SecondRowCheckBox.Checked Then
				context.GetFileBreak().SetRepeatCount(CInt(Val(SecondRowTextBox.Text)))
			Else
				context.GetFileBreak().SetRepeatCount(0)
			End If

			index = DateComboBox.SelectedIndex
			If index = 0 Then
				context.GetListSettings().SetDateList("")
			Else
				context.GetListSettings().SetDateList(DateComboBox.Items(index))
			End If

			index = NameComboBox.SelectedIndex
			If index = 0 Then
				context.GetListSettings().SetNameList("")
			Else
				context.GetListSettings().SetNameList(NameComboBox.Items(index))
			End If

			index = FolderComboBox.SelectedIndex
			If index = 0 Then
				context.GetListSettings().SetFolderList("")
			Else
				context.GetListSettings().SetFolderList(FolderComboBox.Items(index))
			End If
		End If
		' Flags this page as changed so the wizard knows the context was updated.
		GetWizard().SetDirty(Me)
	End Sub

	''' <summary>
	''' Dispatches on task name. The mappings task fills MappingComboBox from subfolders; the lists
	''' task rebuilds the other five combos from list files and registry columns.
	''' </summary>
	Private Sub Loader_TaskCompleted(ByVal sender As Object, ByVal e As WizardViews.ProgressEventArgs) Handles loader.TaskCompleted
		Dim taskName As String = e.GetTaskName()
		If taskName = Strings2.LoadMappingsTaskName Then
			Try
				loader.SetStatusText(Strings2.LoadingStatusText)
				loader.SetBusy(True)

				' Each subfolder of the mappings folder is one profile, listed by its folder name.
				If System.IO.Directory.Exists(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.MappingsFolder) Then
					Dim entries As String() = System.IO.Directory.GetDirectories(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.MappingsFolder)
					' The combo is cleared only when the folder exists. Otherwise its earlier
					' items remain for the checks below.
					MappingComboBox.Items.Clear()
					If entries.Length > 0 Then
						Dim folderPath As String
						For Each folderPath In entries
							Dim folderInfo As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(folderPath)
							MappingComboBox.Items.Add(folderInfo.Name)
						Next
						' Preselects the default profile. This gives -1 when it is absent, and the
						' selection is set again after the built-ins are created.
						MappingComboBox.SelectedIndex = MappingComboBox.FindStringExact(Strings2.DefaultMappingName)
					End If
				End If

				' Runs when the mappings folder is missing or either built-in profile is not
				' listed. Each missing profile is opened, saved and then listed, so after one
				' successful run both appear.
				If Not (System.IO.Directory.Exists(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.MappingsFolder) = True) Or (MappingComboBox.Items.Contains(Strings2.DefaultMappingName) = False) Or (MappingComboBox.Items.Contains(Strings2.DateMappingName) = False) Then
					Try
						If MappingComboBox.Items.Contains(Strings2.DefaultMappingName) = False Then
							currentMapping = Pelvera.DocKIT.Controls.MappingSettings.Open(Strings2.DefaultMappingName)
							currentMapping.Save()
							MappingComboBox.Items.Add(Strings2.DefaultMappingName)
						End If
						If MappingComboBox.Items.Contains(Strings2.DateMappingName) = False Then
							currentMapping = Pelvera.DocKIT.Controls.MappingSettings.Open(Strings2.DateMappingName)

							' The date profile imports created and modified dates for both files
							' and folders. Each date uses the imported value or the system date,
							' read from the created-date and modified-date column names.
							currentMapping.MetadataSettings.ImportFileCreatedDate = True
							currentMapping.MetadataSettings.ImportFileModifiedDate = True
							currentMapping.MetadataSettings.FileCreatedDateOptions = SystemDateUpdateOptions.ImportedOrSystemDate
							currentMapping.MetadataSettings.FileCreatedDate = Strings2.CreatedDateColumn
							currentMapping.MetadataSettings.AlternateFileCreatedDate = Strings2.DefaultMappingName
							currentMapping.MetadataSettings.FileModifiedDateOptions = SystemDateUpdateOptions.ImportedOrSystemDate
							currentMapping.MetadataSettings.FileModifiedDate = Strings2.ModifiedDateColumn
							currentMapping.MetadataSettings.AlternateFileModifiedDate = Strings2.DefaultMappingName
							'Folders
							currentMapping.MetadataSettings.ImportFolderCreatedDate = True
							currentMapping.MetadataSettings.ImportFolderModifiedDate = True
							currentMapping.MetadataSettings.FolderCreatedDateOptions = SystemDateUpdateOptions.ImportedOrSystemDate
							currentMapping.MetadataSettings.FolderCreatedDate = Strings2.CreatedDateColumn
							currentMapping.MetadataSettings.AlternateFolderCreatedDate = Strings2.DefaultMappingName
							currentMapping.MetadataSettings.FolderModifiedDateOptions = SystemDateUpdateOptions.ImportedOrSystemDate
							currentMapping.MetadataSettings.FolderModifiedDate = Strings2.ModifiedDateColumn
							currentMapping.MetadataSettings.AlternateFolderModifiedDate = Strings2.DefaultMappingName

							currentMapping.Save()
							MappingComboBox.Items.Add(Strings2.DateMappingName)
						End If
						' After creation, the default profile becomes the selection.
						MappingComboBox.SelectedIndex = MappingComboBox.FindStringExact(Strings2.DefaultMappingName)
					Catch ex As Exception
						' Creation failures are logged on their own, so profiles already listed
						' stay usable.
						LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.TaskLogSource, Strings2.CreateMappingsLogMessage, ex.Message)
					End Try
				End If

			Catch ex As Exception
				LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.TaskLogSource, Strings2.LoadTaskLogMessage, ex.Message)
			Finally

				' The busy state is cleared in Finally, so a failed load never leaves the loader
				' busy.
				loader.SetBusy(False)
			End Try

		ElseIf taskName = Strings2.LoadListsTaskName Then
			Try
				loader.SetStatusText(Strings2.LoadingStatusText)
				loader.SetBusy(True)

				' The registry supplies the column names offered for both break combos.
				Dim registry As New ApplicationHost.MappingRegistry()
				' Each combo gets the none entry first, which keeps index 0 meaning "no selection"
				' for Update and UpdateView.
				DateComboBox.Items.Clear()
				DateComboBox.Items.Add(Strings2.NoneItemText)
				NameComboBox.Items.Clear()
				NameComboBox.Items.Add(Strings2.NoneItemText)
				FolderComboBox.Items.Clear()
				FolderComboBox.Items.Add(Strings2.NoneItemText)
				FirstRowComboBox.Items.Clear()
				FirstRowComboBox.Items.Add(Strings2.NoneItemText)
				SecondRowComboBox.Items.Clear()
				SecondRowComboBox.Items.Add(Strings2.NoneItemText)

				If System.IO.Directory.Exists(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.DateListsFolder) Then
					Dim entries As String() = System.IO.Directory.GetFiles(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.DateListsFolder)
					If entries.Length > 0 Then
						Dim filePath As String
						For Each filePath In entries
							Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(filePath)
							' Items are file names with the list extension removed. A file named X
							' plus the extension appears as X. Replace removes that text wherever
							' it occurs in the name.
							DateComboBox.Items.Add(fileInfo.Name.Replace(Strings2.ListFileExtension, ""))
						Next
					End If
				End If

				If System.IO.Directory.Exists(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.NameListsFolder) Then
					Dim entries As String() = System.IO.Directory.GetFiles(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.NameListsFolder)
					If entries.Length > 0 Then
						Dim filePath As String
						For Each filePath In entries
							Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(filePath)
							NameComboBox.Items.Add(fileInfo.Name.Replace(Strings2.ListFileExtension, ""))
						Next
					End If
				End If

				If System.IO.Directory.Exists(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.FolderListsFolder) Then
					Dim entries As String() = System.IO.Directory.GetFiles(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.FolderListsFolder)
					If entries.Length > 0 Then
						Dim filePath As String
						For Each filePath In entries
							Dim fileInfo As System.IO.FileInfo = New System.IO.FileInfo(filePath)
							FolderComboBox.Items.Add(fileInfo.Name.Replace(Strings2.ListFileExtension, ""))
						Next
					End If
				End If

				' Both break combos receive the same registry columns, in the same order, after
				' the none entry.
				If Not registry Is Nothing Then
					For Each columnName As String In registry.GetColumnNames()
						SecondRowComboBox.Items.Add(columnName)
						FirstRowComboBox.Items.Add(columnName)
					Next
				End If
			Catch ex As Exception
				LoggerProvider.LogManager.GetInstance().WriteToLog(Strings2.TaskLogSource, Strings2.LoadTaskLogMessage, ex.Message)
			Finally
				' Selections are reset to none even on failure. Callers must reapply saved choices
				' afterwards, as UpdateView and MappingSettingsButton_Click do.
				DateComboBox.SelectedIndex = 0
				NameComboBox.SelectedIndex = 0
				FolderComboBox.SelectedIndex = 0
				FirstRowComboBox.SelectedIndex = 0
				SecondRowComboBox.SelectedIndex = 0
				loader.SetBusy(False)
			End Try
		End If
	End Sub

	''' <summary>
	''' These combos are also handled by Selection_Changed; this handler additionally clears every
	''' error marker.
	''' </summary>
	Private Sub BreakColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SecondRowComboBox.SelectedIndexChanged, FirstRowComboBox.SelectedIndexChanged
		ClearErrors()
		IsModified = True
	End Sub

	''' <summary>
	''' Both text boxes are refreshed whichever check box changed. Each box is enabled only while
	''' its own check box is checked.
	''' </summary>
	Private Sub BreakOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FirstRowCheckBox.CheckedChanged, SecondRowCheckBox.CheckedChanged
		FirstRowTextBox.Enabled = FirstRowCheckBox.Checked
		SecondRowTextBox.Enabled = SecondRowCheckBox.Checked
		IsModified = True
	End Sub

	Private Sub CountTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SecondRowTextBox.KeyPress, FirstRowTextBox.KeyPress
		' Only digits and control keys such as Backspace are typed in. Text set any other way,
		' such as a paste, bypasses this filter, so validation still parses the text.
		If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then e.Handled = True
	End Sub

	Private Sub CountTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FirstRowTextBox.TextChanged, SecondRowTextBox.TextChanged
		ClearErrors()
		IsModified = True
	End Sub

	''' <summary>
	''' Checks the first count, then the second only if the first passed, so at most one message
	''' appears. Text that fails to convert, such as an empty box, counts as invalid, and focus and
	''' selection move to the failing box.
	''' </summary>
	Private Function ValidateCounts() As Boolean
		ValidateCounts = True
		If FirstRowCheckBox.Checked Then
			Try
				' Reset before parsing, so a failed conversion leaves 0 rather than an older
				' value.
				firstRowCount = 0
				firstRowCount = Convert.ToInt32(FirstRowTextBox.Text)
				' The valid range is 1 to 128. "0" gives the invalid message and "129" gives the
				' limit message.
				If firstRowCount <= 0 Then
					ShowError(FirstRowTextBox, Strings2.InvalidFirstRowCountMessage)
					ValidateCounts = False
				ElseIf firstRowCount > 128 Then
					ShowError(FirstRowTextBox, Strings2.CountLimitMessage)
					ValidateCounts = False
				End If
			Catch ex As Exception
				ShowError(FirstRowTextBox, Strings2.InvalidFirstRowCountMessage)
				ValidateCounts = False
			Finally
				If ValidateCounts = False Then
					FirstRowTextBox.Focus()
					FirstRowTextBox.SelectAll()
				End If
			End Try
		End If

		If ValidateCounts = True AndAlso SecondRowCheckBox.Checked Then
			Try
				secondRowCount = 0
				secondRowCount = Convert.ToInt32(SecondRowTextBox.Text)
				If secondRowCount <= 0 Then
					ShowError(SecondRowTextBox, Strings2.InvalidSecondRowCountMessage)
					ValidateCounts = False
				ElseIf secondRowCount > 128 Then
					ShowError(SecondRowTextBox, Strings2.CountLimitMessage)
					ValidateCounts = False
				End If
			Catch ex As Exception
				ShowError(SecondRowTextBox, Strings2.InvalidSecondRowCountMessage)
				ValidateCounts = False
			Finally
				If ValidateCounts = False Then
					SecondRowTextBox.Focus()
					SecondRowTextBox.SelectAll()
				End If
			End Try
		End If

	End Function

	''' <summary>
	''' Returns an empty string when the text converts to a value from 1 to 128, otherwise an error
	''' message. Unlike ValidateCounts, it neither shows errors nor moves focus. Empty text makes
	''' Convert.ToInt32 throw, which yields the invalid-count message.
	''' </summary>
	Private Function GetCountError(ByVal countBox As TextBox) As String
		Try
			firstRowCount = Convert.ToInt32(countBox.Text)
			If firstRowCount <= 0 Then
				Return Strings2.InvalidCountMessage
			ElseIf firstRowCount > 128 Then
				Return Strings2.CountLimitMessage
			End If
			Return ""
		Catch ex As Exception
			Return Strings2.InvalidCountMessage
		End Try
	End Function

	''' <summary>
	''' Remembers the visible text of all six combos and opens the mapping settings dialog. It then
	''' reloads both lists and restores each earlier choice by exact text.
	''' </summary>
	Private Sub MappingSettingsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MappingSettingsButton.Click
		Dim mappingName As String = MappingComboBox.Text
		Dim dateList As String = DateComboBox.Text
		Dim nameList As String = NameComboBox.Text
		Dim folderList As String = FolderComboBox.Text
		Dim secondColumn As String = SecondRowComboBox.Text
		Dim firstColumn As String = FirstRowComboBox.Text

		Dim settingsDialog As New ActivityExport.MetadataMappingForm(True)
		settingsDialog.ShowDialog(Me)
		loader.Run(Me, Strings2.LoadMappingsTaskName, Nothing)
		loader.Run(Me, Strings2.LoadListsTaskName, Nothing)

		' A profile that no longer exists leaves no selection and marks the combo. The other
		' combos fall back to none.
		MappingComboBox.SelectedIndex = MappingComboBox.FindStringExact(mappingName)
		If MappingComboBox.SelectedIndex = -1 Then
			ShowError(MappingComboBox, "")
		End If
		DateComboBox.SelectedIndex = DateComboBox.FindStringExact(dateList)
		If DateComboBox.SelectedIndex = -1 Then
			DateComboBox.SelectedIndex = 0
		End If
		NameComboBox.SelectedIndex = NameComboBox.FindStringExact(nameList)
		If NameComboBox.SelectedIndex = -1 Then
			NameComboBox.SelectedIndex = 0
		End If
		FolderComboBox.SelectedIndex = FolderComboBox.FindStringExact(folderList)
		If FolderComboBox.SelectedIndex = -1 Then
			FolderComboBox.SelectedIndex = 0
		End If
		SecondRowComboBox.SelectedIndex = SecondRowComboBox.FindStringExact(secondColumn)
		If SecondRowComboBox.SelectedIndex = -1 Then
			SecondRowComboBox.SelectedIndex = 0
		End If
		FirstRowComboBox.SelectedIndex = FirstRowComboBox.FindStringExact(firstColumn)
		If FirstRowComboBox.SelectedIndex = -1 Then
			FirstRowComboBox.SelectedIndex = 0
		End If
	End Sub

	Private Sub ModeRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StandardModeRadio.CheckedChanged, AdvancedModeRadio.CheckedChanged
		IsModified = True
	End Sub

	''' <summary>
	''' With no selection, the preview is hidden and nothing is opened.
	''' </summary>
	Private Sub MappingComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MappingComboBox.SelectedIndexChanged
		If MappingComboBox.SelectedItem Is Nothing Then
			PreviewButton.Visible = False
			IsModified = True
			Return
		End If
		Dim mappingName As String = MappingComboBox.SelectedItem.ToString
		currentMapping = Pelvera.DocKIT.Controls.MappingSettings.Open(MappingComboBox.SelectedItem.ToString)
		Dim mappingData As System.Data.DataSet = currentMapping.GetMappingData()
		' The preview is offered only when the profile's mapping file exists on disk and its data
		' holds at least one table.
		PreviewButton.Visible = (System.IO.File.Exists(ApplicationHost.AppDirectories.GetDataFolder() & Strings2.MappingFolderPrefix & mappingName & Strings2.MappingFileName) And mappingData.Tables.Count > 0)
		IsModified = True
	End Sub

	Private Sub Selection_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles FolderComboBox.SelectedIndexChanged, NameComboBox.SelectedIndexChanged, DateComboBox.SelectedIndexChanged, FirstRowComboBox.SelectedIndexChanged, SecondRowComboBox.SelectedIndexChanged
		IsModified = True
	End Sub

	Private Sub PreviewButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PreviewButton.Click
		' Reopens the profile instead of using currentMapping, and shows the preview with the
		' wizard context only when a table exists.
		Dim settings As Pelvera.DocKIT.Controls.MappingSettings = Pelvera.DocKIT.Controls.MappingSettings.Open(MappingComboBox.SelectedItem.ToString)
		Dim mappingData As System.Data.DataSet = settings.GetMappingData()
		If mappingData.Tables.Count > 0 Then
			Dim preview As Dialogs.PreviewForm = New Dialogs.PreviewForm(context, mappingData)
			preview.ShowDialog(Me)
		End If
	End Sub

	''' <summary>
	''' Marks the control and also shows a modal message box titled with the caption of the form
	''' that holds the control.
	''' </summary>
	Protected Sub ShowError(ByVal target As Control, ByVal message As String)
		Validator.SetIconAlignment(target, ErrorIconAlignment.MiddleRight)
		Validator.SetError(target, message)
		MessageBox.Show(message, target.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
	End Sub

	Protected Sub ClearControlError(ByVal target As Control)
		Validator.SetError(target, "")
	End Sub

	Protected Function GetControlError(ByVal target As Control) As String
		Return Validator.GetError(target)
	End Function

	''' <summary>
	''' Removes the markers from every control at once, not just the one being edited.
	''' </summary>
	Protected Sub ClearErrors()
		Validator.Clear()
	End Sub

End Class
End Namespace
