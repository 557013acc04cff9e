Imports System.Collections.Generic
Imports System.IO
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.Windows.Application.Logging
Imports Xunit

''' <summary>
''' The REST search query (SharePoint 2013 and later) that the advanced search dialog builds from
''' its rules when the user clicks Search.
''' </summary>
Public Class AdvancedSearchQueryTests
    Implements IDisposable

    Private ReadOnly _logFolder As String = Path.Combine(Path.GetTempPath(), "search-query-tests-" & Guid.NewGuid().ToString("N"))

    ''' <summary>The program logs every query it builds, so a log writer is set up as at its start.</summary>
    Public Sub New()
        Directory.CreateDirectory(_logFolder)
        Dim writer As IErrorLogWriter = ErrorLog.CreateErrorLogWriter(LogFileType.Text)
        writer.ProductName = "SharePointRemoting.Tests"
        writer.ProductLongName = "Remote object model tests"
        writer.ProductVersion = "1.0"
        writer.ErrorLogPath = _logFolder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Try
            Directory.Delete(_logFolder, True)
        Catch ex As IOException
        End Try
    End Sub

    <Fact>
    Public Sub RestQuery_KeepsNoneOfTheseWordsExcluded()
        Dim rules As New SearchRules()
        rules.NoneOfTheseWords = "draft"
        rules.searchScopeLevel = ScopeLevel.AllContentInIndex
        Dim errorMessage As String = String.Empty
        Dim refinementQuery As String = String.Empty

        Dim query As String = AdvancedSearch.PrepareSearchQueryForSharePoint2013(rules, Nothing, Nothing, errorMessage, refinementQuery, New List(Of PropertyCollection)())

        Assert.Equal("_api/search/query?querytext='NOT(draft)'", query)
    End Sub

    <Fact>
    Public Sub FullTextQuery_AnyKeywordWithAnApostrophe_StaysOneQuotedWord()
        Dim rules As New SearchRules()
        rules.AnyKeyword = "o'brien smith"
        Dim errorMessage As String = String.Empty

        Dim query As String = AdvancedSearch.PrepareSearchQuery(rules, Nothing, Nothing, errorMessage, New List(Of PropertyCollection)())

        Assert.Equal("contains('o''brien') or contains('smith')", query)
    End Sub

    <Fact>
    Public Sub ManagedPropertiesDialog_OnA2007Site_TakesANewPropertyName()
        Using dialog As New AddManagedPropertiesDialog(New SearchRules(), Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2007)
            dialog.FieldNameTextBox.Text = "ProjectCode"
            Assert.False(dialog.CheckForDefaultColumnAlreadyExist())
        End Using
    End Sub

    <Fact>
    Public Sub SearchTuner_OpenedWithSavedRules_ShowsTheirScopeAndResults()
        Dim rules As New SearchRules()
        rules.searchScopeLevel = ScopeLevel.AllContentInIndex
        rules.SearchEnumeration = SearchEnumerationLevel.All
        Using dialog As New SearchTunerDialog(rules)
            Assert.True(dialog.AllContentIndexOption.Checked)
            Assert.True(dialog.AllResultsRadioButton.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub RestQuery_KeepsValidRulesBesideAnUnreadableDate()
        Dim rules As New SearchRules()
        rules.searchScopeLevel = ScopeLevel.AllContentInIndex
        rules.Rules.Add(New Rules("[Title] = ""old""", "title:equals(old)"))
        Dim properties As New List(Of PropertyCollection)()
        properties.Add(New PropertyCollection("AND", New PropertyInfo("Modified Date", "lastmodifiedtime", "DateTime", PropertyComeFrom.SharePointSystemFields), "not a date", "="))
        properties.Add(New PropertyCollection("AND", New PropertyInfo("Title", "title", "String", PropertyComeFrom.SharePointSystemFields), "report", "="))
        Dim errorMessage As String = String.Empty
        Dim refinementQuery As String = String.Empty

        AdvancedSearch.PrepareSearchQueryForSharePoint2013(rules, Nothing, Nothing, errorMessage, refinementQuery, properties)

        Dim rule As Rules = Assert.Single(rules.Rules)
        Assert.Contains("title:equals(report)", rule.InternalRule)
        Assert.Contains("title:equals(report)", refinementQuery)
    End Sub

End Class
