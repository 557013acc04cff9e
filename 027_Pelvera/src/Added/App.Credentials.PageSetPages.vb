' What the pages of the task wizard's twin navigator set (PageSets/DocumentSourceWizard: App/Credentials MappingPage,
' ImportSourcePage, EndPage) call and no file holds, written from their calls on the task model the task wizard hands
' them (SourceModels.WizardContext of an ImportModel.ContentSource, Added/TaskWizard.Pages.vb):
' - MappingPage (the items filter: a list of conditions, all or any to match; its twin in TaskWizard2 is
'   AdvancedFilterPage): WizardContext.GetFilter = the filter kept on the context (010's task model holds no such list),
'   GetSettings = the task's mapping template and metadata file, GetSourceTable = the rows of that file as the task
'   page loaded them (020's MetadataFileHelper); FilterBuilding.FilterQuoter/FilterEscaper = a quoted value and a value
'   with the filter wildcards escaped (DataTable filter syntax, as jDxyR.FilterQuoter quotes); TextUtility.
'   CountOccurrences; the page base's HighlightControl (focus and select the control) and SetDescriptionVisible.
Imports System.Collections.ObjectModel

Namespace SourceModels

    Partial Public Class WizardContext

        Private ReadOnly _filter As New ItemFilter()
        Private _settings As ContextSettings

        Public Function GetFilter() As ItemFilter
            Return _filter
        End Function

        Public Function GetSettings() As ContextSettings
            If _settings Is Nothing Then _settings = New ContextSettings(Task)
            Return _settings
        End Function

        ''' <summary>The rows of the source (metadata) file as last loaded; Nothing while none is loaded.</summary>
        Public Function GetSourceTable() As DataTable
            Dim table As DataTable = DocumentTools.MetadataFileHelper.GetMetadataTable()
            If table Is Nothing OrElse table.Columns.Count = 0 Then Return Nothing
            Return table
        End Function

    End Class

    ''' <summary>The task's mapping template and source file, as the wizard's pages read them.</summary>
    Public Class ContextSettings
        Private ReadOnly _task As ImportModel.ContentSource

        Public Sub New(ByVal task As ImportModel.ContentSource)
            _task = task
        End Sub

        Public Function GetMappingFile() As String
            If _task Is Nothing Then Return String.Empty
            Return If(_task.Metadata.TemplateName, String.Empty)
        End Function

        Public Function GetSourceFile() As String
            If _task Is Nothing Then Return String.Empty
            Return If(_task.MetadataFileName, String.Empty)
        End Function
    End Class

    ''' <summary>The items filter: whether it is used, whether all conditions must match, and its conditions.</summary>
    Public Class ItemFilter
        Private _enabled As Boolean
        Private _matchAll As Boolean = True
        Private ReadOnly _conditions As New FilterConditions()

        Public Function IsEnabled() As Boolean
            Return _enabled
        End Function

        Public Sub SetEnabled(ByVal value As Boolean)
            _enabled = value
        End Sub

        Public Function IsMatchAll() As Boolean
            Return _matchAll
        End Function

        Public Sub SetMatchAll(ByVal value As Boolean)
            _matchAll = value
        End Sub

        Public Function GetConditions() As FilterConditions
            Return _conditions
        End Function
    End Class

    ''' <summary>The filter's conditions: each as shown and as the query it runs.</summary>
    Public Class FilterConditions
        Private ReadOnly _displayTexts As New List(Of String)
        Private ReadOnly _queries As New List(Of String)

        Public Sub Add(ByVal displayText As String, ByVal queryText As String)
            _displayTexts.Add(displayText)
            _queries.Add(queryText)
        End Sub

        Public Sub Clear()
            _displayTexts.Clear()
            _queries.Clear()
        End Sub

        Public Function GetQueries() As ReadOnlyCollection(Of String)
            Return _queries.AsReadOnly()
        End Function

        Public Function GetDisplayTexts() As ReadOnlyCollection(Of String)
            Return _displayTexts.AsReadOnly()
        End Function
    End Class

End Namespace

Namespace FilterBuilding

    Public NotInheritable Class FilterQuoter
        Private Sub New()
        End Sub

        Public Shared Function Quote(ByVal value As String) As String
            Return Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
        End Function
    End Class

    ''' <summary>A value for a LIKE condition of a DataTable filter: its wildcard and bracket characters in brackets.</summary>
    Public NotInheritable Class FilterEscaper
        Private Sub New()
        End Sub

        Public Shared Function EscapeWildcards(ByVal value As String) As String
            Dim escaped As New System.Text.StringBuilder()
            For Each character As Char In value
                If character = "*"c OrElse character = "%"c OrElse character = "["c OrElse character = "]"c Then
                    escaped.Append("[").Append(character).Append("]")
                Else
                    escaped.Append(character)
                End If
            Next
            Return escaped.ToString()
        End Function
    End Class

End Namespace

Namespace ApplicationHost

    Public NotInheritable Class TextUtility
        Private Sub New()
        End Sub

        ''' <summary>How often a token stands in a text (non-overlapping).</summary>
        Public Shared Function CountOccurrences(ByVal text As String, ByVal token As String) As Integer
            If String.IsNullOrEmpty(text) OrElse String.IsNullOrEmpty(token) Then Return 0
            Return (text.Length - text.Replace(token, String.Empty).Length) \ token.Length
        End Function
    End Class

End Namespace

Namespace App.Credentials

    Partial Class MappingPage

        ''' <summary>Marks a control whose value is wrong: focused and, for a text, selected.</summary>
        Private Sub HighlightControl(ByVal control As Control)
            control.Focus()
            Dim textBox As TextBox = TryCast(control, TextBox)
            If textBox IsNot Nothing Then textBox.SelectAll()
        End Sub

        ''' <summary>Whether the page shows its description (its designer sets it).</summary>
        Private Sub SetDescriptionVisible(ByVal visible As Boolean)
            DescriptionVisible = visible
        End Sub

        Private Property DescriptionVisible As Boolean

    End Class

End Namespace
