' What the other-version file/folder rules page (App/Scheduling/FileFolderRulesView) calls and no file holds, joined to
' 010's rule settings as its built twin (Wizard/Pages/FilterConditionsPage) reads them:
' - TaskSettings2.GetImportContainer = the file rules (010's MetadataRuleSettings, TaskSettings.Rule),
'   GetSourceContainer = the folder rules (FolderMetadataRuleSettings, TaskSettings.FolderRule); a container's
'   conditions are its rules: GetFields = DisplayRules, GetOperators = Rules (the query each display rule stands for),
'   Add = AddRule; ApplyRules = ApplyImportCondition, ImportIfSatisfied = ImportIfRuleSatisfied, ApplyForAll = ApplyToAll;
' - the navigator it takes the task from (App2.TaskNavigator: the holder of the task's settings);
' - its string table ResourceBundle (placeholders: each text is its own name).
' Its rule dialog (ActivityDialogs.RuleEditorDialog) and rule item (ActivityDialogs.RuleItem) are the twin's
' ImportConditionDialog and RuleInfo (same constructor and members): the page names those (Field = DisplayRule,
' ConditionOperator = InternalRule), as the dialog fills the page's list with RuleInfo items.
Namespace App.Scheduling

    Friend NotInheritable Class ResourceBundle
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ERROR_APPLY_FILTER_BASED_ON_SELECTION As String
            Get
                Return NameOf(ERROR_APPLY_FILTER_BASED_ON_SELECTION)
            End Get
        End Property

        Public Shared ReadOnly Property MessageTitle As String
            Get
                Return NameOf(MessageTitle)
            End Get
        End Property

        Public Shared ReadOnly Property TaskSettingApplyOnAllCondition As String
            Get
                Return NameOf(TaskSettingApplyOnAllCondition)
            End Get
        End Property
    End Class

    Partial Class FileFolderRulesView
        Private taskSettings As App2.TaskSettings2
        Private importContainer As App2.RuleContainer
        Private SourceContainer As App2.RuleContainer
    End Class

End Namespace

Namespace App2

    Public Interface TaskNavigator
        Inherits ITaskSettingsHost
    End Interface

    Partial Public Class TaskSettings2

        Public Function GetImportContainer() As RuleContainer
            Dim settings As Pelvera.Dockit.Importing.Model.MetadataRuleSettings = Rule
            Return New RuleContainer(
                Function() settings.ApplyImportCondition, Sub(value) settings.ApplyImportCondition = value,
                Function() settings.ImportIfRuleSatisfied, Sub(value) settings.ImportIfRuleSatisfied = value,
                Nothing, Nothing, Nothing, Nothing,
                New RuleConditions(Function() settings.Rules.Rules(), Function() settings.Rules.DisplayRules(),
                                   Sub(field, rule) settings.Rules.AddRule(field, rule), Sub() settings.Rules.Clear()))
        End Function

        Public Function GetSourceContainer() As RuleContainer
            Dim settings As Pelvera.Dockit.Importing.Model.FolderMetadataRuleSettings = FolderRule
            Return New RuleContainer(
                Function() settings.ApplyImportCondition, Sub(value) settings.ApplyImportCondition = value,
                Function() settings.ImportIfRuleSatisfied, Sub(value) settings.ImportIfRuleSatisfied = value,
                Function() settings.Level, Sub(value) settings.Level = value,
                Function() settings.ApplyToAll, Sub(value) settings.ApplyToAll = value,
                New RuleConditions(Function() settings.Rules.Rules(), Function() settings.Rules.DisplayRules(),
                                   Sub(field, rule) settings.Rules.AddRule(field, rule), Sub() settings.Rules.Clear()))
        End Function

    End Class

    ''' <summary>The file or folder rules of a task as FileFolderRulesView reads and sets them.</summary>
    Public Class RuleContainer
        Private ReadOnly _getApplyRules As Func(Of Boolean)
        Private ReadOnly _setApplyRules As Action(Of Boolean)
        Private ReadOnly _getImportIfSatisfied As Func(Of Boolean)
        Private ReadOnly _setImportIfSatisfied As Action(Of Boolean)
        Private ReadOnly _getLevel As Func(Of Integer)
        Private ReadOnly _setLevel As Action(Of Integer)
        Private ReadOnly _getApplyForAll As Func(Of Boolean)
        Private ReadOnly _setApplyForAll As Action(Of Boolean)
        Private ReadOnly _conditions As RuleConditions

        Public Sub New(ByVal getApplyRules As Func(Of Boolean), ByVal setApplyRules As Action(Of Boolean),
                       ByVal getImportIfSatisfied As Func(Of Boolean), ByVal setImportIfSatisfied As Action(Of Boolean),
                       ByVal getLevel As Func(Of Integer), ByVal setLevel As Action(Of Integer),
                       ByVal getApplyForAll As Func(Of Boolean), ByVal setApplyForAll As Action(Of Boolean),
                       ByVal conditions As RuleConditions)
            _getApplyRules = getApplyRules
            _setApplyRules = setApplyRules
            _getImportIfSatisfied = getImportIfSatisfied
            _setImportIfSatisfied = setImportIfSatisfied
            _getLevel = getLevel
            _setLevel = setLevel
            _getApplyForAll = getApplyForAll
            _setApplyForAll = setApplyForAll
            _conditions = conditions
        End Sub

        Public Function GetApplyRules() As Boolean
            Return _getApplyRules()
        End Function

        Public Sub SetApplyRules(ByVal value As Boolean)
            _setApplyRules(value)
        End Sub

        Public Function GetImportIfSatisfied() As Boolean
            Return _getImportIfSatisfied()
        End Function

        Public Sub SetImportIfSatisfied(ByVal value As Boolean)
            _setImportIfSatisfied(value)
        End Sub

        ''' <summary>The folder depth the folder rules apply from (folder rules only).</summary>
        Public Function GetLevel() As Integer
            Return _getLevel()
        End Function

        Public Sub SetLevel(ByVal value As Integer)
            _setLevel(value)
        End Sub

        Public Function GetApplyForAll() As Boolean
            Return _getApplyForAll()
        End Function

        Public Sub SetApplyForAll(ByVal value As Boolean)
            _setApplyForAll(value)
        End Sub

        Public Function GetConditions() As RuleConditions
            Return _conditions
        End Function
    End Class

    ''' <summary>A container's rules: each display rule (field) with the query it stands for (operator).</summary>
    Public Class RuleConditions
        Private ReadOnly _getRules As Func(Of System.Collections.ObjectModel.ReadOnlyCollection(Of String))
        Private ReadOnly _getDisplayRules As Func(Of System.Collections.ObjectModel.ReadOnlyCollection(Of String))
        Private ReadOnly _add As Action(Of String, String)
        Private ReadOnly _clear As Action

        Public Sub New(ByVal getRules As Func(Of System.Collections.ObjectModel.ReadOnlyCollection(Of String)),
                       ByVal getDisplayRules As Func(Of System.Collections.ObjectModel.ReadOnlyCollection(Of String)),
                       ByVal add As Action(Of String, String), ByVal clear As Action)
            _getRules = getRules
            _getDisplayRules = getDisplayRules
            _add = add
            _clear = clear
        End Sub

        Public Function GetOperators() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return _getRules()
        End Function

        Public Function GetFields() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return _getDisplayRules()
        End Function

        Public Sub Add(ByVal field As String, ByVal rule As String)
            _add(field, rule)
        End Sub

        Public Sub Clear()
            _clear()
        End Sub
    End Class

End Namespace
