' Wizard page where the user picks which files and folders an import task takes in. Basic mode
' uses free-text queries, and advanced mode uses rule lists built in a dialog. Load takes the task
' settings from the navigator, copies the file and folder rule settings into fields, sets the mode
' radio buttons and fills either the query boxes or the rule list boxes. The Condition button
' handlers open the builder dialog for the current mode and write its result back into the shared
' settings and the lists. Save copies query text, mode, level and apply-to-all back and derives
' each ApplyImportCondition from the remaining rule count.
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.UI
Imports System.Windows.Forms
Imports Pelvera.Dockit.UIManagement.Dialogs

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Public Class FilterConditionsPage
    Implements Pelvera.Windows.Application.UI.IWizardViewTransition

#Region "private members"
    ''' <summary>
    ''' A single tooltip serves both list boxes; the MouseMove handlers swap its text to the item
    ''' under the cursor.
    ''' </summary>
    Dim toolTip As New ToolTip
    Private _fileMetadataRuleSettings As MetadataRuleSettings
    Private _folderMetadataRuleSettings As FolderMetadataRuleSettings
    ''' <summary>
    ''' Page-side copies of ImportIfRuleSatisfied, handed to ImportConditionDialog as its starting
    ''' value and replaced when that dialog returns OK with rules.
    ''' </summary>
    Dim _fileImportIfRuleSatisified As Boolean = True
    Dim _folderImportIfRuleSatisified As Boolean = True
    Private _isApplyImportCondition = False
    Private _isApplyToAll As Boolean = True
    ''' <summary>
    ''' Folder level and apply-to-all are held here between dialog runs and reach the folder
    ''' settings only in Save.
    ''' </summary>
    Private _level As Integer = 1
    Private _settings As TaskSettings
    ''' <summary>
    ''' Stays False while Load sets the radio buttons, whose CheckedChanged would otherwise clear
    ''' the rules just loaded; Load sets it True at the end so any later mode switch clears both
    ''' rule sets.
    ''' </summary>
    Private isClearRules As Boolean = False
#End Region

    ''' <summary>
    ''' Keeps the given settings until Load replaces them with the navigator's own.
    ''' </summary>
    Public Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)
        MyBase.New(viewName)
        _settings = taskSettings
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public ReadOnly Property SupportsBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator has a previous view name.
            Return Navigator.PreviousViewName <> String.Empty

        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page, or on any page when GetWizardObjectIsNewValue
            ' returns False for the parent form; Or evaluates both sides.
            Return (Navigator.NextViewName = String.Empty) Or Not (WizardContainer.GetWizardObjectIsNewValue(ParentForm))
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Windows.Application.UI.IWizardViewTransition.ValidateOnBack

        Get
            ' Going back skips validation of this page.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Reports the error twice, as an icon to the right of the control and as a modal message box
    ''' titled with the hosting form's text, so the control must sit on a form.
    ''' </summary>
    Protected Sub SetError(ByVal control As Control, ByVal Message As String)

        FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        FormViewError.SetError(control, Message)

        System.Windows.Forms.MessageBox.Show(Message, control.FindForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

    Protected Sub ClearError(ByVal control As Control)
        ' An empty message removes the control's error icon.
        FormViewError.SetError(control, "")
    End Sub

    Protected Function GetError(ByVal control As Control) As String
        Return FormViewError.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        FormViewError.Clear()
    End Sub

    ''' <summary>
    ''' Advanced mode (RuleMode not 0) loads both rule lists. Basic mode shows the stored queries,
    ''' and where a query is empty it clears the matching rule collection. Save then sees zero rules
    ''' and sets that ApplyImportCondition to False.
    ''' </summary>
    Private Sub basicLoad()

        If _settings.Rule.RuleMode <> 0 Then

            ' The file rule's RuleMode alone decides the mode for folders as well.
            LoadFileRules(_settings.Rule.Rules.Rules, _settings.Rule.Rules.DisplayRules)
            LoadFolderRules(_settings.FolderRule.Rules.Rules(), _settings.FolderRule.Rules.DisplayRules())
        Else
            tbItemQuery.Text = _settings.Rule.FileRuleQuery

            If tbItemQuery.Text = String.Empty Then
                _settings.Rule.Rules.Clear()
            End If
            tbFolderQuery.Text = _settings.FolderRule.FolderRuleQuery

            If tbFolderQuery.Text = String.Empty Then
                _settings.FolderRule.Rules.Clear()
            End If


        End If

    End Sub

    Public Overrides Sub Load()
        MyBase.Load()

        ' The navigator must implement IFilesystemImporttoLibrary, or CType throws
        ' InvalidCastException.
        _settings = CType(Navigator, IFilesystemImporttoLibrary).Tasksettings

        _isApplyImportCondition = _settings.Rule.ApplyImportCondition
        _fileMetadataRuleSettings = _settings.Rule
        _folderMetadataRuleSettings = _settings.FolderRule
        _fileImportIfRuleSatisified = _fileMetadataRuleSettings.ImportIfRuleSatisfied
        _folderImportIfRuleSatisified = _folderMetadataRuleSettings.ImportIfRuleSatisfied
        _level = _folderMetadataRuleSettings.Level
        _isApplyToAll = _folderMetadataRuleSettings.ApplyToAll

        ' Setting Checked raises CheckedChanged, which switches control visibility. In basic mode
        ' it also empties both query boxes, which is why basicLoad runs afterwards. isClearRules
        ' is still False here, so the stored rules survive.
        If _fileMetadataRuleSettings.RuleMode = 0 Then
            BasicRadioButton.Checked = True
            AdvancedApplyRadioButton.Checked = False

        Else
            AdvancedApplyRadioButton.Checked = True
            BasicRadioButton.Checked = False
        End If

        basicLoad()

        isClearRules = True

        ' Owner drawing is what makes the DrawItem handlers below run.
        FileRuleListBox.DrawMode = DrawMode.OwnerDrawFixed
        FolderRuleListBox.DrawMode = DrawMode.OwnerDrawFixed

    End Sub

    ''' <summary>
    ''' A query is saved only from a visible box; in advanced mode the boxes are hidden and empty
    ''' strings are stored. RuleMode is 0 when Basic is checked, otherwise 1.
    ''' </summary>
    Private Sub SaveRules()
        If tbItemQuery.Visible Then
            _fileMetadataRuleSettings.FileRuleQuery = tbItemQuery.Text
        Else
            _fileMetadataRuleSettings.FileRuleQuery = String.Empty
        End If
        If tbFolderQuery.Visible Then
            _folderMetadataRuleSettings.FolderRuleQuery = tbFolderQuery.Text
        Else
            _folderMetadataRuleSettings.FolderRuleQuery = String.Empty
        End If

        _fileMetadataRuleSettings.RuleMode = CInt(IIf(BasicRadioButton.Checked, 0, 1))
    End Sub

    ''' <summary>
    ''' Adds no checks of its own; the page is valid exactly when the base is.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If Not MyBase.Validate() Then
            Validate = False
            Exit Function
        End If
        Return True
    End Function

    ''' <summary>
    ''' Example: if the file builder left 3 rules and the folder builder none, the file
    ''' ApplyImportCondition becomes True and the folder one False.
    ''' </summary>
    Public Overrides Sub Save()
        MyBase.Save()
        SaveRules()

        'If no rules are specified in the Rule Builder, then assign
        'ApplyImportCondition=false.
        If _fileMetadataRuleSettings.Rules.Rules.Count > 0 Then
            _fileMetadataRuleSettings.ApplyImportCondition = True
        Else
            _fileMetadataRuleSettings.ApplyImportCondition = False
        End If

        If _folderMetadataRuleSettings.Rules.Rules.Count > 0 Then
            _folderMetadataRuleSettings.ApplyImportCondition = True
        Else
            _folderMetadataRuleSettings.ApplyImportCondition = False
        End If
        _folderMetadataRuleSettings.Level = _level
        _folderMetadataRuleSettings.ApplyToAll = _isApplyToAll
    End Sub

    ''' <summary>
    ''' Rebuilds the list only when there is at least one internal rule; with none, current items
    ''' stay, so callers clear first. Display rules are paired with internal rules by index. When
    ''' ImportIfRuleSatisfied is False, a bo.bhe item goes first, so 2 rules yield 3 items.
    ''' </summary>
    Private Sub LoadFolderRules(ByVal internalRules As Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal externalRules As Collections.ObjectModel.ReadOnlyCollection(Of String))
        With internalRules
            If .Count > 0 Then
                FolderRuleListBox.Items.Clear()

                Dim i As Integer = 0
                If _folderMetadataRuleSettings.ImportIfRuleSatisfied = False Then
                    FolderRuleListBox.Items.Add(New Pelvera.Dockit.UIManagement.Dialogs.RuleInfo(bo.bhe, bo.bhe))
                End If

                For Each rule As String In internalRules
                    FolderRuleListBox.Items.Add(New Pelvera.Dockit.UIManagement.Dialogs.RuleInfo(externalRules(i), rule))
                    i = i + 1
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same as LoadFolderRules but for the file list and file settings.
    ''' </summary>
    Private Sub LoadFileRules(ByVal internalRules As Collections.ObjectModel.ReadOnlyCollection(Of String), ByVal externalRules As Collections.ObjectModel.ReadOnlyCollection(Of String))
        With internalRules
            If .Count > 0 Then
                FileRuleListBox.Items.Clear()

                Dim i As Integer = 0
                If _fileMetadataRuleSettings.ImportIfRuleSatisfied = False Then
                    FileRuleListBox.Items.Add(New Pelvera.Dockit.UIManagement.Dialogs.RuleInfo(bo.bhe, bo.bhe))
                End If

                For Each rule As String In internalRules
                    FileRuleListBox.Items.Add(New Pelvera.Dockit.UIManagement.Dialogs.RuleInfo(externalRules(i), rule))
                    i = i + 1
                Next
            End If
        End With
    End Sub


    ''' <summary>
    ''' In basic mode the query dialog (False selects the file side) fills and shows tbItemQuery; on
    ''' cancel the text is unchanged. In advanced mode the current list items go to
    ''' ImportConditionDialog. On OK with rules, the settings' rule collection is rebuilt from each
    ''' RuleInfo's display/internal pair and the list is reloaded from settings. On cancel the list
    ''' is also rebuilt from the stored settings.
    ''' </summary>
    Private Sub FileCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileCondition.Click

        If (BasicRadioButton.Checked) Then
            Dim dialog As New Pelvera.Dockit.UIManagement.Dialogs.BuildFilterConditionDialog(False, _settings)

            If (dialog.ShowDialog() = DialogResult.OK) Then
                tbItemQuery.Visible = True
                FileRuleListBox.Visible = False
                tbItemQuery.Text = dialog.Query
            End If
            dialog.Dispose()
        Else
            Dim rules As ListBox.ObjectCollection = FileRuleListBox.Items
            Dim dialog As New Pelvera.Dockit.UIManagement.Dialogs.ImportConditionDialog(_settings, rules, False)
            dialog.ImportIfSatisfied = _fileImportIfRuleSatisified

            If (dialog.ShowDialog() = DialogResult.OK) Then

                If Not (dialog.Rules Is Nothing) Then
                    FileRuleListBox.Items.Clear()
                    _fileMetadataRuleSettings.Rules.Clear()
                    _fileMetadataRuleSettings.ImportIfRuleSatisfied = dialog.ImportIfSatisfied
                    _fileImportIfRuleSatisified = dialog.ImportIfSatisfied

                    For Each rule As Pelvera.Dockit.UIManagement.Dialogs.RuleInfo In dialog.Rules
                        _fileMetadataRuleSettings.Rules.AddRule(rule.DisplayRule, rule.InternalRule)
                    Next

                    LoadFileRules(_fileMetadataRuleSettings.Rules.Rules(), _fileMetadataRuleSettings.Rules.DisplayRules())
                End If
            Else
                FileRuleListBox.Items.Clear()
                LoadFileRules(_fileMetadataRuleSettings.Rules.Rules(), _fileMetadataRuleSettings.Rules.DisplayRules())
            End If
        End If

        ' The page is marked dirty whether or not the dialog was accepted.
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Folder counterpart of FileCondition_Click; the advanced dialog also receives and returns the
    ''' apply-to-all flag and the level.
    ''' </summary>
    Private Sub FolderCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderCondition.Click

        If (BasicRadioButton.Checked) Then

            Dim dialog As New Pelvera.Dockit.UIManagement.Dialogs.BuildFilterConditionDialog(True, _settings)

            If (dialog.ShowDialog() = DialogResult.OK) Then
                tbFolderQuery.Visible = True
                FolderRuleListBox.Visible = False
                tbFolderQuery.Text = dialog.Query
            End If
            dialog.Dispose()
        Else

            Dim dialog As New Pelvera.Dockit.UIManagement.Dialogs.ImportConditionDialog(_settings, FolderRuleListBox.Items, True)
            dialog.ImportIfSatisfied = _folderImportIfRuleSatisified
            dialog.ApplyForAll = _isApplyToAll
            dialog.Level = _level


            If (dialog.ShowDialog() = DialogResult.OK) Then
                If Not (dialog.Rules Is Nothing) Then
                    FolderRuleListBox.Items.Clear()
                    _folderMetadataRuleSettings.Rules.Clear()
                    _folderMetadataRuleSettings.ImportIfRuleSatisfied = dialog.ImportIfSatisfied
                    _folderImportIfRuleSatisified = dialog.ImportIfSatisfied
                    _folderMetadataRuleSettings.ApplyToAll = dialog.ApplyForAll
                    _isApplyToAll = dialog.ApplyForAll
                    ' Level reaches the folder settings only in Save, from this field.
                    _level = dialog.Level

                    For Each rule As Pelvera.Dockit.UIManagement.Dialogs.RuleInfo In dialog.Rules
                        _folderMetadataRuleSettings.Rules.AddRule(rule.DisplayRule, rule.InternalRule)
                    Next

                    LoadFolderRules(_folderMetadataRuleSettings.Rules.Rules(), _folderMetadataRuleSettings.Rules.DisplayRules())
                End If
            Else
                FolderRuleListBox.Items.Clear()
                LoadFolderRules(_folderMetadataRuleSettings.Rules.Rules(), _folderMetadataRuleSettings.Rules.DisplayRules())
            End If

        End If

        IsDirty = True
    End Sub

    ''' <summary>
    ''' Handles changes of either radio button and marks the page dirty each time.
    ''' </summary>
    Private Sub DontApplyRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasicRadioButton.CheckedChanged, AdvancedApplyRadioButton.CheckedChanged

        RulesPanel.Enabled = True
        _isApplyImportCondition = True
        InvalidateRuleControls()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Basic mode shows and empties the query boxes; advanced mode shows the rule lists. Once Load
    ''' has finished, isClearRules is True, so every switch also clears both stored rule collections
    ''' and both lists.
    ''' </summary>
    Private Sub InvalidateRuleControls()
        If BasicRadioButton.Checked Then
            tbFolderQuery.Visible = True
            tbItemQuery.Visible = True
            FolderRuleListBox.Visible = False
            FileRuleListBox.Visible = False
            tbFolderQuery.Clear()
            tbItemQuery.Clear()
        Else

            tbFolderQuery.Visible = False
            tbItemQuery.Visible = False
            FolderRuleListBox.Visible = True
            FileRuleListBox.Visible = True
        End If

        If isClearRules Then

            _settings.FolderRule.Rules.Clear()
            FolderRuleListBox.Items.Clear()
            _settings.Rule.Rules.Clear()
            FileRuleListBox.Items.Clear()

        End If
    End Sub

    ''' <summary>
    ''' Index is -1 when there is no item to draw. Only a first item equal to bo.bhe
    ''' (case-insensitive) is drawn bold red; others are black. The white fill paints over the
    ''' background that DrawBackground drew, including the selection colour.
    ''' </summary>
    Private Sub FileRuleListBox_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles FileRuleListBox.DrawItem
        Dim listBoxObj As ListBox = CType(sender, ListBox)
        If e.Index <> -1 Then
            If e.Index = 0 AndAlso String.Equals(listBoxObj.Items(e.Index).ToString, bo.bhe, StringComparison.InvariantCultureIgnoreCase) Then
                e.DrawBackground()
                With e.Graphics
                    .FillRectangle(Brushes.White, e.Bounds)
                    ' The bold font is created and disposed on each paint of that item.
                    Using boldFont As New Font(e.Font, FontStyle.Bold)
                        .DrawString(listBoxObj.Items(e.Index).ToString(), boldFont, Brushes.Red, New Point(e.Bounds.X, e.Bounds.Y))
                    End Using
                End With

                e.DrawFocusRectangle()
            Else
                e.DrawBackground()
                With e.Graphics
                    .FillRectangle(Brushes.White, e.Bounds)
                    .DrawString(listBoxObj.Items(e.Index).ToString(), e.Font, Brushes.Black, New Point(e.Bounds.X, e.Bounds.Y))
                End With

                e.DrawFocusRectangle()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same drawing rules as FileRuleListBox_DrawItem, for the folder list.
    ''' </summary>
    Private Sub FolderRuleListBox_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles FolderRuleListBox.DrawItem
        Dim listBoxObj As ListBox = CType(sender, ListBox)
        If e.Index <> -1 Then
            If e.Index = 0 AndAlso String.Equals(listBoxObj.Items(e.Index).ToString, bo.bhe, StringComparison.InvariantCultureIgnoreCase) Then
                e.DrawBackground()
                With e.Graphics
                    .FillRectangle(Brushes.White, e.Bounds)
                    Using boldFont As New Font(e.Font, FontStyle.Bold)
                        .DrawString(listBoxObj.Items(e.Index).ToString(), boldFont, Brushes.Red, New Point(e.Bounds.X, e.Bounds.Y))
                    End Using
                End With

                e.DrawFocusRectangle()
            Else
                e.DrawBackground()
                With e.Graphics
                    .FillRectangle(Brushes.White, e.Bounds)
                    .DrawString(listBoxObj.Items(e.Index).ToString(), e.Font, Brushes.Black, New Point(e.Bounds.X, e.Bounds.Y))
                End With

                e.DrawFocusRectangle()
            End If
        End If
    End Sub

    Private Sub FileRuleListBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FileRuleListBox.MouseMove
        'Get index of item at current mouse location
        Dim index As Integer = Me.FileRuleListBox.IndexFromPoint(e.Location)
        ' IndexFromPoint gives -1 when no item is under the cursor. The tooltip is reset only when
        ' its text differs, not on every mouse move.
        If index <> -1 AndAlso index < Me.FileRuleListBox.Items.Count AndAlso toolTip.GetToolTip(FileRuleListBox) <> Me.FileRuleListBox.Items(index).ToString() Then
            'Set the new tooltip.
            toolTip.SetToolTip(Me.FileRuleListBox, Me.FileRuleListBox.Items(index).ToString())
        End If
    End Sub

    Private Sub FolderRuleListBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FolderRuleListBox.MouseMove
        'Get index of item at current mouse location
        Dim index As Integer = Me.FolderRuleListBox.IndexFromPoint(e.Location)
        ' Same check as the file list, using the shared tooltip.
        If index <> -1 AndAlso index < Me.FolderRuleListBox.Items.Count AndAlso toolTip.GetToolTip(Me.FolderRuleListBox) <> Me.FolderRuleListBox.Items(index).ToString() Then
            'Set the new tooltip.
            toolTip.SetToolTip(Me.FolderRuleListBox, Me.FolderRuleListBox.Items(index).ToString())
        End If
    End Sub

    ''' <summary>
    ''' Writes RuleMode into the shared settings at once; Save sets it again from the radio buttons.
    ''' </summary>
    Private Sub BasicRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BasicRadioButton.Click
        _fileMetadataRuleSettings.RuleMode = 0

    End Sub

    ''' <summary>
    ''' Sets advanced mode immediately, matching the value SaveRules later derives.
    ''' </summary>
    Private Sub AdvancedApplyRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvancedApplyRadioButton.Click

        _fileMetadataRuleSettings.RuleMode = 1
    End Sub

End Class

End Namespace
