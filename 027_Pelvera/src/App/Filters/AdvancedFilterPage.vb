' Wizard page where the user chooses whether conflict rules apply and edits two rule sets, one for
' files and one for folders, each shown in its own owner-drawn list box. UpdateView loads the
' shared settings objects from the main form's task settings and must run before the click
' handlers or Update, which use those fields. Each Condition button opens RuleEditorForm; on OK
' the chosen rules replace the stored ones, and the list is then rebuilt from the settings.
' Validation requires at least one listed rule while rules are applied, and Update writes the
' apply choice to both rule sets.
Imports System.Collections.ObjectModel
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Importing
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.ClassLib
Imports SharePointConnection

Namespace App.Filters

Partial Class AdvancedFilterPage
    Inherits WizardFramework.WizardPageBase

    Private _importSettings As ImportSettings
    Private _conflictSettings As ConflictResolutionSettings
    ''' <summary>
    ''' Holds the folder rule settings, read from FolderConflictSettings; edits made here change
    ''' that shared object directly.
    ''' </summary>
    Private _taskConflictSettings As ConflictResolutionSettings

	''' <summary>
	''' Last ImportIfSatisfied choice per rule set: seeded in UpdateView, handed to the rule editor,
	''' and replaced only when the editor returns OK with rules.
	''' </summary>
	Dim _importIfSatisfied_File As Boolean = True
    Dim _importIfSatisfied_Folder As Boolean = True
    ''' <summary>
    ''' Boxed Boolean read back with CBool; it follows the Apply radio button and is pushed to both
    ''' rule sets by Update.
    ''' </summary>
    Private _isConflictRulesThere As Object = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Sub UpdateView()
        MyBase.UpdateView()
        ' Throws InvalidCastException unless the hosting form is a TaskManagementMainForm.
        _importSettings = CType(Me.DockManagerMainForm, ImportModel.TaskManagementMainForm).Tasksettings
        _isConflictRulesThere = _importSettings.ConflictSettings.ConflictRulesExist
        _conflictSettings = _importSettings.ConflictSettings
		_taskConflictSettings = _importSettings.FolderConflictSettings

		_importIfSatisfied_File = _conflictSettings.ImportIfSatisfied
		_importIfSatisfied_Folder = _taskConflictSettings.ImportIfSatisfied

		' The method names are crossed: AddConflictRulesInListBoxes fills FileRuleListBox, and
		' AddConflictRulesInFileListBox fills FolderRuleListBox.
		AddConflictRulesInListBoxes(_importSettings.ConflictSettings.ConflictResolutionRule.StringRules, _importSettings.ConflictSettings.ConflictResolutionRule.StringCondition)
		AddConflictRulesInFileListBox(_importSettings.FolderConflictSettings.ConflictResolutionRule.StringRules, _importSettings.FolderConflictSettings.ConflictResolutionRule.StringCondition)

		' Owner drawing makes the DrawItem handlers below paint every row, which is how the header
		' row gets its red bold style.
		FileRuleListBox.DrawMode = DrawMode.OwnerDrawFixed
		FolderRuleListBox.DrawMode = DrawMode.OwnerDrawFixed

		' Setting Checked raises CheckedChanged, so the radio handler also enables RulesPanel and
		' marks the page dirty here.
		ApplyRadioButton.Checked = CBool(_isConflictRulesThere)
        DontApplyRadioButton.Checked = CBool(Not _isConflictRulesThere)
    End Sub

    Public Overrides Function DoesPageContainValidData() As Boolean
        If Not MyBase.DoesPageContainValidData() Then
            Return False
        End If
        If CBool(_isConflictRulesThere) Then
            ' A header row only appears when rules exist, so an empty pair of lists means no rules
            ' at all; focus goes to the file list.
            If Me.FileRuleListBox.Items.Count = 0 AndAlso Me.FolderRuleListBox.Items.Count = 0 Then
                MessageBox.Show(LocRM.GetString("tstCrtFIl"), DockKitResources_Renamed.Instance.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                SetFocus_OnErrors(Me.FileRuleListBox)
                Return False
            End If
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only the apply flag is saved here; the rules themselves were already written into the
    ''' settings by the click handlers.
    ''' </summary>
    Public Overrides Sub Update()
        MyBase.Update()
		_conflictSettings.UpdateApplyRule(CBool(_isConflictRulesThere))
		_taskConflictSettings.UpdateApplyRule(CBool(_isConflictRulesThere))
	End Sub

    Private Sub AddConflictRulesInFileListBox(ByVal stringRules As ReadOnlyCollection(Of String), ByVal strConditions As ReadOnlyCollection(Of String))
        ' With no rules the list is left as it is, so callers that need an empty list clear it
        ' first.
        If stringRules.Count > 0 Then
            FolderRuleListBox.Items.Clear()
            Dim count As Integer = 0
            ' When ImportIfSatisfied is False, a localized header row goes at index 0; for
            ' example, two rules then give three rows: header, rule 1, rule 2.
            If Not _taskConflictSettings.ImportIfSatisfied Then
                FolderRuleListBox.Items.Add(New ServerUrlItem(LocRM.GetString("tstAl"), LocRM.GetString("tstAl")))
            End If
            For Each item As String In stringRules
                ' Conditions are matched to rules by position, so strConditions must have at least
                ' as many entries as stringRules.
                FolderRuleListBox.Items.Add(New ServerUrlItem(strConditions.Item(count), item))
                count = count + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the specified string rules with their corresponding conditions to the file rule list box.
    ''' </summary>
    ''' <param name="stringRules"></param>
    ''' <param name="strConditions"></param>
    ''' <remarks></remarks>
    Private Sub AddConflictRulesInListBoxes(ByVal stringRules As ReadOnlyCollection(Of String), ByVal strConditions As ReadOnlyCollection(Of String))
        ' Same logic as the folder version, but it reads _conflictSettings.ImportIfSatisfied to
        ' decide on the header row.
        If stringRules.Count > 0 Then
            FileRuleListBox.Items.Clear()
            Dim count As Integer = 0
            If Not _conflictSettings.ImportIfSatisfied Then
                FileRuleListBox.Items.Add(New ServerUrlItem(LocRM.GetString("tstAl"), LocRM.GetString("tstAl")))
            End If
            For Each item As String In stringRules
                FileRuleListBox.Items.Add(New ServerUrlItem(strConditions.Item(count), item))

                count = count + 1
            Next
        End If
	End Sub

	Private Sub FileCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileCondition.Click
		Dim items As System.Windows.Forms.ListBox.ObjectCollection = FileRuleListBox.Items

		' The editor receives the list box's own Items collection rather than a copy; False
		' selects file rules, and the folder handler passes True.
		Dim conflictCreationWizard As New RuleEditorForm(_importSettings, items, False)
		conflictCreationWizard.ImportIfSatisfied = _importIfSatisfied_File
		Dim result As DialogResult = conflictCreationWizard.ShowDialog()
		If result = DialogResult.OK Then
			' If the editor returns OK with Rules set to Nothing, both the settings and the list
			' stay unchanged.
			If conflictCreationWizard.Rules IsNot Nothing Then
				FileRuleListBox.Items.Clear()
				' Stored rules are cleared before the edited ones are added. The flag is updated
				' before the rebuild because the rebuild reads it to decide on the header row.
				_conflictSettings.ConflictResolutionRule.RemoveAll()
				_conflictSettings.UpdateImportIfSatisfy(conflictCreationWizard.ImportIfSatisfied)
				_importIfSatisfied_File = conflictCreationWizard.ImportIfSatisfied

				For Each item As ServerUrlItem In conflictCreationWizard.Rules
					_conflictSettings.ConflictResolutionRule.AddConflictRule(item.Name, item.Address)
				Next
				AddConflictRulesInListBoxes(_conflictSettings.ConflictResolutionRule.StringRules, _
											_conflictSettings.ConflictResolutionRule.StringCondition)
			End If
		Else
			' On cancel the list is rebuilt from the stored rules, so the display matches the
			' settings whatever the dialog did to the shared collection.
			FileRuleListBox.Items.Clear()
			AddConflictRulesInListBoxes(_conflictSettings.ConflictResolutionRule.StringRules, _
										_conflictSettings.ConflictResolutionRule.StringCondition)
		End If
		conflictCreationWizard.Dispose()
		' The page is marked dirty on every path, including cancel.
		MakeControlDirty(True)
	End Sub

	Private Sub FolderCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderCondition.Click
		Dim items As System.Windows.Forms.ListBox.ObjectCollection = FolderRuleListBox.Items

		Dim conflictCreationWizard As New RuleEditorForm(_importSettings, items, True)
		conflictCreationWizard.ImportIfSatisfied = _importIfSatisfied_Folder
		Dim result As DialogResult = conflictCreationWizard.ShowDialog()
		If result = DialogResult.OK Then
			If conflictCreationWizard.Rules IsNot Nothing Then
				FolderRuleListBox.Items.Clear()
				' Mirrors the file handler, but for the folder settings and list.
				_taskConflictSettings.ConflictResolutionRule.RemoveAll()
				_taskConflictSettings.UpdateImportIfSatisfy(conflictCreationWizard.ImportIfSatisfied)
				_importIfSatisfied_Folder = conflictCreationWizard.ImportIfSatisfied

				For Each item As ServerUrlItem In conflictCreationWizard.Rules
					_taskConflictSettings.ConflictResolutionRule.AddConflictRule(item.Name, item.Address)
				Next

				AddConflictRulesInFileListBox(_taskConflictSettings.ConflictResolutionRule.StringRules, _
											  _taskConflictSettings.ConflictResolutionRule.StringCondition)
			End If
		Else
			FolderRuleListBox.Items.Clear()
			AddConflictRulesInFileListBox(_taskConflictSettings.ConflictResolutionRule.StringRules, _
										  _taskConflictSettings.ConflictResolutionRule.StringCondition)

		End If
		conflictCreationWizard.Dispose()
		MakeControlDirty(True)
	End Sub

    ''' <summary>
    ''' Handles both buttons and reads only ApplyRadioButton, so either event produces the same
    ''' state.
    ''' </summary>
    Private Sub ApplyRuleRadioButton(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DontApplyRadioButton.CheckedChanged, ApplyRadioButton.CheckedChanged
        RulesPanel.Enabled = ApplyRadioButton.Checked
        _isConflictRulesThere = ApplyRadioButton.Checked
        MakeControlDirty(True)
    End Sub

    Private Sub FileRuleListBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles FileRuleListBox.DrawItem
		Dim listBoxConditionAaccessLevel As ListBox = CType(sender, ListBox)
		' An index of -1 arrives when the list has no items, so nothing is drawn.
		If Not e.Index = -1 Then
			' Only a row at index 0 whose text matches the localized header string, compared
			' without case, is drawn in red bold; all other rows are drawn in black with the
			' list's font.
			If e.Index = 0 AndAlso String.Equals(listBoxConditionAaccessLevel.Items.Item(e.Index).ToString(), LocRM.GetString("tstAl"), StringComparison.InvariantCultureIgnoreCase) Then
				e.DrawBackground()
				Dim g As Graphics = e.Graphics
				g.FillRectangle(Brushes.White, e.Bounds)
				' The bold font is created for each paint and released by Using.
				Using boldFont As New Font(e.Font, FontStyle.Bold)
					g.DrawString(listBoxConditionAaccessLevel.Items.Item(e.Index).ToString(), boldFont, Brushes.Red, New PointF(e.Bounds.X, e.Bounds.Y))
				End Using
				e.DrawFocusRectangle()
			Else
				e.DrawBackground()
				Dim g As Graphics = e.Graphics
				g.FillRectangle(Brushes.White, e.Bounds)
				g.DrawString(listBoxConditionAaccessLevel.Items.Item(e.Index).ToString(), e.Font, Brushes.Black, New PointF(e.Bounds.X, e.Bounds.Y))
				e.DrawFocusRectangle()
			End If
		End If
	End Sub

    ''' <summary>
    ''' Same drawing rules as the file list handler, applied to the folder list.
    ''' </summary>
    Private Sub FolderRuleListBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles FolderRuleListBox.DrawItem
		Dim listBoxConditionAaccessLevel As ListBox = CType(sender, ListBox)
		If Not e.Index = -1 Then
			If e.Index = 0 AndAlso String.Equals(listBoxConditionAaccessLevel.Items.Item(e.Index).ToString(), LocRM.GetString("tstAl"), StringComparison.InvariantCultureIgnoreCase) Then
				e.DrawBackground()
				Dim g As Graphics = e.Graphics
				g.FillRectangle(Brushes.White, e.Bounds)
				Using boldFont As New Font(e.Font, FontStyle.Bold)
					g.DrawString(listBoxConditionAaccessLevel.Items.Item(e.Index).ToString(), boldFont, Brushes.Red, New PointF(e.Bounds.X, e.Bounds.Y))
				End Using
				e.DrawFocusRectangle()

			Else
				e.DrawBackground()
				Dim g As Graphics = e.Graphics
				g.FillRectangle(Brushes.White, e.Bounds)
				g.DrawString(listBoxConditionAaccessLevel.Items.Item(e.Index).ToString(), e.Font, Brushes.Black, New PointF(e.Bounds.X, e.Bounds.Y))
				e.DrawFocusRectangle()
			End If
		End If
	End Sub

End Class
End Namespace
