' Shows a SearchRules object as radio buttons and check boxes, then writes the user's choices back
' into that same object. Each constructor that takes settings stores the object in
' _searchTunerSettings and copies its values into the controls. Clicking OK copies the controls
' back, so the caller sees the edits through its own reference. The task-type constructor also
' changes the layout before it loads the values.
Namespace Pelvera.SharePoint.Remoting.UI
Public Class SearchTunerDialog
    Private _searchTunerSettings As SearchRules
    Private _SearchTaskActionUIType As String

    Public Sub New()
        'This call is required by the windows form designer
        InitializeComponent()
    End Sub

    Public Sub New(settings As SearchRules)
        Me.New()
        _searchTunerSettings = settings

        LoadSettings(settings)
    End Sub

    Public Sub New(taskType As String, settings As SearchRules)
        Me.New()
        _SearchTaskActionUIType = taskType
        _searchTunerSettings = settings
        LoadTaskSpecificSettings(_searchTunerSettings)
    End Sub

    Private Sub LoadTaskSpecificSettings(ByVal searchrule As SearchRules)
        ' A taskType of "T101" shrinks the form to 402 by 284 and hides Panel2. Any other value,
        ' including Nothing, shows Panel2.
        If _SearchTaskActionUIType <> "T101" Then
            Panel2.Visible = True
        Else
            Me.Size = New Size(402, 284)
            Panel2.Visible = False
        End If
        Panel6.Visible = True
        ' Only the option for a known scope is checked. Any other value leaves both options as the
        ' designer set them, whereas LoadSettings maps every scope other than AllContentInIndex to
        ' the current-site option.
        Select Case searchrule.searchScopeLevel
            Case ScopeLevel.CurrentSiteAndSubSite
                SearchCurrentSiteAndItsSubsiteOption.Checked = True
            Case ScopeLevel.AllContentInIndex
                AllContentIndexOption.Checked = True
        End Select
        IncludeRelevanceResultsCheckBox.Checked = searchrule.IncludeRelevanceResults
        IncludeStemmingCheckBox.Checked = searchrule.EnableStemming
        TrimDuplicatesCheckBox.Checked = searchrule.TrimDuplicates


        Select Case searchrule.SearchEnumeration
            Case SearchEnumerationLevel.All
                AllResultsRadioButton.Checked = True
            Case SearchEnumerationLevel.ItemsOnly
                ItemsRadioButton.Checked = True
        End Select

        KeywordQueryOption.Checked = searchrule.KeywordSearch
    End Sub

    Private Sub LoadSettings(ByVal settings As SearchRules)
        If Not settings Is Nothing Then
            ' A scope other than AllContentInIndex selects the current-site option, and an
            ' enumeration other than All selects ItemsOnly, so exactly one button of each pair
            ' ends up checked.
            Dim isCurrentSiteAndSubSite As Boolean = (settings.searchScopeLevel <> ScopeLevel.AllContentInIndex)
            Dim EnableAllResults As Boolean = (settings.SearchEnumeration = SearchEnumerationLevel.All)
            SearchCurrentSiteAndItsSubsiteOption.Checked = isCurrentSiteAndSubSite
            AllContentIndexOption.Checked = Not isCurrentSiteAndSubSite
            AllResultsRadioButton.Checked = EnableAllResults
            ItemsRadioButton.Checked = Not EnableAllResults
            IncludeRelevanceResultsCheckBox.Checked = settings.IncludeRelevanceResults
            IncludeStemmingCheckBox.Checked = settings.EnableStemming
            TrimDuplicatesCheckBox.Checked = settings.TrimDuplicates
            KeywordQueryOption.Checked = settings.KeywordSearch
        End If
    End Sub

    Private Sub SynchronizeSettings()

        ' With no settings object, for example after the parameterless constructor with the
        ' property never set, OK changes nothing.
        If _searchTunerSettings Is Nothing Then Return

        _searchTunerSettings.searchScopeLevel = IIf(AllContentIndexOption.Checked, ScopeLevel.AllContentInIndex, ScopeLevel.CurrentSiteAndSubSite)
        _searchTunerSettings.SearchEnumeration = IIf(AllResultsRadioButton.Checked, _
                                                     SearchEnumerationLevel.All, SearchEnumerationLevel.ItemsOnly)
        _searchTunerSettings.KeywordSearch = KeywordQueryOption.Checked
        _searchTunerSettings.IncludeRelevanceResults = IncludeRelevanceResultsCheckBox.Checked
        _searchTunerSettings.EnableStemming = IncludeStemmingCheckBox.Checked
        _searchTunerSettings.TrimDuplicates = TrimDuplicatesCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Only OK writes back. Closing the dialog any other way leaves the SearchRules object as it
    ''' was loaded.
    ''' </summary>
    Private Sub SearchTunerButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        SynchronizeSettings()
    End Sub

    Public Property SearchRules() As SearchRules
        Get
            Return _searchTunerSettings
        End Get
        Set(ByVal value As SearchRules)
            ' Replacing the object does not reload the controls, so a later OK writes the current
            ' control state into the new object.
            _searchTunerSettings = value
        End Set
    End Property
End Class
End Namespace
