' Shows and edits a task's export options for files that already exist at the destination, for
' files checked out by a user, and for check-in comments. The constructor receives the shared
' TaskSettings. Load copies its FileOptions into radio buttons, then sets which controls are
' enabled, then fills the lookup-column list. Save writes the checked radios back into the same
' object, and the event handlers keep dependent controls enabled in step with the choices. Errors
' in Load and Save are logged and swallowed, and the base Load or Save always runs afterwards.
Imports ApplicationServices
Imports WizardFramework

Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.Model
' The task's comment options (018's FileOptions.CheckInCommentOption); 035 holds a type of the same name.
Imports CheckInCommentOptions = Pelvera.XPlica.Exporting.Model.CheckInCommentOptions

Imports Pelvera.Office.Application.TasksManagement.Model.Actions
Imports Pelvera.Office.Application.UI
Imports Pelvera.Office.SharePoint.Remoting

Namespace App.Export.Ui
	Partial Friend Class CheckInOptionsPage
		Inherits WizardPageBase
		Implements INavigationView

		''' <summary>
		''' Settings object that Load reads and Save writes through its FileOptions; the handlers
		''' and helpers also consult it.
		''' </summary>
		Private currentSettings As TaskSettings

		Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
			MyBase.New(viewName)
			Me.currentSettings = settings

			'This call is required by the Windows Form Designer.
			InitializeComponent()

			'Add any initialization after the InitializeComponent() call.

		End Sub

#Region " INavigationView Interface Members "

		Public ReadOnly Property SupportsCancel() As Boolean Implements INavigationView.SupportsCancel
			Get
				Return True
			End Get
		End Property

		Public ReadOnly Property SupportsFinish() As Boolean Implements INavigationView.SupportsFinish
			Get
				' Finish is offered only when the navigator has no next view; for example, an
				' empty NextViewName makes SupportsFinish True and SupportsNext False.
				Return (Me.Navigator.NextViewName = String.Empty)
			End Get
		End Property
		Public ReadOnly Property SupportsBack() As Boolean Implements INavigationView.SupportsBack
			Get
				Return (Me.Navigator.PreviousViewName <> String.Empty)
			End Get
		End Property

		Public ReadOnly Property SupportsNext() As Boolean Implements INavigationView.SupportsNext
			Get
				Return (Me.Navigator.NextViewName <> String.Empty)
			End Get
		End Property

		''' <summary>
		''' Moving back from this page does not trigger validation.
		''' </summary>
		Public ReadOnly Property ValidateOnBack() As Boolean Implements INavigationView.ValidateOnBack
			Get
				Return False
			End Get
		End Property

		Public Overrides Sub Load() Implements INavigationView.Load

			Try
				' The active window is owned by this page only while loading; the Finally block
				' clears the owner again.
				ControlHost.ActiveWindow.SetOwner(Me.Handle)

				' The ask radio is usable only for the AllVersionsAsSingleUnit version type, but a
				' stored CreateNewVersions still checks it below even when it is disabled.
				Me.AskExistingRadio.Enabled = currentSettings.FileOptions.VersionType = FileOptions.ExportVersionType.AllVersionsAsSingleUnit


				' Stored option to radio mapping: Append to OverwriteRadio, Overwrite to
				' KeepExistingRadio, SkipFile to MergeExistingRadio, CreateNewVersions to
				' AskExistingRadio; Save reverses the same pairs, so both must change together. A
				' value outside these leaves no radio checked.
				Select Case currentSettings.FileOptions.Option
					Case FileOptions.ExistingFileSettingsOptions.Append
						OverwriteRadio.Checked = True

					Case FileOptions.ExistingFileSettingsOptions.Overwrite
						KeepExistingRadio.Checked = True

					Case FileOptions.ExistingFileSettingsOptions.SkipFile
						MergeExistingRadio.Checked = True

					Case FileOptions.ExistingFileSettingsOptions.CreateNewVersions
						AskExistingRadio.Checked = True
				End Select

				Select Case currentSettings.FileOptions.UserCheckedOutAction
					Case FileOptions.CheckedOutUserOptions.Leave
						CheckedOutCheckInRadio.Checked = True

					Case FileOptions.CheckedOutUserOptions.Remove
						CheckedOutUndoRadio.Checked = True

					Case FileOptions.CheckedOutUserOptions.Discard
						CheckedOutSkipRadio.Checked = True

				End Select

				' Only UseMacros puts the stored text back into the text box; for UseLookupColumn
				' the stored column name is reselected later by LoadLookupColumns.
				Select Case currentSettings.FileOptions.CheckInCommentOption
					Case CheckInCommentOptions.UseDefaultComments
						ClearCommentRadio.Checked = True

					Case CheckInCommentOptions.UseLookupColumn
						ColumnCommentRadio.Checked = True

					Case CheckInCommentOptions.UseSpecifiedComment
						EmptyCommentRadio.Checked = True

					Case CheckInCommentOptions.UseMacros
						CustomCommentRadio.Checked = True
						CommentTextBox.Text = currentSettings.FileOptions.CheckInComments
				End Select

				' Runs after the radios are set because it reads ColumnCommentRadio.Checked as
				' well as the stored options.
				UpdateControlStates()

				LoadLookupColumns()

			Catch ex As Exception
				' The failure is logged but not rethrown, so the page still opens with whatever
				' was set before the error.
				AppHost.Logger.WriteToLog("CheckInOptionsPage", XPlicaMessages.XPLICA_500_200, ex.Message)
			Finally
				ControlHost.ActiveWindow.SetOwner(IntPtr.Zero)
				' The base Load runs even when loading failed.
				MyBase.Load()
			End Try

		End Sub

		Public Overrides Sub Save() Implements INavigationView.Save

			Try
				' Only when neither OverwriteRadio nor KeepExistingRadio is checked does the Else
				' branch run; that is also the only path that saves the checked-out action, so
				' otherwise the previous UserCheckedOutAction is kept.
				If OverwriteRadio.Checked Then
					currentSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Append

				ElseIf KeepExistingRadio.Checked Then
					currentSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.Overwrite

				Else

					If AskExistingRadio.Checked Then
						currentSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.CreateNewVersions
					ElseIf MergeExistingRadio.Checked Then
						currentSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.SkipFile
					End If

					If CheckedOutCheckInRadio.Checked Then
						currentSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Leave
					ElseIf CheckedOutUndoRadio.Checked Then
						currentSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Remove
					ElseIf CheckedOutSkipRadio.Checked Then
						currentSettings.FileOptions.UserCheckedOutAction = FileOptions.CheckedOutUserOptions.Discard
					End If

				End If

				' UseLookupColumn stores the combo text, which is "<Select>" when no column was
				' picked; UseDefaultComments and UseSpecifiedComment both store an empty comment.
				If ClearCommentRadio.Checked Then
					currentSettings.FileOptions.CheckInCommentOption = CheckInCommentOptions.UseDefaultComments
					currentSettings.FileOptions.CheckInComments = String.Empty

				ElseIf ColumnCommentRadio.Checked Then
					currentSettings.FileOptions.CheckInCommentOption = CheckInCommentOptions.UseLookupColumn
					currentSettings.FileOptions.CheckInComments = LookupColumnComboBox.Text

				ElseIf CustomCommentRadio.Checked Then
					currentSettings.FileOptions.CheckInCommentOption = CheckInCommentOptions.UseMacros
					currentSettings.FileOptions.CheckInComments = CommentTextBox.Text

				ElseIf EmptyCommentRadio.Checked Then
					currentSettings.FileOptions.CheckInCommentOption = CheckInCommentOptions.UseSpecifiedComment
					currentSettings.FileOptions.CheckInComments = String.Empty

				End If


			Catch ex As Exception
				AppHost.Logger.WriteToLog("CheckInOptionsPage", XPlicaMessages.XPLICA_500_203, ex.Message)
			Finally
				' The base Save runs even if writing the settings failed.
				MyBase.Save()
			End Try

		End Sub

#End Region


#Region " Events "

		''' <summary>
		''' Shared by all four existing-file radios; the checked-out panel follows the same
		''' Merge-or-Ask rule as UpdateControlStates, and any change marks the page dirty.
		''' </summary>
		Private Sub ExistingFileOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OverwriteRadio.CheckedChanged, KeepExistingRadio.CheckedChanged, MergeExistingRadio.CheckedChanged, AskExistingRadio.CheckedChanged
			RefreshNavigation()
			CheckedOutPanel.Enabled = MergeExistingRadio.Checked Or AskExistingRadio.Checked

			IsDirty = True
		End Sub

		Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BrowseButton.Click
			' Declared outside the Try so the Finally block can dispose the dialog.
			Dim oInsertMacroFieldDialog As FieldEditorDialog = Nothing
			Dim macroValues As Dictionary(Of String, String)
			Try
				macroValues = New Dictionary(Of String, String)
				' The site macro key is always added; a null or empty SiteId maps to the
				' EMPTY_STRING constant.
				If (Not String.IsNullOrEmpty(currentSettings.SiteId)) Then
					macroValues.Add(XPlicaMessages.SYSTEM_MACRO_SITE_ID, currentSettings.SiteId)
				Else
					macroValues.Add(XPlicaMessages.SYSTEM_MACRO_SITE_ID, XPlicaMessages.EMPTY_STRING)

				End If
				' The date-time macro value is the local time when the dialog opens, formatted
				' with COMPLETE_DATE_TIME.
				macroValues.Add(XPlicaMessages.SYSTEM_MACRO_DATE_TIME, DateTime.Now.ToString(XPlicaMessages.COMPLETE_DATE_TIME))

				' The dialog starts from the current comment with its surrounding whitespace
				' trimmed.
				oInsertMacroFieldDialog = New FieldEditorDialog(XPlicaMessages.EXPORT_FILE_CHECK_IN_COMMENTS_TEXT, CommentTextBox.Text.Trim(), macroValues)
				oInsertMacroFieldDialog.setAllowCustomMacrosValue(True)
				oInsertMacroFieldDialog.Text = XPlicaMessages.XPLICA_MACROS
				oInsertMacroFieldDialog.SetDocumentSystemMacros(XPlicaMessages.EXPORT_FILE_CHECK_IN_COMMENTS_TEXT_DGLMT_MESSAGE, XPlicaMessages.TASK_PROPERTY_MACROS_TOOLTIPS)
				oInsertMacroFieldDialog.setFieldParenthesisOption(Pelvera.Office.Application.UI.MacroFieldParenthesis.http)

				' Only OK replaces the comment; any other result leaves the text box unchanged.
				If oInsertMacroFieldDialog.ShowDialog() = DialogResult.OK Then
					CommentTextBox.Text = oInsertMacroFieldDialog.SelectedMacroString()
				End If

			Catch ex As System.Exception
				AppHost.Logger.WriteToLog("CheckInOptionsPage", "BrowseButton", ex.Message)
			Finally
				macroValues = Nothing
				If Not oInsertMacroFieldDialog Is Nothing Then
					oInsertMacroFieldDialog.Dispose()
					oInsertMacroFieldDialog = Nothing
				End If
			End Try
		End Sub

		''' <summary>
		''' Each comment option enables only its own input controls; unlike the existing-file
		''' handler, this does not set IsDirty.
		''' </summary>
		Private Sub CommentOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EmptyCommentRadio.CheckedChanged, ColumnCommentRadio.CheckedChanged, ClearCommentRadio.CheckedChanged, CustomCommentRadio.CheckedChanged
			LookupColumnComboBox.Enabled = ColumnCommentRadio.Checked
			CommentTextBox.Enabled = CustomCommentRadio.Checked
			BrowseButton.Enabled = CustomCommentRadio.Checked
		End Sub

#End Region

#Region " Helper Methods"

		Private Sub UpdateControlStates()
			Dim bMetadataLoaded As Boolean

			' Uses the stored options, not the radios: SkipFile and CreateNewVersions correspond
			' to MergeExistingRadio and AskExistingRadio.
			Dim bEnableMetadata As Boolean = (currentSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.SkipFile) Or (currentSettings.FileOptions.Option = FileOptions.ExistingFileSettingsOptions.CreateNewVersions)
			CheckedOutPanel.Enabled = bEnableMetadata
			CheckedOutPanel.Enabled = bEnableMetadata
			' The column-comment option needs a metadata file path, and the combo also needs that
			' radio to be checked.
			bMetadataLoaded = (Not String.IsNullOrEmpty(currentSettings.Lookup.MetadataFile))
			ColumnCommentRadio.Enabled = bMetadataLoaded
			LookupColumnComboBox.Enabled = bMetadataLoaded And ColumnCommentRadio.Checked
		End Sub

		Private Sub LoadLookupColumns()
			Dim currentColumn As DataColumn

			LookupColumnComboBox.Items.Clear()
			' The placeholder sits at index 0 and serves as the fallback selection in
			' SelectComboItem.
			LookupColumnComboBox.Items.Add("<Select>")

			Try
				' Columns are listed only when a metadata file is set and the content table has
				' columns; three columns are excluded by comparing the lower-cased column name
				' with constants.
				If (Not String.IsNullOrEmpty(currentSettings.Lookup.MetadataFile) AndAlso currentSettings.Lookup.ContentTable IsNot Nothing AndAlso currentSettings.Lookup.ContentTable.Columns.Count > 0) Then
					For Each currentColumn In currentSettings.Lookup.ContentTable.Columns
						If (currentColumn.ColumnName.ToLower() <> XPlicaMessages.CORE_WEB_URL_STRING And currentColumn.ColumnName.ToLower() <> XPlicaMessages.COLUMN_SPEC_FILE_PATH_COLUMN And currentColumn.ColumnName.ToLower() <> XPlicaMessages.STRING_COL_FORMUALS) Then
							LookupColumnComboBox.Items.Add(currentColumn.ColumnName)
						End If
					Next
				End If
				' Runs even when no columns were added, so the placeholder is then selected.
				SelectComboItem(LookupColumnComboBox, currentSettings.FileOptions.CheckInComments)

			Catch ex As Exception
				AppHost.Logger.WriteToLog("CheckInOptionsPage", XPlicaMessages.COMBOBOX_INIT_FAILURE, ex.Message)
			End Try

		End Sub

		Private Sub SelectComboItem(ByVal comboBox As ComboBox, ByVal itemText As String)
			Try
				' FindStringExact ignores case; for example, a stored "Title" that is not in the
				' list gives -1, which becomes index 0, the placeholder.
				Dim selectedIndex As Integer = comboBox.FindStringExact(itemText)

				If (selectedIndex < 0) Then
					selectedIndex = 0
				End If

				' Guards against setting an index on an empty list.
				If comboBox.Items.Count > 0 Then
					comboBox.SelectedIndex = selectedIndex
				End If

			Catch ex As System.Exception
				AppHost.Logger.WriteToLog(XPlicaMessages.STRING_COL_PATH_FORMULA, XPlicaMessages.STRING_EC_COL_NAME, ex.Message)
			End Try
		End Sub

#End Region

	End Class
End Namespace
