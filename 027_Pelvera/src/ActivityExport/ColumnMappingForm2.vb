' A Windows Forms dialog that maps one SharePoint destination column to a source: a metadata file
' field, a file system value, a special folder, a file property, a specific value or a formula.
' Each finished mapping goes to the host through mappingHost.ModifyListView. On load it fills the
' source-type list, loads the column manager settings and shows the saved favorites. Changing the
' source type decides which single input control is shown. The Set button rejects destinations
' that are already mapped or reserved, validates the visible input, sends the mapping to the host,
' saves favorites and resets the form. The fields sourceValue and alternateValue carry values
' between handlers, and the source-type handler clears sourceValue when it finishes, so whatever
' needs that value must set it before the source type changes.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Controls

Namespace ActivityExport
Public Class ColumnMappingForm2

	Private reservedColumns As New List(Of String)
	''' <summary>
	''' Passed to LibraryBrowserForm before each browse and read back after OK, so the next browse
	''' opens on the same list.
	''' </summary>
	Private listName As Integer = 0
	''' <summary>
	''' Receives the credentials chosen in the last successful browse; initialCredentials is what is
	''' handed to the browser's constructor.
	''' </summary>
	Private credentials As System.Net.ICredentials
	Private initialCredentials As System.Net.ICredentials
	''' <summary>
	''' Reset to False in the Set handler's Finally block.
	''' </summary>
	Private isSetting As Boolean

	Private metadataDataSet As New DataSet

	''' <summary>
	''' Display names; the constructor puts five of them into reservedColumns, and Set refuses any
	''' destination whose name matches one of those five.
	''' </summary>
	Private Const SharePointDefaultText As String = "SharePoint Default"
	Private Const MetadataFileText As String = "Metadata File"
	Private Const FilePropertiesText As String = "File Properties"
	Private Const FileSystemText As String = "File System"
	Private Const CustomPropertyText As String = "Custom Property"
	Private Const SpecificValueText As String = "Specific Value"
	Private Const UseFunctionText As String = "Use Function"
	Private Const UseAsInDestinationText As String = "Use as in destination"
	''' <summary>
	''' Serves two purposes: before a source-type change it holds the value to preselect in the
	''' rebuilt list, and after Set it holds the value sent to the host.
	''' </summary>
	Private sourceValue As String = String.Empty
	Private destinationColumn As String = String.Empty
	Private siteUrl As String = String.Empty
	Private sourceType As String = String.Empty
	''' <summary>
	''' Holds "Default" when the SharePoint default option is chosen, otherwise the text typed in
	''' txtDefault.
	''' </summary>
	Private alternateValue As String = String.Empty
	Private optionFlag1 As Boolean
	Private optionFlag2 As Boolean
	''' <summary>
	''' Kept in step with the two default radio buttons by their CheckedChanged handlers.
	''' </summary>
	Private useSharePointDefault As Boolean
	''' <summary>
	''' Besides DoSelect and ModifyListView, this host is cast to IFormComponents to read an
	''' existing mapping; a host that lacks that interface makes the cast throw, and the surrounding
	''' Catch logs it.
	''' </summary>
	Private mappingHost As AppEnvironmentHost.IMappingHost
	''' <summary>
	''' Created in the Load handler; Set dereferences it, so Set depends on Load having run.
	''' </summary>
	Private columnSettings As ColumnManagerSettings
	Private userName As String = String.Empty
	Private isFederatedAuthenticatedSite As Boolean = False
	Private extraValue As String = String.Empty
	Private metadataTable As DataTable
	Private pendingText As String

	Public Sub New(ByVal _ShowMetadaDialogUI As AppEnvironmentHost.IMappingHost)
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.


		mappingHost = _ShowMetadaDialogUI

		' Set compares against these names ignoring case, so "specific value" is rejected as well.
		reservedColumns.AddRange(New String() {SharePointDefaultText, SpecificValueText, CustomPropertyText, UseFunctionText, UseAsInDestinationText})

	End Sub



	''' <summary>
	''' Requires a destination column first, because FormulaDialog is built from the current source
	''' text and that destination.
	''' </summary>
	Private Sub FunctionButton_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FunctionButton.Click
		Dim frm As FormulaDialog
		Try
			If String.IsNullOrEmpty(Cbodestination.Text) = False Then

				frm = New FormulaDialog(txtSource.Text, Cbodestination.Text)
				If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
					' TrimStart drops every leading '=', so "==LEFT(x)" is stored as "LEFT(x)".
					txtSource.Text = frm.Formula.TrimStart(New Char() {"="c})
				End If
				frm.Dispose()
			Else
				MessageBox.Show("Select SharePoint Column to which data needs to be archived")
			End If
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "FunctionButton_Click", ex.Message)
		End Try

	End Sub

	''' <summary>
	''' Works in two passes: the Select Case fills lists and sets visibility for the chosen type,
	''' then the code after it recomputes visibility for all types. The final layout therefore
	''' depends on both passes.
	''' </summary>
	Private Sub CbosourceType_selectedindexChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles CbosourceType.SelectedIndexChanged
		Dim Source_type As String
		Dim destination As String
		Try

			Try
				Source_type = CbosourceType.SelectedItem.ToString
				destination = Cbodestination.Text.Trim
				Select Case Source_type
					Case ValueFromFileSystem

						BindDestinationCtrl()
						CboSource.Visible = True
						txtSource.Visible = False
						CboMetadataSource.Visible = False
						SpecifyDateTimePicker.Visible = False
					Case Metadata_File
						BindDestinationCtrl()
						CboSource.Visible = False
						CboMetadataSource.Visible = True
						txtSource.Visible = False
						SpecifyDateTimePicker.Visible = False
					Case Insert_Specific_value


						txtSource.ReadOnly = False
						CboMetadataSource.Visible = False

						' A Modified By destination takes one of a fixed set of user roles;
						' FindString matches by prefix, so the saved sourceValue is selected again
						' when it starts one of the items.
						If String.Equals(Cbodestination.Text.Trim, ModifiedBy, StringComparison.InvariantCultureIgnoreCase) Then
							CboSource.Visible = True
							txtSource.Visible = False

							CboSource.Items.Clear()
							CboSource.Items.AddRange(New Object() {Editor, Reviewers, Approver, Checkedoutuser, RecentEditor})
							If CboSource.FindString(sourceValue) <> -1 Then
								CboSource.SelectedIndex = CboSource.FindString(sourceValue)
							Else

								CboSource.SelectedIndex = 0

							End If
						ElseIf String.Equals(Cbodestination.Text.Trim, FileSize, StringComparison.InvariantCultureIgnoreCase) Then
							CboSource.Visible = False
							' "In KB" and ".doc" are not wrapped in braces, so the Enter handler
							' keeps them and ValidateMapping accepts them as real input.
							txtSource.Text = "In KB"

						ElseIf String.Equals(Cbodestination.Text.Trim, FileExtension, StringComparison.InvariantCultureIgnoreCase) Then

							CboSource.Visible = False
							txtSource.Text = ".doc"

						ElseIf String.Equals(Cbodestination.Text.Trim, Modified, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Cbodestination.Text.Trim, Created, StringComparison.InvariantCultureIgnoreCase) Then
							CboSource.Visible = False
							txtSource.Visible = False

							' Builds the picker format from the current culture, for example
							' "M/d/yyyy" plus " " plus "h:mm tt" under en-US.
							SpecifyDateTimePicker.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + " " + System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern

						Else
							BindSpecificValueCtrl()
							CboSource.Visible = False
						End If
					Case Insert_Special_Folder
						BindSpecialFolderCtrl()
						CboSource.Visible = False
						CboMetadataSource.Visible = False
						txtSource.Visible = True
					Case UseFunction
						BindUseFunctionCtrl()
						txtSource.Visible = True

						CboSource.Visible = False
						CboMetadataSource.Visible = False
						FunctionButton.Visible = True
					Case File_Properties
						' A Modified or Created destination offers only the name and path; a
						' destination named Specific Value or Custom Property offers only author
						' and last-modified time; any other destination offers all four.
						If String.Equals(destination, Modified, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Cbodestination.Text.Trim, Created, StringComparison.InvariantCultureIgnoreCase) Then

							CboSource.Items.Clear()

							CboSource.Items.AddRange(New String() {FileName, Path})

						ElseIf String.Equals(destination, SpecificValueText, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Cbodestination.Text.Trim, CustomPropertyText, StringComparison.InvariantCultureIgnoreCase) Then

							CboSource.Items.Clear()

							CboSource.Items.AddRange(New String() {Auther, LastModifiedTime})

						Else

							CboSource.Items.Clear()

							CboSource.Items.AddRange(New String() {Auther, LastModifiedTime, FileName, Path})

						End If

						CboSource.Visible = True
						CboMetadataSource.Visible = False
						CboSource.SelectedIndex = 0

					Case "Default"

						CboSource.Items.Clear()
						CboSource.Visible = True
						CboMetadataSource.Visible = False
						CboSource.SelectedIndex = 0


				End Select

				' For Specific Value the default panel is disabled. The date picker appears only
				' for Modified or Created, and the macro builder only when no list or picker is
				' shown and the destination is FolderPath or FileSize.
				If String.Equals(Source_type, Insert_Specific_value, StringComparison.InvariantCultureIgnoreCase) Then
					pnlDefault.Enabled = False
					SpecifyDateTimePicker.Visible = String.Equals(destination, Modified, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destination, Created, StringComparison.InvariantCultureIgnoreCase)
					ShowMacroBuilderButton.Visible = Not SpecifyDateTimePicker.Visible And Not CboSource.Visible And Not CboMetadataSource.Visible And (String.Equals(destination, FolderPath, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destination, FileSize, StringComparison.InvariantCultureIgnoreCase))
				Else
					pnlDefault.Enabled = Not String.Equals(Source_type, "Default", StringComparison.InvariantCultureIgnoreCase)
					SpecifyDateTimePicker.Visible = False
					ShowMacroBuilderButton.Visible = False
					FunctionButton.Visible = String.Equals(Source_type, UseFunction, StringComparison.InvariantCultureIgnoreCase)
				End If
				' Never shows the combo and the date picker together; the text box then becomes
				' the fallback input when no other input is visible.
				CboSource.Visible = CboSource.Visible And Not SpecifyDateTimePicker.Visible

				txtSource.Visible = Not CboSource.Visible And Not SpecifyDateTimePicker.Visible And Not CboMetadataSource.Visible
				' The "add to favorites" checkbox for metadata appears only while the metadata
				' combo is visible.
				metadatafavorite.Visible = CboMetadataSource.Visible
				FunctionButton.Visible = String.Equals(Source_type, UseFunction, StringComparison.InvariantCultureIgnoreCase)
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "CbosourceType_selectedindexChange", ex.Message)
			End Try
		Finally
			' Clears sourceValue after every type change, so a preselection value can be used only
			' once.
			sourceValue = ""
			metadataTable = Nothing
		End Try
	End Sub
	''' <summary>
	''' Reacts only when this button becomes checked; the CheckedChanged event for the button being
	''' unchecked is ignored here and in the handler below.
	''' </summary>
	Private Sub optuseSharepointDefault_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optuseSharepointDefault.CheckedChanged
		If (optuseSharepointDefault.Checked = True) Then
			txtDefault.Enabled = False
			useSharePointDefault = True
		End If
	End Sub

	Private Sub optUsethisValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUsethisValue.CheckedChanged
		If (optUsethisValue.Checked = True) Then
			txtDefault.Enabled = True
			useSharePointDefault = False
		End If
	End Sub

	''' <summary>
	''' Text wrapped in braces is a gray placeholder such as "{Type specific value here}"; entering
	''' the box clears it and restores black text.
	''' </summary>
	Private Sub FileName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSource.Enter
		If txtSource.Text.Trim.EndsWith("}") And txtSource.Text.Trim.StartsWith("{") Then
			txtSource.Text = ""

			txtSource.ForeColor = Color.Black
		End If
	End Sub

	Private Sub FileName_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
		If txtSource.Text.Trim.EndsWith("}") And txtSource.Text.Trim.StartsWith("{") Then
			txtSource.Text = ""
			txtSource.ForeColor = Color.Black
		End If
	End Sub


	''' <summary>
	''' Acts only when the source type is File System or Metadata File. File System loads a fixed
	''' column list, and Metadata File puts sourceValue into the editable metadata combo.
	''' </summary>
	Private Sub BindDestinationCtrl()
		Try

			If String.Equals(CbosourceType.SelectedItem.ToString, ValueFromFileSystem, StringComparison.InvariantCultureIgnoreCase) Or _
			String.Equals(CbosourceType.SelectedItem.ToString, Metadata_File, StringComparison.InvariantCultureIgnoreCase) Then
				If String.Equals(CbosourceType.SelectedItem.ToString, ValueFromFileSystem, StringComparison.InvariantCultureIgnoreCase) Then
					CboSource.Visible = True
					txtSource.Visible = False
					CboMetadataSource.Visible = False
					CboSource.Items.Clear()

					CboSource.Items.AddRange(New Object() {"Archival Date", "Created", "Discussion Status", "File Location", "Greeting", "Include Content", "Item Child Count", "Item Has Copy Destinations", "Item Is a Record", "Item Is Checked Out", "Keywords", "Language", "Last Modified", "Location", "Content Type ID ", "Content Type Group", "Item Content Type ", "Item Type ", "Priority ", "Pending Comments", "Project", "Publication Date", "Schedule Start Date ", "URL Name", "Version", "Version Comments", "Web Page Description", "Web Page Keywords", "ContentTypeId", "Editor", Common.AutoCorrectionSharepointColumnName.ArchivalOperationPerformedByUser})


					' Items.Contains matches the whole string exactly; when the saved value is
					' absent, the first column is selected.
					If CboSource.Items.Contains(sourceValue.Trim) Then
						CboSource.SelectedIndex = CboSource.Items.IndexOf(sourceValue.Trim)
					Else
						CboSource.SelectedIndex = 0
					End If
				Else
					CboSource.Visible = False

					txtSource.Visible = False
					CboMetadataSource.Visible = True
					If String.Equals(CbosourceType.SelectedItem.ToString, Metadata_File, StringComparison.InvariantCultureIgnoreCase) Then
						CboMetadataSource.Text = sourceValue
					End If
				End If
			End If

		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "BindDestinationCtrl", ex.Message)
		End Try
	End Sub

	''' <summary>
	''' The gray brace placeholder counts as "no value" in ValidateMapping, so the user must replace
	''' it before Set succeeds.
	''' </summary>
	Private Sub BindSpecificValueCtrl()
		Try
			txtSource.Text = "{Type specific value here}"
			txtSource.ForeColor = Color.Gray


			txtSource.ReadOnly = False
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "BindSpecialFolderCtrl", ex.Message, ex.StackTrace)
		End Try
	End Sub

	Private Sub BindSpecialFolderCtrl()
		Try
			txtSource.Text = "{Type Special Folder here}"
			txtSource.ForeColor = Color.Gray


			txtSource.ReadOnly = False
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "BindSpecialFolderCtrl", ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Read-only so that the text can be filled only through FormulaDialog.
	''' </summary>
	Private Sub BindUseFunctionCtrl()
		Try

			txtSource.Text = ""
			txtSource.ForeColor = Color.Black


			txtSource.ReadOnly = True
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "UseFunctionshow", ex.Message)
		End Try
	End Sub


	''' <summary>
	''' Validate Destination, Source Type and Source Controls before the Set button is pressed
	''' </summary>
	''' <returns></returns>
	Private Function ValidateMapping() As Boolean
		' Checks run in order and only the first failure is reported; an exception is logged and
		' the function ends without a Return, so it yields False.
		Try

			If String.IsNullOrEmpty(Cbodestination.Text.Trim) Then
				MessageBox.Show("Please select a SharePoint column name to map the source content.", "Mandatory Field", MessageBoxButtons.OK, MessageBoxIcon.Information)
				Return False
			End If
			If txtSource.Visible Then
				' An empty text box or one still holding a brace-wrapped placeholder is rejected.
				If String.IsNullOrEmpty(txtSource.Text) Or (txtSource.Text.Trim.StartsWith("{") And txtSource.Text.Trim.EndsWith("}")) Then
					MessageBox.Show("Specify any value to insert in the metadata", Insert_Specific_value, MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return False
				End If

			End If
			If CboMetadataSource.Visible Then
				If String.IsNullOrEmpty(CboMetadataSource.Text.Trim) Then
					MessageBox.Show("Select the required value in the drop down", "Metadata Source", MessageBoxButtons.OK, MessageBoxIcon.Information)
					Return False
				End If
			End If

			Return True
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "required_validation", ex.Message)
		End Try

	End Function

	''' <summary>
	''' Runs in this order: host mapping check, reserved-name check, validation, reading the source
	''' value, sending to the host, updating favorites, saving, refreshing the lists and resetting
	''' the form.
	''' </summary>
	Private Sub setBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetValueButton.Click
		Try
			Dim isMapped As Boolean

			Try
				' A destination the host already has is flagged, and Set stays disabled until the
				' destination text changes, because the TextChanged handler enables it again.
				isMapped = mappingHost.DoSelect(Cbodestination.Text.Trim)
				If isMapped Then

					ErrorProvider1.SetError(Cbodestination, "The metadata is already mapped.")

					SetValueButton.Enabled = False
					Exit Sub
				End If

				If reservedColumns.Contains(Cbodestination.Text.Trim, StringComparer.InvariantCultureIgnoreCase) Then

					ErrorProvider1.SetError(Cbodestination, "The metadata is already mapped.")

					SetValueButton.Enabled = False
					Exit Sub
				End If


				If ValidateMapping() Then

					destinationColumn = Cbodestination.Text
					sourceType = CbosourceType.SelectedItem.ToString
					' The control that holds sourceValue depends on the source type: Specific
					' Value with Created or Modified reads the date picker, for example "3/4/2021
					' 9:15:00 AM" under en-US, and Metadata File reads the metadata combo text.
					If String.Equals(CbosourceType.SelectedItem.ToString, Insert_Specific_value, StringComparison.InvariantCultureIgnoreCase) Then

						If String.Equals(Cbodestination.Text.Trim, ModifiedBy, StringComparison.InvariantCultureIgnoreCase) Then
							sourceValue = CboSource.SelectedItem.ToString

						ElseIf String.Equals(Cbodestination.Text.Trim, Created, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Cbodestination.Text.Trim, Modified, StringComparison.InvariantCultureIgnoreCase) Then

							If String.Equals(CbosourceType.SelectedItem.ToString, Insert_Specific_value, StringComparison.InvariantCultureIgnoreCase) Then
								sourceValue = SpecifyDateTimePicker.Value.ToString
							Else
								sourceValue = txtSource.Text
							End If

						Else
							sourceValue = txtSource.Text
						End If
					ElseIf String.Equals(CbosourceType.SelectedItem.ToString, UseFunction, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(CbosourceType.SelectedItem.ToString, Insert_Special_Folder, StringComparison.InvariantCultureIgnoreCase) Then

						sourceValue = txtSource.Text
					ElseIf String.Equals(CbosourceType.SelectedItem.ToString, Metadata_File, StringComparison.InvariantCultureIgnoreCase) Then
						sourceValue = CboMetadataSource.Text
					Else
						' File System and File Properties both take the selected item of
						' CboSource.
						sourceValue = CboSource.SelectedItem.ToString
					End If

					If useSharePointDefault Then
						alternateValue = "Default"
					Else
						alternateValue = txtDefault.Text
					End If


					ModifyListView()


					' Adds a metadata favorite only when the metadata combo is in use, the box is
					' ticked, and the value is non-empty and not already listed.
					If CboMetadataSource.Visible And metadatafavorite.Checked And Not columnSettings.ColumnManager.MetadataColumns.Contains(sourceValue) And Not String.IsNullOrEmpty(sourceValue) Then
						columnSettings.ColumnManager.MetadataColumns.Add(sourceValue)
					End If
					If sharePointaddtoFavorites.Checked And Not columnSettings.ColumnManager.Columns.Contains(destinationColumn) And Not String.IsNullOrEmpty(destinationColumn) Then
						columnSettings.ColumnManager.Columns.Add(destinationColumn)
					End If
					' Saves settings before SetFavoriteMetadata rebuilds the lists from them, so a
					' newly added favorite appears at once.
					columnSettings.Save()
					SetFavoriteMetadata()

					ResetControls()
				End If

			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "Validate_ModifyFolderMetadatasettings", ex.Message)
			End Try
		Finally
			isSetting = False
			metadataTable = Nothing
		End Try

	End Sub

	''' <summary>
	''' Needs an Owner, because the first line sets the owner's cursor; without one the exception
	''' skips the rest of loading. FormClosing restores the cursor.
	''' </summary>
	Private Sub ShowMetadataSetDialogUI(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			Me.Owner.Cursor = System.Windows.Forms.Cursors.WaitCursor

			CenterOnPrimaryScreen()

			CbosourceType.Items.Clear()
			CbosourceType.Items.AddRange(New Object() {Metadata_File, ValueFromFileSystem, Insert_Special_Folder, File_Properties, Insert_Specific_value, UseFunction})
			' Selecting index 0 runs the source-type handler for Metadata File before the settings
			' below are loaded.
			CbosourceType.SelectedIndex = 0

			columnSettings = ColumnManagerSettings.CreateColumnManagerSettings()
			SetFavoriteMetadata()

		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "load_AddMetadataSettingUI", ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Clears and rebuilds the metadata combo, but only appends to the destination combo, so
	''' columns added by browsing remain; empty and duplicate names are skipped.
	''' </summary>
	Private Sub SetFavoriteMetadata()
		Try
			CboMetadataSource.Items.Clear()
			For Each str As String In columnSettings.ColumnManager.MetadataColumns
				If Not String.IsNullOrEmpty(str) And (CboMetadataSource.Items.Contains(str) = False) Then
					CboMetadataSource.Items.Add(str)
				End If
			Next

			For Each colName As String In columnSettings.ColumnManager.Columns
				If Not String.IsNullOrEmpty(colName) And (Cbodestination.Items.Contains(colName) = False) Then
					Cbodestination.Items.Add(colName)
				End If
			Next
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "setFavoriteMetadata", ex.Message)
		End Try
	End Sub

	Private Sub CenterOnPrimaryScreen()
		Dim horizontalSpace, verticalSpace As Integer
		Dim primaryScreenWidth As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
		Dim primaryScreenHeight As Integer = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
		horizontalSpace = primaryScreenWidth - Me.Width
		verticalSpace = primaryScreenHeight - Me.Height

		' Offsets from the origin by half the spare space: on a 1920×1080 screen with a 600×400
		' form this gives (660, 340). CInt rounds halves to even, so 660.5 becomes 660.
		Me.Location = New System.Drawing.Point(CInt(horizontalSpace / 2), CInt(verticalSpace / 2))
	End Sub

	Private Sub ModifyListView()
		Try

			' The host receives destination, type, value and default, with a final False; any
			' exception from the host is logged.
			mappingHost.ModifyListView(destinationColumn, sourceType, sourceValue, alternateValue, False)

		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "ModifyListView", ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Clearing the destination raises TextChanged, and checking the SharePoint default button runs
	''' its handler, which sets useSharePointDefault and disables txtDefault.
	''' </summary>
	Private Sub ResetControls()
		Cbodestination.Text = ""
		CbosourceType.SelectedIndex = 0
		txtSource.Text = ""
		CboMetadataSource.Text = ""
		optuseSharepointDefault.Checked = True
		sharePointaddtoFavorites.Checked = False
		metadatafavorite.Checked = False
	End Sub


	''' <summary>
	''' When the typed destination is already mapped, loads the host's stored mapping into the form
	''' for display and blocks Set.
	''' </summary>
	Private Sub Cbodestination_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbodestination.Leave
		Try
			Dim isMapped As Boolean
			isMapped = mappingHost.DoSelect(Cbodestination.Text.Trim)
			If isMapped Then

				sourceValue = CType(mappingHost, AppEnvironmentHost.IFormComponents).Source
				alternateValue = CType(mappingHost, AppEnvironmentHost.IFormComponents).AlternateValue
				' FindStringExact returns -1 for an unknown type, which clears the selection; a
				' changed index raises the source-type handler, and that handler uses sourceValue
				' and then clears it.
				CbosourceType.SelectedIndex = CbosourceType.FindStringExact(CType(mappingHost, AppEnvironmentHost.IFormComponents).SourceType)
				' Index 0 is Metadata File because of the order used in Load.
				If CbosourceType.SelectedIndex = 0 Then
					CboMetadataSource.Text = sourceValue
				End If

				If String.Equals(alternateValue, "Default", StringComparison.InvariantCultureIgnoreCase) Then
					optuseSharepointDefault.Checked = True
				Else
					optUsethisValue.Checked = True
					txtDefault.Text = alternateValue
				End If

				ErrorProvider1.SetError(Cbodestination, "The metadata is already mapped.")

				SetValueButton.Enabled = False

			End If
		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.DocKITModuleName, "Cbodestination_lostfocus", ex.Message)
		End Try
	End Sub


	''' <summary>
	''' Any edit to the destination clears the error, enables Set again and returns the source type
	''' to the first entry.
	''' </summary>
	Private Sub CboddestinationTexcahnge(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbodestination.TextChanged
		ErrorProvider1.Clear()
		SetValueButton.Enabled = True

		CbosourceType.SelectedIndex = 0
	End Sub

	Private Sub ColumnMappingForm2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		Me.Owner.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub BrowseListColumnDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
		Try
			Dim frm As LibraryBrowserForm
			Dim Columns As Dictionary(Of String, String)
			Dim colName As String
			' Reuses the site, user and federated flag from the previous browse; after OK they are
			' replaced with the browser's values.
			frm = New LibraryBrowserForm(initialCredentials, isFederatedAuthenticatedSite, siteUrl, userName)
			frm.UserName = userName
			frm.ListName = listName
			If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

				Columns = frm.SelectedColumns

				credentials = frm.credentials

				siteUrl = frm.URL
				isFederatedAuthenticatedSite = frm.IsFederatedAuthenticatedSite
				userName = frm.UserName
				listName = frm.ListName
				If Columns IsNot Nothing Then
					' Adds the keys of the returned dictionary as destination names, skipping any
					' already present.
					For Each colName In Columns.Keys
						If Not Cbodestination.Items.Contains(colName) Then
							Cbodestination.Items.Add(colName)
						End If
					Next

					If Cbodestination.Items.Count > 0 Then
						' Selects the first item in the whole list, which may be an older entry;
						' setting the text raises TextChanged and resets the source type.
						Cbodestination.Text = Cbodestination.Items(0).ToString()


					End If
				End If
			End If

		Catch ex As Exception
			ErrorLog.ActiveErrorLogWriter.WriteToLog(Common.EnableVersioningModuleName, "BrowseListColumnDialog", ex.Message)
		End Try

	End Sub


	Private Sub picked_metadata()
		If mappingHost IsNot Nothing Then
			' Setting the destination raises TextChanged first; the source type is set next, and
			' sourceValue is assigned last so the source-type handler's clear does not erase it.
			Cbodestination.Text = CType(mappingHost, AppEnvironmentHost.IFormComponents).Destination
			If CbosourceType.Items.Contains((CType(mappingHost, AppEnvironmentHost.IFormComponents).SourceType)) Then
				CbosourceType.SelectedIndex = CbosourceType.FindStringExact(CType(mappingHost, AppEnvironmentHost.IFormComponents).SourceType)
			Else
				CbosourceType.SelectedIndex = 0
			End If
			sourceValue = CType(mappingHost, AppEnvironmentHost.IFormComponents).Source
			alternateValue = CType(mappingHost, AppEnvironmentHost.IFormComponents).AlternateValue
		End If
	End Sub


End Class
End Namespace
