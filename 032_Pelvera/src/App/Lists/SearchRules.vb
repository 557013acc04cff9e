' A Windows form for viewing and editing a SearchRules object. The constructors copy its scope
' level, enumeration level and four flags into radio buttons and check boxes. Clicking OK writes
' the controls back into the same object, which the Rules property returns. The two-argument
' constructor also hides the scope panel and shrinks the form when the search type name equals
' "SharePoint Search". A small structure holding a pair of strings is declared alongside.
Imports System.ComponentModel
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UI
Namespace App.Lists
Public Structure TextPair
    Dim FirstText As String
    Dim SecondText As String
    Public Sub New(NewFirstText As String, NewSecondText As String)
        FirstText = NewFirstText
        SecondText = NewSecondText
    End Sub
End Structure

Public Class SearchOptionsForm
    Inherits Form

#Region "Declarations"

    Private rule As Pelvera.SharePoint.Remoting.UI.SearchRules
    ''' <summary>
    ''' Set only by the two-argument constructor. Otherwise it stays Nothing, which
    ''' InitialiseControls treats as a non-matching name.
    ''' </summary>
    Dim searchTypeString As String

#End Region

#Region "Constructors"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal lrule As Pelvera.SharePoint.Remoting.UI.SearchRules)
        ' Runs the designer constructor first, so the controls exist before any values are
        ' assigned to them.
        MyClass.New()

        rule = lrule
        ' With a Nothing rule, the controls keep their designer defaults.
        Me.SetSearchRulesToForm(lrule)

    End Sub

    Public Sub New(ByVal searchTypeName As String, ByVal searchRule As Pelvera.SharePoint.Remoting.UI.SearchRules)
        MyClass.New()

        searchTypeString = searchTypeName
        rule = searchRule

        ' searchRule must not be Nothing here, because InitialiseControls reads its members
        ' without checking.
        Me.InitialiseControls(rule)

    End Sub

#End Region

#Region "InitialiseControls"

    Private Sub InitialiseControls(ByVal sRules As Pelvera.SharePoint.Remoting.UI.SearchRules)
        Dim SelectedOption As Pelvera.SharePoint.Remoting.UI.ScopeLevel
        Dim SelectedEnumerationOption As Pelvera.SharePoint.Remoting.UI.SearchEnumerationLevel
        Dim SearchTypeKeyword As String

        SearchTypeKeyword = "SharePoint Search"

        ' Any other name, including Nothing (which compares as an empty string), keeps the scope
        ' panel visible at the designer size.
        If Not searchTypeString = SearchTypeKeyword Then
            ScopePanel.Visible = True
        Else
            Me.Size = New System.Drawing.Size(402, 284)
            ScopePanel.Visible = False
        End If

        KeywordPanel.Visible = True

        SelectedOption = sRules.searchScopeLevel

        ' A scope value other than these two leaves both radio buttons in their designer state.
        Select Case SelectedOption
            Case Pelvera.SharePoint.Remoting.UI.ScopeLevel.CurrentSiteAndSubSite
                SearchCurrentSiteOption.Checked = True
            Case Pelvera.SharePoint.Remoting.UI.ScopeLevel.AllContentInIndex
                AllContentIndexOption.Checked = True
        End Select

        IncludeRelevanceResultsCheckBox.Checked = sRules.IncludeRelevanceResults
        IncludeStemmingCheckBox.Checked = sRules.EnableStemming
        TrimDuplicatesCheckBox.Checked = sRules.TrimDuplicates

        SelectedEnumerationOption = sRules.SearchEnumeration

        Select Case SelectedEnumerationOption
            Case Pelvera.SharePoint.Remoting.UI.SearchEnumerationLevel.All
                AllResultsRadioButton.Checked = True
            Case Pelvera.SharePoint.Remoting.UI.SearchEnumerationLevel.ItemsOnly
                ItemsRadioButton.Checked = True
        End Select

        KeywordQueryCheckBox.Checked = sRules.KeywordSearch

    End Sub

#End Region

#Region " Public Function"

    Private Sub SetSearchRulesToForm(ByVal rule As Pelvera.SharePoint.Remoting.UI.SearchRules)
        If Not rule Is Nothing Then
            ' Any scope other than AllContentInIndex selects the current-site option, so exactly
            ' one button in each pair ends up checked.
            Dim searchScope As Boolean = (rule.searchScopeLevel <> ScopeLevel.AllContentInIndex)
            Dim searchEnumeration As Boolean = (rule.SearchEnumeration = SearchEnumerationLevel.All)

            Me.SearchCurrentSiteOption.Checked = searchScope
            Me.AllContentIndexOption.Checked = Not searchScope
            Me.AllResultsRadioButton.Checked = searchEnumeration
            Me.ItemsRadioButton.Checked = Not searchEnumeration

            IncludeRelevanceResultsCheckBox.Checked = rule.IncludeRelevanceResults
            IncludeStemmingCheckBox.Checked = rule.EnableStemming
            TrimDuplicatesCheckBox.Checked = rule.TrimDuplicates
            KeywordQueryCheckBox.Checked = rule.KeywordSearch
        End If
    End Sub

    Private Sub GetSearchRulesFromForm()

        ' Without a rule there is nothing to write, so OK has no effect.
        If rule Is Nothing Then Return

        ' IIf returns Object, so the chosen enum is converted through Integer back to ScopeLevel.
        ' For example, if AllContentIndexOption is checked the result is AllContentInIndex;
        ' otherwise it is CurrentSiteAndSubSite.
        rule.searchScopeLevel = CType(CInt(IIf(Me.AllContentIndexOption.Checked, ScopeLevel.AllContentInIndex, ScopeLevel.CurrentSiteAndSubSite)), ScopeLevel)
        rule.SearchEnumeration = CType(CInt(IIf(Me.AllResultsRadioButton.Checked, SearchEnumerationLevel.All, SearchEnumerationLevel.ItemsOnly)), SearchEnumerationLevel)
        rule.KeywordSearch = Me.KeywordQueryCheckBox.Checked
        rule.IncludeRelevanceResults = Me.IncludeRelevanceResultsCheckBox.Checked
        rule.EnableStemming = Me.IncludeStemmingCheckBox.Checked
        rule.TrimDuplicates = Me.TrimDuplicatesCheckBox.Checked

    End Sub

#End Region

#Region "EventH"

    Private Sub OnOK(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        ' The edits are written in place into the object the form was given, so the caller sees
        ' them through that reference or through Rules.
        Me.GetSearchRulesFromForm()

    End Sub

#End Region

#Region " Properties"

    Public Property Rules() As Pelvera.SharePoint.Remoting.UI.SearchRules
        Get
            Return rule
        End Get
        Set(ByVal value As Pelvera.SharePoint.Remoting.UI.SearchRules)
            ' Replaces the object that OK writes into, but does not refresh the controls to match
            ' it.
            rule = value
        End Set
    End Property

#End Region

End Class
End Namespace
