' What the other version's conflict-rule page (App/Filters/AdvancedFilterPage, TaskWizard2's filter page) calls and no
' file holds, joined to 010's model as its built twin Wizard/Pages/FilterConditionsPage reads the same rules:
' - ImportSettings (project alias) = ImportModel.ContentSource, the task the page hands RuleEditorForm;
' - ConflictResolutionSettings = the task's file rules (010's MetadataRuleSettings, ConflictSettings) or folder rules
'   (FolderMetadataRuleSettings, FolderConflictSettings): ConflictRulesExist/UpdateApplyRule = ApplyImportCondition,
'   ImportIfSatisfied/UpdateImportIfSatisfy = ImportIfRuleSatisfied, ConflictResolutionRule = the rule rows
'   (StringCondition = DisplayRules, StringRules = Rules, AddConflictRule = AddRule, RemoveAll = Clear);
' - ImportModel.TaskManagementMainForm: the form that holds the task (TaskWizardForm's TaskSettings); the page reads it
'   from its form (DockManagerMainForm);
' - the page's own LocRM texts and product name (placeholders: each is its key), SetFocus_OnErrors, MakeControlDirty
'   (marks the page changed) and IsOptionalPage (set by its designer).
Namespace App.Filters

    Partial Class AdvancedFilterPage

        ''' <summary>Whether the wizard may pass the page without a change (set by its designer).</summary>
        Public Property IsOptionalPage As Boolean

        Private ReadOnly Property DockManagerMainForm() As Form
            Get
                Return FindForm()
            End Get
        End Property

        Private Sub SetFocus_OnErrors(ByVal control As Control)
            control.Focus()
        End Sub

        Private Sub MakeControlDirty(ByVal changed As Boolean)
            IsDirty = changed
        End Sub

        ''' <summary>The page's texts (placeholders: each is its key).</summary>
        Private NotInheritable Class LocRM
            Public Shared Function GetString(ByVal key As String) As String
                Return key
            End Function
        End Class

        ''' <summary>The product's name in the page's message boxes (placeholder).</summary>
        Private NotInheritable Class DockKitResources_Renamed
            Public Shared ReadOnly Instance As New DockKitResources_Renamed()
            Public ReadOnly Property ProductName() As String
                Get
                    Return NameOf(ProductName)
                End Get
            End Property
        End Class

    End Class

    ''' <summary>The task's file or folder rules under the names the page reads them by.</summary>
    Public Class ConflictResolutionSettings
        Private ReadOnly _fileRules As Pelvera.Dockit.Importing.Model.MetadataRuleSettings
        Private ReadOnly _folderRules As Pelvera.Dockit.Importing.Model.FolderMetadataRuleSettings

        Public Sub New(ByVal fileRules As Pelvera.Dockit.Importing.Model.MetadataRuleSettings)
            _fileRules = fileRules
        End Sub

        Public Sub New(ByVal folderRules As Pelvera.Dockit.Importing.Model.FolderMetadataRuleSettings)
            _folderRules = folderRules
        End Sub

        Public ReadOnly Property ConflictRulesExist() As Boolean
            Get
                If _fileRules IsNot Nothing Then Return _fileRules.ApplyImportCondition
                Return _folderRules.ApplyImportCondition
            End Get
        End Property

        Public Sub UpdateApplyRule(ByVal apply As Boolean)
            If _fileRules IsNot Nothing Then _fileRules.ApplyImportCondition = apply Else _folderRules.ApplyImportCondition = apply
        End Sub

        Public ReadOnly Property ImportIfSatisfied() As Boolean
            Get
                If _fileRules IsNot Nothing Then Return _fileRules.ImportIfRuleSatisfied
                Return _folderRules.ImportIfRuleSatisfied
            End Get
        End Property

        Public Sub UpdateImportIfSatisfy(ByVal importIfSatisfied As Boolean)
            If _fileRules IsNot Nothing Then _fileRules.ImportIfRuleSatisfied = importIfSatisfied Else _folderRules.ImportIfRuleSatisfied = importIfSatisfied
        End Sub

        Public ReadOnly Property ConflictResolutionRule() As ConflictResolutionRule
            Get
                If _fileRules IsNot Nothing Then Return New ConflictResolutionRule(_fileRules.Rules)
                Return New ConflictResolutionRule(_folderRules.Rules)
            End Get
        End Property
    End Class

    ''' <summary>The rule rows of a task's file or folder rules (display text and internal rule).</summary>
    Public Class ConflictResolutionRule
        Private ReadOnly _fileRule As Pelvera.Dockit.Importing.Model.MetadataRule
        Private ReadOnly _folderRule As Pelvera.Dockit.Importing.Model.FolderMetadataRule

        Public Sub New(ByVal fileRule As Pelvera.Dockit.Importing.Model.MetadataRule)
            _fileRule = fileRule
        End Sub

        Public Sub New(ByVal folderRule As Pelvera.Dockit.Importing.Model.FolderMetadataRule)
            _folderRule = folderRule
        End Sub

        Public ReadOnly Property StringRules() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Get
                If _fileRule IsNot Nothing Then Return _fileRule.Rules()
                Return _folderRule.Rules()
            End Get
        End Property

        Public ReadOnly Property StringCondition() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Get
                If _fileRule IsNot Nothing Then Return _fileRule.DisplayRules()
                Return _folderRule.DisplayRules()
            End Get
        End Property

        Public Sub AddConflictRule(ByVal condition As String, ByVal rule As String)
            If _fileRule IsNot Nothing Then _fileRule.AddRule(condition, rule) Else _folderRule.AddRule(condition, rule)
        End Sub

        Public Sub RemoveAll()
            If _fileRule IsNot Nothing Then _fileRule.Clear() Else _folderRule.Clear()
        End Sub
    End Class

End Namespace

Namespace ImportModel

    ''' <summary>The form that holds the task the wizard's pages edit (TaskWizardForm: its TaskSettings).</summary>
    Public Interface TaskManagementMainForm
        ReadOnly Property Tasksettings() As ContentSource
    End Interface

    Partial Public Class ContentSource
        ''' <summary>The task's file rules (010's Rule).</summary>
        Public ReadOnly Property ConflictSettings() As App.Filters.ConflictResolutionSettings
            Get
                Return New App.Filters.ConflictResolutionSettings(Rule)
            End Get
        End Property

        ''' <summary>The task's folder rules (010's FolderRule).</summary>
        Public ReadOnly Property FolderConflictSettings() As App.Filters.ConflictResolutionSettings
            Get
                Return New App.Filters.ConflictResolutionSettings(FolderRule)
            End Get
        End Property
    End Class

End Namespace
