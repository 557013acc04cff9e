' A wizard page that decides whether import conditions apply, and edits two separate rule lists:
' one for files and one for folders. Load takes the task settings from the navigator, copies their
' flags into fields, fills both list boxes from the parallel internal and display rule
' collections, and sets the radio buttons. The two condition buttons open ImportConditionDialog.
' On OK they rebuild the settings' rule collection straight away and then refill the list from it,
' so rules reach the settings before Save runs. Save writes back only the apply flag, the level
' and apply-to-all. Both list boxes are owner-drawn so that a marker first row can be shown in
' bold red.
Imports System.Collections.ObjectModel
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing
Imports Pelvera.Windows.Application
Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Public Class RulesPage : Implements Pelvera.Windows.Application.UI.IWizardViewTransition

    ''' <summary>
    ''' Stores the given settings before InitializeComponent runs; Load later replaces them with the
    ''' navigator's TaskSettings, so the constructor argument only matters until then.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)

        MyBase.New(viewName)
        _settings = taskSettings

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region " Properties "

#Region "IWizardViewTransition"
    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator names a previous view.
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page, or whenever GetWizardObjectIsNewValue returns
            ' False for the parent form; the non-short-circuit Or evaluates both sides every time.
            Return ((Navigator.NextViewName = String.Empty) Or (Not WizardContainer.GetWizardObjectIsNewValue(ParentForm)))
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Going back skips Validate, so an empty rule list with conditions switched on never
            ' blocks the Back button.
            Return False
        End Get
    End Property
#End Region


    ''' <summary>
    ''' A single ToolTip serves both list boxes, because SetToolTip keeps separate text per control.
    ''' </summary>
    Private toolTip As New ToolTip()
    Private _fileMetadataRuleSettings As MetadataRuleSettings
    Private _folderMetadataRuleSettings As FolderMetadataRuleSettings

    ''' <summary>
    ''' These fields are working copies of the settings flags; the click handlers pass them into the
    ''' dialog and update them from it.
    ''' </summary>
    Private _fileImportIfRuleSatisified As Boolean = True
    Private _folderImportIfRuleSatisified As Boolean = True
    Private _isApplyImportCondition = False
    Private _isApplyToAll As Boolean = True
    Private _level As Integer = 1
    Private _settings As TaskSettings

#End Region

