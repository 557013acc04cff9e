' Shows and edits the search rule settings of a task settings object in a dialog. The constructor
' that takes the settings loads them into the radio buttons and check boxes, and the OK handler
' writes the control states back into that same object before closing the form. Settings change
' only in the OK handler, so closing the form any other way leaves them as they were.
Imports Pelvera.SPListX.Exporting.Model

Namespace ActivityExport
Public Class SearchOptionsForm

    ''' <summary>
    ''' Holds the settings passed to the second constructor; the OK handler writes the user's
    ''' choices back into it.
    ''' </summary>
    Dim taskSettings As TaskSettings

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal taskSettings As TaskSettings)

        ' Calls the parameterless constructor first so InitializeComponent creates the controls
        ' before LoadSearchRuleSettings sets their states.
        Me.New()
        Me.taskSettings = taskSettings
        LoadSearchRuleSettings(Me.taskSettings)
    End Sub

    Private Sub LoadSearchRuleSettings(ByVal taskSettings As TaskSettings)
        Dim searchScopeLevel As SearchRuleSettings.ScopeLevel = taskSettings.SearchRuleSettings.SearchScopeLevel
        ' Only two scope levels have a radio button; any other value leaves both buttons as they
        ' were initialised.
        Select Case searchScopeLevel
            Case SearchRuleSettings.ScopeLevel.CurrentSiteCollection
                SearchCurrentSiteAndItsSubsiteOption.Checked = True
            Case SearchRuleSettings.ScopeLevel.FullIndex
                AllContentIndexOption.Checked = True
        End Select
        IncludeRelevanceResultsCheckBox.Checked = taskSettings.SearchRuleSettings.includeRelevanceResults
        IncludeStemmingCheckBox.Checked = taskSettings.SearchRuleSettings.enableStemming
        TrimDuplicatesCheckBox.Checked = taskSettings.SearchRuleSettings.trimDuplicates
        Dim searchResultsType As SearchRuleSettings.SearchEnumerationLevel = taskSettings.SearchRuleSettings.SearchEnumeration
        Select Case searchResultsType
            Case SearchRuleSettings.SearchEnumerationLevel.ALLResults
                AllResultsRadioButton.Checked = True
            Case SearchRuleSettings.SearchEnumerationLevel.Items
                ItemsRadioButton.Checked = True
        End Select
        KeywordQueryOption.Checked = taskSettings.SearchRuleSettings.KeywordSearch
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' If neither button is checked, the loaded scope stays unchanged. For example, a loaded
        ' FullIndex with AllContentIndexOption checked is written back as FullIndex.
        If Me.AllContentIndexOption.Checked Then
            Me.taskSettings.SearchRuleSettings.SearchScopeLevel = SearchRuleSettings.ScopeLevel.FullIndex
        ElseIf Me.SearchCurrentSiteAndItsSubsiteOption.Checked Then
            Me.taskSettings.SearchRuleSettings.SearchScopeLevel = SearchRuleSettings.ScopeLevel.CurrentSiteCollection
        End If
        If Me.AllResultsRadioButton.Checked Then
            Me.taskSettings.SearchRuleSettings.SearchEnumeration = SearchRuleSettings.SearchEnumerationLevel.ALLResults
        ElseIf Me.ItemsRadioButton.Checked Then
            Me.taskSettings.SearchRuleSettings.SearchEnumeration = SearchRuleSettings.SearchEnumerationLevel.Items
        End If
        ' The keyword and check box values are copied every time, whatever the radio buttons show.
        taskSettings.SearchRuleSettings.KeywordSearch = Me.KeywordQueryOption.Checked
        Me.taskSettings.SearchRuleSettings.includeRelevanceResults = Me.IncludeRelevanceResultsCheckBox.Checked
        Me.taskSettings.SearchRuleSettings.enableStemming = Me.IncludeStemmingCheckBox.Checked
        Me.taskSettings.SearchRuleSettings.trimDuplicates = Me.TrimDuplicatesCheckBox.Checked
        Me.Close()
    End Sub
End Class
End Namespace
