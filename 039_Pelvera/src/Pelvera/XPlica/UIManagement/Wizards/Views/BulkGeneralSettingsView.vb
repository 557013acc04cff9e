' Backs a wizard page that edits the bulk general settings of a task: whether descendants are
' included (Content, All or None) and whether dependencies are excluded. The constructor keeps the
' task settings and their bulk settings object. Load adapts the controls to the task type and
' copies the stored choices into them. Save writes the controls back and marks the navigator
' dirty. The transition properties let the wizard host enable Cancel, Back, Next and Finish from
' the navigator's neighbouring view names.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model
Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Partial Class BulkGeneralSettingsView
    Inherits WizardViews.WizardPageBase
    Implements IWizardViewTransition
    Dim _taskSettings As TaskSettings
    ''' <summary>
    ''' Captured once in the constructor and read by Load; Save writes through
    ''' _taskSettings.BulkGeneralSettings instead.
    ''' </summary>
    Dim _bulkGeneralOptions As BulkGeneralSettings
    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        _bulkGeneralOptions = _taskSettings.BulkGeneralSettings
        InitializeComponent()
    End Sub

#Region "IWizardTransition"
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            ' Always True, so Cancel is offered on every step.
            Return 1 = 1
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only when no next view follows this one, making it the exact
            ' opposite of SupportsNext.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Always False, so going back skips validation.
            Return 1 = 0
        End Get
    End Property
#End Region

#Region "Methods"
    Public Overrides Sub Load()
        Try
            ' "SiteCollection" and "Site" share one layout; any other task type leaves the
            ' designer layout unchanged.
            Select Case _taskSettings.TaskType
                Case "SiteCollection"
                    IncludeDescandantsForSite()
                Case "Site"
                    IncludeDescandantsForSite()
                Case "List"
                    IncludeDescandantsForList()
                Case "Folder"
                    IncludeDescandantsForFolder()
            End Select
            ' If the stored value matches none of the three cases, no radio button is checked by
            ' this step.
            Select Case _bulkGeneralOptions.option
                Case BulkGeneralSettings.IncludeDescendants.Content
                    MigrateContentOption.Checked = True
                Case BulkGeneralSettings.IncludeDescendants.All
                    MigrateAllOption.Checked = True
                Case BulkGeneralSettings.IncludeDescendants.None
                    MigrateNoneOption.Checked = True
            End Select
            Select Case _bulkGeneralOptions.DependentOption
                Case BulkGeneralSettings.Dependencies.Exclude
                    ExcludeDependenciesOption.Checked = True
                Case BulkGeneralSettings.Dependencies.Include
                    ' Unchecking is needed because the checkbox may already be checked; any other
                    ' dependency value leaves it as it is.
                    ExcludeDependenciesOption.Checked = False
            End Select
        Catch ex As Exception
            ' Only the message is logged, and the exception is swallowed so the base Load in
            ' Finally still runs.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BulkGeneralSettingsView", "Load", ex.Message)
        Finally
            MyBase.Load()
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            ' The order sets precedence: Content, then All, then None as fallback, so with nothing
            ' checked None is saved.
            If MigrateContentOption.Checked Then
                _taskSettings.BulkGeneralSettings.option = BulkGeneralSettings.IncludeDescendants.Content
            ElseIf MigrateAllOption.Checked Then
                _taskSettings.BulkGeneralSettings.option = BulkGeneralSettings.IncludeDescendants.All
            Else
                _taskSettings.BulkGeneralSettings.option = BulkGeneralSettings.IncludeDescendants.None
            End If
            If ExcludeDependenciesOption.Checked Then
                _taskSettings.BulkGeneralSettings.DependentOption = BulkGeneralSettings.Dependencies.Exclude
            Else
                _taskSettings.BulkGeneralSettings.DependentOption = BulkGeneralSettings.Dependencies.Include
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BulkGeneralSettingsView", "Save", ex.Message)
        Finally
            ' Runs even when saving failed, so the navigator is marked dirty either way.
            Navigator.IsDirty = True
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Hides the Content radio and the dependency checkbox with their labels, so List and Folder
    ''' tasks show only the All and None choices.
    ''' </summary>
    Private Sub disableControls()
        Label2.Visible = False
        MigrateContentOption.Visible = False
        ExcludeDependenciesOption.Visible = False
        excludeLabel.Visible = False
    End Sub

    Private Sub IncludeDescandantsForSite()
        Try
            MigrateAllOption.Text = ""
            MigrateContentOption.Text = ""
            MigrateNoneOption.Text = ""
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BulkGeneralSettingsView", "IncludeDescandantsForSite", ex.Message)
        End Try
    End Sub
    Private Sub IncludeDescandantsForList()
        Try
            ' Hides controls before the captions are set, matching the Folder layout apart from
            ' lblWithoutContent.
            disableControls()
            MigrateAllOption.Text = ""
            MigrateNoneOption.Text = ""
            lblWithoutContent.Text = ""
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BulkGeneralSettingsView", "IncludeDescandantsForList", ex.Message)
        End Try
    End Sub
    Private Sub IncludeDescandantsForFolder()
        Try
            disableControls()
            MigrateAllOption.Text = ""
            MigrateNoneOption.Text = ""
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BulkGeneralSettingsView", "IncludeDescandantsForFolder", ex.Message)
        End Try
    End Sub
#End Region
End Class
End Namespace