#Region " Methods "

    ''' <summary>
    ''' Shows the error icon next to the control and also a warning box whose caption is the form's
    ''' title, so the control must already sit on a form.
    ''' </summary>
    Protected Sub SetError(ByVal control As System.Windows.Forms.Control, ByVal Message As String)
        FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        FormViewError.SetError(control, Message)
        MessageBox.Show(Message, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Protected Sub ClearError(ByVal control As System.Windows.Forms.Control)
        FormViewError.SetError(control, String.Empty)
    End Sub

    Protected Function GetError(ByVal control As System.Windows.Forms.Control) As String
        Return FormViewError.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        FormViewError.Clear()
    End Sub

    ''' <summary>
    ''' Order matters here: the settings must come from the navigator before any rule or flag is
    ''' read from them.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        ' Throws InvalidCastException if the navigator does not implement
        ' IFilesystemImportToLibrary.
        _settings = DirectCast(Navigator, IFilesystemImportToLibrary).TaskSettings
        _isApplyImportCondition = _settings.Rule.ApplyImportCondition
        _fileMetadataRuleSettings = _settings.Rule
        _folderMetadataRuleSettings = _settings.FolderRule
        _fileImportIfRuleSatisified = _fileMetadataRuleSettings.ImportIfRuleSatisfied
        _folderImportIfRuleSatisified = _folderMetadataRuleSettings.ImportIfRuleSatisfied
        _level = _folderMetadataRuleSettings.Level
        _isApplyToAll = _folderMetadataRuleSettings.ApplyToAll
        ' Rules() and DisplayRules() are parallel collections: entry i of one describes the same
        ' rule as entry i of the other.
        LoadFileRules(_settings.Rule.Rules.Rules(), _settings.Rule.Rules.DisplayRules())
        LoadFolderRules(_settings.FolderRule.Rules.Rules(), _settings.FolderRule.Rules.DisplayRules())
        FileRuleListBox.DrawMode = DrawMode.OwnerDrawFixed
        FolderRuleListBox.DrawMode = DrawMode.OwnerDrawFixed

        ' Setting Checked raises CheckedChanged, which enables RulesPanel to match and marks the
        ' page dirty.
        ApplyRadioButton.Checked = _isApplyImportCondition
        DontApplyRadioButton.Checked = Not _isApplyImportCondition
    End Sub

    Public Overrides Function Validate() As Boolean

        If Not MyBase.Validate Then
            Return False
        End If

        ' The check runs only when conditions apply. With them switched off, empty lists are
        ' accepted.
        If _isApplyImportCondition Then
            ' The counts may include the marker row, but that row is added only together with at
            ' least one real rule, so a list holding just the marker cannot occur.
            If FileRuleListBox.Items.Count = 0 AndAlso FolderRuleListBox.Items.Count = 0 Then
                MessageBox.Show(My.Resources.Wizard.RulesError, My.Resources.Global.Commons.CommonError, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ClearError(FileRuleListBox)
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rules and ImportIfRuleSatisfied are already written into these same settings objects by the
    ''' click handlers. Only the remaining flags are copied here.
    ''' </summary>
    Public Overrides Sub Save()
        MyBase.Save()
        _fileMetadataRuleSettings.ApplyImportCondition = _isApplyImportCondition
        _folderMetadataRuleSettings.ApplyImportCondition = _isApplyImportCondition
        _folderMetadataRuleSettings.Level = _level
        _folderMetadataRuleSettings.ApplyToAll = _isApplyToAll
    End Sub

    ''' <summary>
    ''' With no internal rules this method does nothing, so any caller that needs an empty list
    ''' clears it first. Example: ImportIfRuleSatisfied False and rules {a, b} give three rows: the
    ''' marker, then RuleInfo(display of a, a), then RuleInfo(display of b, b).
    ''' </summary>
    Private Sub LoadFolderRules(ByVal internalRules As ReadOnlyCollection(Of String), ByVal externalRules As ReadOnlyCollection(Of String))

        If internalRules.Count > 0 Then
            FolderRuleListBox.Items.Clear()
            Dim index As Integer = 0
            If Not _folderMetadataRuleSettings.ImportIfRuleSatisfied Then
                ' The marker always lands at index 0, which is the only position the DrawItem
                ' handlers check.
                FolderRuleListBox.Items.Add(New Dialogs.RuleInfo(My.Resources.Commons.NohwndTrue, My.Resources.Commons.NohwndTrue))
            End If
            For Each rule As String In internalRules
                ' externalRules must have at least as many entries as internalRules, or Item
                ' throws ArgumentOutOfRangeException.
                FolderRuleListBox.Items.Add(New Dialogs.RuleInfo(externalRules.Item(index), rule))
                index = index + 1
            Next

        End If
    End Sub
    Private Sub LoadFileRules(ByVal internalRules As ReadOnlyCollection(Of String), ByVal externalRules As ReadOnlyCollection(Of String))
        If internalRules.Count > 0 Then
            FileRuleListBox.Items.Clear()
            Dim index As Integer = 0
            If Not _fileMetadataRuleSettings.ImportIfRuleSatisfied Then
                FileRuleListBox.Items.Add(New Dialogs.RuleInfo(My.Resources.Commons.NohwndTrue, My.Resources.Commons.NohwndTrue))
            End If
            For Each rule As String In internalRules
                FileRuleListBox.Items.Add(New Dialogs.RuleInfo(externalRules.Item(index), rule))
                index = index + 1
            Next
        End If
    End Sub
#End Region

#Region "Events"


    ''' <summary>
    ''' The dialog receives the live Items collection of the list box; False marks it as the file
    ''' variant, whereas the folder handler passes True.
    ''' </summary>
    Private Sub FileCondition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FileCondition.Click
        Dim items As ListBox.ObjectCollection = FileRuleListBox.Items
        Dim importconditionDialog As New Dialogs.ImportConditionDialog(_settings, items, False)
        importconditionDialog.ImportIfSatisfied = _fileImportIfRuleSatisified
        If importconditionDialog.ShowDialog = DialogResult.OK Then
            If importconditionDialog.Rules IsNot Nothing Then
                'Set Rules to Taskview
                FileRuleListBox.Items.Clear()
                ' The settings' rule collection is replaced entirely by the dialog's RuleInfo list
                ' rather than merged with it.
                _fileMetadataRuleSettings.Rules.Clear()
                ' This must be set before LoadFileRules, which reads the flag from the settings to
                ' decide whether to add the marker row.
                _fileMetadataRuleSettings.ImportIfRuleSatisfied = importconditionDialog.ImportIfSatisfied
                _fileImportIfRuleSatisified = importconditionDialog.ImportIfSatisfied
                For Each ruleinfo As Dialogs.RuleInfo In importconditionDialog.Rules
                    _fileMetadataRuleSettings.Rules.AddRule(ruleinfo.DisplayRule, ruleinfo.InternalRule)
                Next
                LoadFileRules(_fileMetadataRuleSettings.Rules.Rules, _fileMetadataRuleSettings.Rules.DisplayRules)

            End If
        Else
            ' On cancel the list is rebuilt from the settings, so it shows only what they hold,
            ' whatever the dialog did to the collection it was given.
            FileRuleListBox.Items.Clear()
            LoadFileRules(_fileMetadataRuleSettings.Rules.Rules, _fileMetadataRuleSettings.Rules.DisplayRules)
        End If


        ' The page is marked dirty even when the dialog was cancelled.
        IsDirty = True
    End Sub

    Private Sub FolderCondition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FolderCondition.Click

        ' The folder dialog also receives the level and apply-to-all values, which the file dialog
        ' does not use.
        Dim importconditionDialog As New Dialogs.ImportConditionDialog(_settings, FolderRuleListBox.Items, True)
        importconditionDialog.ImportIfSatisfied = _folderImportIfRuleSatisified
        importconditionDialog.ApplyForAll = _isApplyToAll
        importconditionDialog.Level = _level
        If importconditionDialog.ShowDialog = DialogResult.OK Then
            If importconditionDialog.Rules IsNot Nothing Then
                'Set Rules to Taskview
                FolderRuleListBox.Items.Clear()
                _folderMetadataRuleSettings.Rules.Clear()
                _folderMetadataRuleSettings.ImportIfRuleSatisfied = importconditionDialog.ImportIfSatisfied
                _folderImportIfRuleSatisified = importconditionDialog.ImportIfSatisfied
                ' ApplyToAll reaches the settings at once, while the level stays in the field
                ' until Save copies it.
                _folderMetadataRuleSettings.ApplyToAll = importconditionDialog.ApplyForAll
                _isApplyToAll = importconditionDialog.ApplyForAll
                _level = importconditionDialog.Level
                For Each ruleinfo As Dialogs.RuleInfo In importconditionDialog.Rules
                    _folderMetadataRuleSettings.Rules.AddRule(ruleinfo.DisplayRule, ruleinfo.InternalRule)
                Next
                LoadFolderRules(_folderMetadataRuleSettings.Rules.Rules, _folderMetadataRuleSettings.Rules.DisplayRules)
            End If
        Else
            FolderRuleListBox.Items.Clear()
            LoadFolderRules(_folderMetadataRuleSettings.Rules.Rules, _folderMetadataRuleSettings.Rules.DisplayRules)
        End If
        IsDirty = True
    End Sub

    ''' <summary>
    ''' One handler serves both radio buttons and reads only ApplyRadioButton. It fires once for
    ''' each button that changes, and both calls give the same result.
    ''' </summary>
    Private Sub DontApplyRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DontApplyRadioButton.CheckedChanged, _
            ApplyRadioButton.CheckedChanged
        RulesPanel.Enabled = ApplyRadioButton.Checked
        _isApplyImportCondition = ApplyRadioButton.Checked
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Index is -1 when there is nothing to draw, for example in an empty list. Only row 0 whose
    ''' text matches the NohwndTrue resource, ignoring case, is drawn bold red; every other row is
    ''' drawn in the regular font in black on white.
    ''' </summary>
    Private Sub FileRuleListBox_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles FileRuleListBox.DrawItem
        Dim list As ListBox = DirectCast(sender, ListBox)
        If e.Index = -1 Then Exit Sub
        If e.Index = 0 AndAlso String.Equals(list.Items(e.Index).ToString, My.Resources.Commons.NohwndTrue, StringComparison.InvariantCultureIgnoreCase) Then
            e.DrawBackground()
            With e.Graphics
                .FillRectangle(Brushes.White, e.Bounds)
                ' The bold font is created for each draw and released by Using, so no font handle
                ' is kept between paints.
                Using boldFont As New Font(e.Font, FontStyle.Bold)
                    .DrawString(list.Items(e.Index).ToString(), boldFont, Brushes.Red, New PointF(e.Bounds.X, (e.Bounds.Y)))
                End Using
            End With

            e.DrawFocusRectangle()
            Return
        End If
        e.DrawBackground()
        With e.Graphics
            .FillRectangle(Brushes.White, e.Bounds)
            .DrawString(list.Items(e.Index).ToString(), e.Font, Brushes.Black, New PointF(e.Bounds.X, (e.Bounds.Y)))
        End With

        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Draws the same way as the file list: bold red for a marker row at index 0, regular black for
    ''' all others.
    ''' </summary>
    Private Sub FolderRuleListBox_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles FolderRuleListBox.DrawItem
        Dim list As ListBox = DirectCast(sender, ListBox)
        If e.Index = -1 Then Exit Sub
        If e.Index = 0 AndAlso String.Equals(list.Items(e.Index).ToString, My.Resources.Commons.NohwndTrue, StringComparison.InvariantCultureIgnoreCase) Then
            e.DrawBackground()
            With e.Graphics
                .FillRectangle(Brushes.White, e.Bounds)
                Using boldFont As New Font(e.Font, FontStyle.Bold)
                    .DrawString(list.Items(e.Index).ToString(), boldFont, Brushes.Red, New PointF(e.Bounds.X, (e.Bounds.Y)))
                End Using
            End With

            e.DrawFocusRectangle()
            Return
        End If
        e.DrawBackground()
        With e.Graphics
            .FillRectangle(Brushes.White, e.Bounds)
            .DrawString(list.Items(e.Index).ToString(), e.Font, Brushes.Black, New PointF(e.Bounds.X, (e.Bounds.Y)))
        End With

        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' The tooltip shows the full text of the hovered row, which helps when a rule is too long for
    ''' the list width.
    ''' </summary>
    Private Sub FileRuleListBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FileRuleListBox.MouseMove
        Dim index = FileRuleListBox.IndexFromPoint(e.Location)
        If (index <> -1) Then
            ' The Count check guards against an index past the last item before Items is indexed.
            If (index < FileRuleListBox.Items.Count) Then
                ' The tooltip is updated only when the text changes, so moving within the same row
                ' does not reset it on every event.
                If (toolTip.GetToolTip(FileRuleListBox) <> FileRuleListBox.Items(index).ToString()) Then
                    toolTip.SetToolTip(FileRuleListBox, FileRuleListBox.Items(index).ToString())
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows the hovered folder rule as a tooltip, following the same steps as the file list.
    ''' </summary>
    Private Sub FolderRuleListBox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FolderRuleListBox.MouseMove
        Dim index = FolderRuleListBox.IndexFromPoint(e.Location)
        If (index <> -1) Then
            If (index < FolderRuleListBox.Items.Count) Then
                If (toolTip.GetToolTip(FolderRuleListBox) <> FolderRuleListBox.Items(index).ToString()) Then
                    toolTip.SetToolTip(FolderRuleListBox, FolderRuleListBox.Items(index).ToString())
                End If
            End If

        End If

    End Sub
#End Region

End Class
End Namespace
