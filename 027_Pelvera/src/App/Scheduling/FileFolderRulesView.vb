' Wizard page for choosing whether file and folder rules are applied, and for editing both rule
' sets. Load pulls the task settings from the navigator and reads two containers: the import
' container holds the file rules and the source container holds the folder rules. Each container's
' conditions are shown in an owner-drawn list box. The condition dialogs write edited rules
' straight back into the containers. Save writes back only the apply-rules flag, the folder level
' and the apply-for-all flag. Validate refuses to advance when rules are to be applied but neither
' list holds any.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT
Imports System.ComponentModel
Imports RuleItem = Pelvera.Dockit.UIManagement.Dialogs.RuleInfo
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Tasks
Imports Pelvera.SharePoint.Remoting

Namespace App.Scheduling
Public Class FileFolderRulesView
    Inherits FormView
    Implements IWizardViewTransition

#Region "Constructor"
    Public Sub New(ByVal title As String, ByVal taskSettings As App2.TaskSettings2)
        MyBase.New(title)
        ' This value is kept only until Load, which replaces it with the navigator's task
        ' settings.
        Me.taskSettings = taskSettings
        InitializeComponent()
    End Sub
#End Region


#Region "IWizardViewTransition Members "
    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator names a previous view; an empty name means
            ' this is the first page.
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page, or on any page when an existing task is being
            ' edited rather than created.
            Return (Me.Navigator.NextViewName = String.Empty) Or Not WizardForm.IsNewTask(Me.ParentForm)
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property
#End Region

