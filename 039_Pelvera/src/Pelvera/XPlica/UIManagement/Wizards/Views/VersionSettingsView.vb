' A wizard page that lets the user choose which file versions an export task covers, and writes
' that choice back into the task's file options. Load copies the stored version type and range
' values into the radio buttons and text boxes. Validate parses whichever text boxes are currently
' enabled into the view's fields. Save copies those fields, not the text boxes, into the options,
' so the values saved are the ones last parsed by Load or Validate. The event handlers mark the
' view dirty, clear any shown error, and enable only the panel that matches the selected option.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Exceptions
Imports Pelvera.Windows.Application.Security

Imports Pelvera.XPlica.UIManagement
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Wizards.Views

	Public Class VersionSettingsView
		Inherits FormView
		Implements IWizardViewTransition

		''' <summary>
		''' Options taken from the task settings; Load reads them and Save writes them.
		''' </summary>
		Dim _fileOptions As FileOptions
		Dim _taskSettings As TaskSettings
		''' <summary>
		''' A version equal to VersionHelper.GetVersion("0.0") counts as "not entered" and is shown
		''' as an empty box.
		''' </summary>
		Dim _versionStart As Version
		Dim _versionEnd As Version
		''' <summary>
		''' Shared by both the last-N-versions mode and the last-N-days mode; only one of them is
		''' active at a time.
		''' </summary>
		Dim _versionNRange As Integer

		Public Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
			MyBase.New(viewName)
			_taskSettings = settings
			_fileOptions = _taskSettings.FileOptions
			InitializeComponent()
		End Sub

#Region "IWizardViewTransition Implementation"

		Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
			Get
				Return True
			End Get
		End Property

		Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
			Get
				' Finish is offered on the last page, or whenever the helper reports false for the
				' parent form, even if later pages remain.
				Return (Me.Navigator.NextViewName = String.Empty) Or Not TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm)
			End Get
		End Property

		Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
			Get
				Return (Me.Navigator.PreviousViewName <> String.Empty)
			End Get
		End Property

		Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
			Get
				Return (Me.Navigator.NextViewName <> String.Empty)
			End Get
		End Property

		Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
			Get
				' Going back skips validation, so bad input on this page never blocks the Back
				' button.
				Return False
			End Get
		End Property
#End Region

		Public Overrides Sub Load()
			Try

				' Only these two boxes are cleared, so they show values only when the stored type
				' is RANGE.
				VersionStartTextBox.Text = String.Empty
				VersionEndTextBox.Text = String.Empty

				Select Case _fileOptions.VersionType
					Case FileOptions.ExportVersionType.LATEST
						LatestVersionOption.Checked = True
					Case FileOptions.ExportVersionType.NEW
						NewVersionOption.Checked = True
					Case FileOptions.ExportVersionType.ALL
						AllVersionsOption.Checked = True
					Case FileOptions.ExportVersionType.RANGE
						VersionRangeOption.Checked = True
						' Setting both the outer and the inner option raises their CheckedChanged
						' handlers, which enable the matching panels.
						VersionRangeNoOption.Checked = True
						_versionStart = VersionHelper.GetVersion(_fileOptions.VersionStartRange)
						_versionEnd = VersionHelper.GetVersion(_fileOptions.VersionEndRange)

						' A stored start equal to the 0.0 version appears blank instead of showing
						' a zero version.
						VersionStartTextBox.Text = IIf(_versionStart = VersionHelper.GetVersion("0.0"), "", _versionStart.ToString)
						VersionEndTextBox.Text = IIf(_versionEnd = VersionHelper.GetVersion("0.0"), "", _versionEnd.ToString)

					Case FileOptions.ExportVersionType.NRANGE
						VersionRangeOption.Checked = True
						VersionRangeLastOption.Checked = True
						_versionNRange = _fileOptions.VersionNRange
						VersionRangeNTextBox.Text = _fileOptions.VersionNRange
					Case FileOptions.ExportVersionType.NDAYRANGE
						VersionRangeOption.Checked = True
						VersionRangeLastDaysOption.Checked = True
						_versionNRange = _fileOptions.VersionNRange
						VersionRangeNDayTextBox.Text = _fileOptions.VersionNRange
				End Select
			Catch ex As Exception
				' Errors are logged and not rethrown; the Finally block still runs the base Load.
				ErrorLog.ActiveErrorLogWriter.WriteToLog("VersionSettingsView", "Load", ex.Message)
			Finally
				MyBase.Load()
			End Try
		End Sub

		Public Overrides Function Validate() As Boolean

			Dim result As Boolean = True
			' Enabled is false while a parent panel is disabled, so the panels' state decides
			' which mode gets validated. When the range option is off, nothing is checked.
			If VersionStartTextBox.Enabled And VersionEndTextBox.Enabled Then
				_versionStart = VersionHelper.GetVersion(VersionStartTextBox.Text.Trim)
				_versionEnd = VersionHelper.GetVersion(VersionEndTextBox.Text.Trim)

				' The input is rejected only when both boxes give the 0.0 version. If just one
				' side is 0.0, the input is accepted without an ordering check.
				If _versionStart = VersionHelper.GetVersion("0.0") AndAlso _versionEnd = VersionHelper.GetVersion("0.0") Then
					ShowErrorMessage(VersionStartTextBox, "Please enter a valid version range.", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					result = False
					VersionStartTextBox.Focus()
					VersionStartTextBox.SelectAll()
				ElseIf Not _versionStart = VersionHelper.GetVersion("0.0") AndAlso Not _versionEnd = VersionHelper.GetVersion("0.0") Then
					' For example, start 3.0 and end 2.0 are rejected, and focus moves to the end
					' box.
					If _versionStart > _versionEnd Then
						ShowErrorMessage(VersionEndTextBox, "The start version cannot be greater than the end version.", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						result = False
						VersionEndTextBox.Focus()
						VersionEndTextBox.SelectAll()
					End If
				End If
			ElseIf VersionRangeNTextBox.Enabled Then
				' TryParse leaves 0 on failure and the parse result still decides. "-1" fails the
				' < 0 check, while "0" and "5" pass.
				If Not Integer.TryParse(VersionRangeNTextBox.Text.Trim, _versionNRange) Or _versionNRange < 0 Then
					ShowErrorMessage(VersionRangeNTextBox, "Please enter a valid version range.", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					result = False
					VersionRangeNTextBox.Focus()
					VersionRangeNTextBox.SelectAll()
				End If
			ElseIf VersionRangeNDayTextBox.Enabled Then
				' Uses the same rule as the version count: empty or non-numeric text fails, and
				' zero is allowed.
				If Not Integer.TryParse(VersionRangeNDayTextBox.Text.Trim, _versionNRange) Or _versionNRange < 0 Then
					ShowErrorMessage(VersionRangeNDayTextBox, "Please enter a valid number of days.", "Validation", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					result = False
					VersionRangeNDayTextBox.Focus()
					VersionRangeNDayTextBox.SelectAll()
				End If
			End If
			Return result
		End Function

		''' <summary>
		''' Each branch resets the fields its mode does not use to 0, so values from an earlier mode
		''' are not kept.
		''' </summary>
		Public Overrides Sub Save()
			Try
				If LatestVersionOption.Checked Then
					_fileOptions.VersionType = FileOptions.ExportVersionType.LATEST
					_fileOptions.VersionStartRange = 0
					_fileOptions.VersionEndRange = 0
					_fileOptions.VersionNRange = 0
				ElseIf NewVersionOption.Checked Then
					_fileOptions.VersionType = FileOptions.ExportVersionType.NEW
					_fileOptions.VersionStartRange = 0
					_fileOptions.VersionEndRange = 0
					_fileOptions.VersionNRange = 0
				ElseIf AllVersionsOption.Checked Then
					_fileOptions.VersionType = FileOptions.ExportVersionType.ALL
					_fileOptions.VersionStartRange = 0
					_fileOptions.VersionEndRange = 0
					_fileOptions.VersionNRange = 0
				ElseIf VersionRangeOption.Checked Then
					If VersionRangeNoOption.Checked Then
						_fileOptions.VersionType = FileOptions.ExportVersionType.RANGE
						' Uses the versions parsed by Validate or Load, not the current text of
						' the boxes.
						_fileOptions.VersionStartRange = _versionStart.ToString
						_fileOptions.VersionEndRange = _versionEnd.ToString
						_fileOptions.VersionNRange = 0

						' Rewrites the boxes from the parsed versions, showing 0.0 as blank, the
						' same way Load does.
						VersionStartTextBox.Text = IIf(_versionStart = VersionHelper.GetVersion("0.0"), "", _versionStart.ToString)
						VersionEndTextBox.Text = IIf(_versionEnd = VersionHelper.GetVersion("0.0"), "", _versionEnd.ToString)
					ElseIf VersionRangeLastOption.Checked Then
						_fileOptions.VersionType = FileOptions.ExportVersionType.NRANGE
						_fileOptions.VersionStartRange = 0
						_fileOptions.VersionEndRange = 0
						_fileOptions.VersionNRange = _versionNRange
					ElseIf VersionRangeLastDaysOption.Checked Then
						_fileOptions.VersionType = FileOptions.ExportVersionType.NDAYRANGE
						_fileOptions.VersionStartRange = 0
						_fileOptions.VersionEndRange = 0
						_fileOptions.VersionNRange = _versionNRange
					End If
				End If
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("VersionSettingsView", "Save", ex.Message)
			Finally
				' The base Save runs even when copying the values failed.
				MyBase.Save()
			End Try
		End Sub

		Private Sub VersionOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
				Handles VersionRangeOption.CheckedChanged, NewVersionOption.CheckedChanged, LatestVersionOption.CheckedChanged, AllVersionsOption.CheckedChanged
			' Calls the private Invalidate below, which enables the range panel only while the
			' range option is selected.
			Me.IsDirty = True
			ClearError()
			Invalidate()
		End Sub

		Private Sub VersionRangeOption_TextChanged(ByVal sender As Object, ByVal e As EventArgs) _
				Handles VersionStartTextBox.TextChanged, VersionEndTextBox.TextChanged, VersionRangeNTextBox.TextChanged, VersionRangeNDayTextBox.TextChanged
			Me.IsDirty = True
			Me.ClearError()
			' Switches the three range sub-panels so that only the selected one's boxes stay
			' enabled for Validate.
			InvalidateRangePanel()

		End Sub

		Private Sub VersionRangeOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
				Handles VersionRangeNoOption.CheckedChanged, VersionRangeLastOption.CheckedChanged, VersionRangeLastDaysOption.CheckedChanged
			Me.IsDirty = True
			Me.ClearError()
			' Changing the range sub-option changes which boxes Validate checks, so the sub-panels
			' are refreshed here too.
			InvalidateRangePanel()
		End Sub

		Private Sub Invalidate()
			' Disabling this panel also makes every range text box report Enabled false.
			RangePanel.Enabled = VersionRangeOption.Checked
		End Sub

		Private Sub InvalidateRangePanel()
			VersionRangeNoPanel.Enabled = VersionRangeNoOption.Checked
			VersionRangeLastPanel.Enabled = VersionRangeLastOption.Checked
			VersionRangeLastDaysPanel.Enabled = VersionRangeLastDaysOption.Checked
		End Sub

	End Class
End Namespace