#Region "Validation Methods"
    ''' <summary>
    ''' Places the error icon to the right of the control and also shows the message in a box titled
    ''' with the text of the form that owns the control.
    ''' </summary>
    Protected Sub ShowError(ByVal ctrl As System.Windows.Forms.Control, ByVal errorMessage As String)
        Me.FormViewError.SetIconAlignment(ctrl, System.Windows.Forms.ErrorIconAlignment.MiddleRight)
        Me.FormViewError.SetError(ctrl, errorMessage)
        System.Windows.Forms.MessageBox.Show(errorMessage, ctrl.FindForm.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
    End Sub

    Protected Sub ClearError(ByVal ctrl As System.Windows.Forms.Control)
        Me.FormViewError.SetError(ctrl, String.Empty)
    End Sub
    Protected Function GetError(ByVal ctrl As System.Windows.Forms.Control) As String
        Return Me.FormViewError.GetError(ctrl)
    End Function

    Protected Sub ClearAllErrors()
        Me.FormViewError.Clear()
    End Sub
#End Region

#Region "Overrides"
    Public Overrides Sub Load()
        MyBase.Load()

        ' Load refreshes the settings from the navigator and caches container state in fields. The
        ' event handlers and Save work from these fields rather than re-reading the containers.
        Me.taskSettings = CType(Me.Navigator, App2.TaskNavigator).Tasksettings
        Me.storedApplyRulesState = Me.taskSettings.GetImportContainer().GetApplyRules()
        Me.importContainer = Me.taskSettings.GetImportContainer()
        Me.SourceContainer = Me.taskSettings.GetSourceContainer()
        Me.importContainerIfSTates = Me.importContainer.GetImportIfSatisfied()
        Me.sourceContainerIfStatse = Me.SourceContainer.GetImportIfSatisfied()
        ' Level and apply-for-all are read only from the source container, because they apply only
        ' to folder rules.
        Me.m_Level = SourceContainer.GetLevel()
        Me.m_ApplyForAll = SourceContainer.GetApplyForAll()

        Me.ShowConditions(Me.taskSettings.GetImportContainer().GetConditions().GetOperators(), Me.taskSettings.GetImportContainer().GetConditions().GetFields())
        Me.ShowFolderConditions(Me.taskSettings.GetSourceContainer().GetConditions().GetOperators(), Me.taskSettings.GetSourceContainer().GetConditions().GetFields())
        ' Both lists are owner-drawn so the DrawItem handlers can highlight the leading
        ' apply-on-all entry.
        Me.FileRuleListBox.DrawMode = DrawMode.OwnerDrawFixed
        Me.FolderRuleListBox.DrawMode = DrawMode.OwnerDrawFixed

        ' Setting these radio buttons raises CheckedChanged, which also enables or disables the
        ' rules panel and marks the view dirty.
        Me.ApplyRadioButton.Checked = Me.storedApplyRulesState
        Me.DontApplyRadioButton.Checked = Not Me.storedApplyRulesState

    End Sub
    Public Overrides Function Validate() As Boolean
        If MyBase.Validate = False Then
            Return False
        End If
        ' Rules are only checked when applying is selected. The count includes the apply-on-all
        ' entry, but that entry is only ever added alongside at least one real rule.
        If Me.storedApplyRulesState Then
            If FileRuleListBox.Items.Count = 0 AndAlso FolderRuleListBox.Items.Count = 0 Then
                MessageBox.Show(ResourceBundle.ERROR_APPLY_FILTER_BASED_ON_SELECTION, ResourceBundle.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ClearError(Me.FileRuleListBox)
                Return False
            Else
                Return True
            End If
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        MyBase.Save()
        ' The same apply flag goes to both containers, so file and folder rules are switched on or
        ' off together.
        Me.importContainer.SetApplyRules(Me.storedApplyRulesState)
        Me.SourceContainer.SetApplyRules(Me.storedApplyRulesState)
        ' The level is written to the container only here; the folder dialog updates only the
        ' cached field.
        Me.SourceContainer.SetLevel(Me.m_Level)
        Me.SourceContainer.SetApplyForAll(Me.m_ApplyForAll)
    End Sub
#End Region

#Region "Temp Methods"
    ''' <summary>
    ''' Rebuilds the folder list from parallel collections, pairing fields(i) with operators(i). For
    ''' example, fields {A, B}, operators {x, y} and ImportIfSatisfied False give three items: the
    ''' apply-on-all entry at index 0, then (A, x) and (B, y). With no operators the list is not
    ''' cleared and keeps its current items.
    ''' </summary>
    Private Sub ShowFolderConditions(ByVal operators As System.Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal fields As System.Collections.ObjectModel.ReadOnlyCollection(Of String))
        'look at this one, operators and fields should be same in count, also they are equivalent to displaying list matching condition.
        If operators.Count > 0 Then
            Me.FolderRuleListBox.Items.Clear()
            Dim i As Integer = 0
            If Me.SourceContainer.GetImportIfSatisfied() = False Then
                Me.FolderRuleListBox.Items.Add(New RuleItem(ResourceBundle.TaskSettingApplyOnAllCondition, ResourceBundle.TaskSettingApplyOnAllCondition))
            End If
            For Each m_operator As String In operators
                Me.FolderRuleListBox.Items.Add(New RuleItem(fields(i), m_operator))
                i += 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same rebuild as ShowFolderConditions, but it fills the file list from the import container.
    ''' </summary>
    Private Sub ShowConditions(ByVal operators As System.Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal fields As System.Collections.ObjectModel.ReadOnlyCollection(Of String))
        'look at this one, operators and fields should be same in count, also they are equivalent to displaying list matching condition.
        If operators.Count > 0 Then
            Me.FileRuleListBox.Items.Clear()
            Dim i As Integer = 0
            If Me.importContainer.GetImportIfSatisfied() = False Then
                Me.FileRuleListBox.Items.Add(New RuleItem(ResourceBundle.TaskSettingApplyOnAllCondition, ResourceBundle.TaskSettingApplyOnAllCondition))
            End If
            For Each m_operator As String In operators
                Me.FileRuleListBox.Items.Add(New RuleItem(fields(i), m_operator))
                i += 1
            Next
        End If
    End Sub

#End Region

#Region "Controls Events "
    Private Sub FileCondition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FileCondition.Click
        Dim ocprops As ListBox.ObjectCollection = Me.FileRuleListBox.Items
        ' The dialog gets the list box's live item collection, not a copy, and False marks this as
        ' the file-rule variant.
        Dim dialog As Pelvera.Dockit.UIManagement.Dialogs.ImportConditionDialog = New Pelvera.Dockit.UIManagement.Dialogs.ImportConditionDialog(Me.taskSettings, ocprops, False)
        dialog.ImportIfSatisfied = Me.importContainerIfSTates
        Dim result As DialogResult = dialog.ShowDialog
        Dim condition As RuleItem
        If (result = DialogResult.OK) Then
            If Not dialog.Rules Is Nothing Then
                Me.FileRuleListBox.Items.Clear()
                ' The stored conditions are replaced wholesale by the dialog's rules, and then the
                ' list is rebuilt from the container so the display matches what was stored.
                Me.importContainer.GetConditions().Clear()
                Me.importContainer.SetImportIfSatisfied(dialog.ImportIfSatisfied)
                Me.importContainerIfSTates = dialog.ImportIfSatisfied
                For Each condition In dialog.Rules
                    Me.importContainer.GetConditions().Add(condition.DisplayRule, condition.InternalRule)
                Next
                Me.ShowConditions(Me.importContainer.GetConditions().GetOperators(), Me.importContainer.GetConditions().GetFields())
            End If
        Else
            ' On any result other than OK, the list is rebuilt from the container's stored
            ' conditions.
            Me.ShowConditions(Me.importContainer.GetConditions().GetOperators(), Me.importContainer.GetConditions().GetFields())
        End If
        dialog.Dispose()
        ' The view is marked dirty whatever the dialog result was.
        Me.IsDirty = True
    End Sub

    Private Sub FolderCondition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FolderCondition.Click
        Dim ocprops As ListBox.ObjectCollection = Me.FolderRuleListBox.Items
        ' True selects the folder-rule variant, which also edits level and apply-for-all.
        Dim dialog As Pelvera.Dockit.UIManagement.Dialogs.ImportConditionDialog = New Pelvera.Dockit.UIManagement.Dialogs.ImportConditionDialog(Me.taskSettings, ocprops, True)
        dialog.ImportIfSatisfied = Me.sourceContainerIfStatse
        dialog.ApplyForAll = Me.m_ApplyForAll
        dialog.Level = Me.m_Level
        Dim result As DialogResult = dialog.ShowDialog
        Dim condition As RuleItem
        If (result = DialogResult.OK) Then
            If Not dialog.Rules Is Nothing Then
                Me.FolderRuleListBox.Items.Clear()
                Me.SourceContainer.GetConditions().Clear()
                Me.SourceContainer.SetImportIfSatisfied(dialog.ImportIfSatisfied)
                Me.sourceContainerIfStatse = dialog.ImportIfSatisfied
                ' Apply-for-all goes into the container immediately and is written again in Save.
                ' Level lives only in m_Level until Save.
                Me.SourceContainer.SetApplyForAll(dialog.ApplyForAll)
                Me.m_ApplyForAll = dialog.ApplyForAll
                Me.m_Level = dialog.Level
                For Each condition In dialog.Rules
                    Me.SourceContainer.GetConditions().Add(condition.DisplayRule, condition.InternalRule)
                Next

                Me.ShowFolderConditions(Me.SourceContainer.GetConditions().GetOperators(), Me.SourceContainer.GetConditions().GetFields())
            End If
        Else
            Me.ShowFolderConditions(Me.SourceContainer.GetConditions().GetOperators(), Me.SourceContainer.GetConditions().GetFields())
        End If
        dialog.Dispose()
        Me.IsDirty = True
    End Sub
    ''' <summary>
    ''' This one handler serves both radio buttons, so it runs for the one being unchecked and the
    ''' one being checked. Both calls read ApplyRadioButton, so the final state is the same.
    ''' </summary>
    Private Sub ApplyRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyRadioButton.CheckedChanged, DontApplyRadioButton.CheckedChanged
        Me.RulesPanel.Enabled = Me.ApplyRadioButton.Checked
        Me.storedApplyRulesState = Me.ApplyRadioButton.Checked
        Me.IsDirty = True
    End Sub
    Private Sub FileRuleListBox_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles FileRuleListBox.DrawItem
        Dim list As ListBox = sender
        ' An index of -1 arrives when there is no item to draw, for example when the list is
        ' empty.
        If e.Index <> -1 Then
            ' Only an apply-on-all entry at position 0 is highlighted in bold red. A rule whose
            ' text happens to match elsewhere is drawn normally.
            If e.Index = 0 AndAlso String.Equals(list.Items(e.Index).ToString, ResourceBundle.TaskSettingApplyOnAllCondition, System.StringComparison.InvariantCultureIgnoreCase) Then

                e.DrawBackground()
                Dim gr As Graphics = e.Graphics
                gr.FillRectangle(Brushes.White, e.Bounds)
                ' The derived bold font is disposed after drawing, because one is created on every
                ' paint of this item.
                Using boldFont As New Font(e.Font, FontStyle.Bold)
                    gr.DrawString(list.Items(e.Index).ToString, boldFont, Brushes.Red, New PointF(e.Bounds.X, e.Bounds.Y))
                End Using
                e.DrawFocusRectangle()
            Else
                e.DrawBackground()
                Dim gr As Graphics = e.Graphics
                gr.FillRectangle(Brushes.White, e.Bounds)
                gr.DrawString(list.Items(e.Index).ToString, e.Font, Brushes.Black, New PointF(e.Bounds.X, e.Bounds.Y))
                e.DrawFocusRectangle()
            End If
        End If
    End Sub
    Private Sub FolderRuleListBox_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles FolderRuleListBox.DrawItem
        Dim list As ListBox = sender
        If e.Index <> -1 Then
            If e.Index = 0 AndAlso String.Equals(list.Items(e.Index).ToString, ResourceBundle.TaskSettingApplyOnAllCondition, System.StringComparison.InvariantCultureIgnoreCase) Then

                e.DrawBackground()
                Dim gr As Graphics = e.Graphics
                gr.FillRectangle(Brushes.White, e.Bounds)
                Using boldFont As New Font(e.Font, FontStyle.Bold)
                    gr.DrawString(list.Items(e.Index).ToString, boldFont, Brushes.Red, New PointF(e.Bounds.X, e.Bounds.Y))
                End Using
                e.DrawFocusRectangle()
            Else
                e.DrawBackground()
                Dim gr As Graphics = e.Graphics
                gr.FillRectangle(Brushes.White, e.Bounds)
                gr.DrawString(list.Items(e.Index).ToString, e.Font, Brushes.Black, New PointF(e.Bounds.X, e.Bounds.Y))
                e.DrawFocusRectangle()
            End If
        End If
    End Sub
    Private Sub FileRuleListBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FileRuleListBox.MouseMove
        Dim index As Integer = Me.FileRuleListBox.IndexFromPoint(e.Location)
        ' IndexFromPoint returns NoMatches below the last item. The tooltip is reset only when the
        ' text under the pointer changes, not on every mouse move.
        If (index <> ListBox.NoMatches) AndAlso (index < Me.FileRuleListBox.Items.Count) AndAlso (Me.ruleToolTip.GetToolTip(Me.FileRuleListBox) <> Me.FileRuleListBox.Items.Item(index).ToString) Then
            Me.ruleToolTip.SetToolTip(Me.FileRuleListBox, Me.FileRuleListBox.Items.Item(index).ToString)
        End If
    End Sub
    Private Sub FolderRuleListbox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FolderRuleListBox.MouseMove
        Dim index As Integer = Me.FolderRuleListBox.IndexFromPoint(e.Location)
        If (index <> ListBox.NoMatches) AndAlso (index < Me.FolderRuleListBox.Items.Count) AndAlso (Me.ruleToolTip.GetToolTip(Me.FolderRuleListBox) <> Me.FolderRuleListBox.Items.Item(index).ToString) Then
            Me.ruleToolTip.SetToolTip(Me.FolderRuleListBox, Me.FolderRuleListBox.Items.Item(index).ToString)
        End If
    End Sub
#End Region

#Region "VariableDeclarations"
    ''' <summary>
    ''' One tooltip is shared by both lists; each list keeps its own tooltip text.
    ''' </summary>
    Private ruleToolTip As New ToolTip()
    ''' <summary>
    ''' Cached ImportIfSatisfied for file rules. When this is False, ShowConditions adds the
    ''' apply-on-all entry.
    ''' </summary>
    Private importContainerIfSTates As Boolean = True
    Private sourceContainerIfStatse As Boolean = True
    ''' <summary>
    ''' Mirrors the Apply radio button and is written to both containers in Save.
    ''' </summary>
    Private storedApplyRulesState As Object = False
    Private m_ApplyForAll As Boolean = True
    ''' <summary>
    ''' Folder level used until Load reads the container value; it is passed to and taken from the
    ''' folder dialog.
    ''' </summary>
    Private m_Level As Integer = 1
#End Region

End Class
End Namespace
