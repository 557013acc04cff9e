' What the pages of the task wizard's twin navigator set (PageSets/DocumentSourceWizard: App/Credentials MappingPage,
' ImportSourcePage, EndPage) call and no file holds, written from their calls on the task model the task wizard hands
' them (SourceModels.WizardContext of an ImportModel.ContentSource, Added/TaskWizard.Pages.vb):
' - MappingPage (the items filter: a list of conditions, all or any to match; its twin in TaskWizard2 is
'   AdvancedFilterPage): WizardContext.GetFilter = the filter kept on the context (010's task model holds no such list),
'   GetSettings = the task's mapping template and metadata file, GetSourceTable = the rows of that file as the task
'   page loaded them (020's MetadataFileHelper); FilterBuilding.FilterQuoter/FilterEscaper = a quoted value and a value
'   with the filter wildcards escaped (DataTable filter syntax, as TextUtilities.FilterQuoter quotes); TextUtility.
'   CountOccurrences; the page base's HighlightControl (focus and select the control) and SetDescriptionVisible.
' - ImportSourcePage (the source file page: an Excel or crawler file, its sheet, its columns; its twin in TaskWizard2 is
'   ExcelMetadataPage): SourceModels.ImportWizard.GetImportManager = the wizard's import, an ApplicationHost.Document
'   whose LoadSettings.ExcelPath/SheetName are its task's metadata file and sheet (when it is a task's); the other
'   settings (default update source, site credential choice, load option) kept on it; ReadExcel = the document's
'   LoadData with the rows counted (020's MetadataFileHelper); the preview and details dialogs as FillInFieldPage's;
'   ProfileStore.Contains/Add/GetSiteUrls (016's profile store, profiles named by site); the page's SetChanged,
'   ShowError/ClearError at a control (the page base's message and error mark); GridPaintSuspender.SetTarget (the lock).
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

Namespace SourceModels

    ''' <summary>The wizard of an import page set: its import (ImportSourcePage).</summary>
    Public Interface ImportWizard
        Function GetImportManager() As ImportManager
    End Interface

    ''' <summary>An import's source: a file (Excel, or a crawler's export) and how it loads, over a task's metadata file
    ''' when the import is a task's.</summary>
    Public Class ImportManager
        Inherits ApplicationHost.Document

        Private ReadOnly _loadSettings As ImportLoadSettings
        Private ReadOnly _defaultUpdateSettings As New ImportDefaultSettings()
        Private ReadOnly _propertydisp As New ImportSiteSettings()

        Public Sub New()
            _loadSettings = New ImportLoadSettings(Nothing)
        End Sub

        Public Sub New(ByVal task As ImportModel.ContentSource)
            _loadSettings = New ImportLoadSettings(task)
        End Sub

        Public ReadOnly Property LoadSettings As ImportLoadSettings
            Get
                Return _loadSettings
            End Get
        End Property

        Public ReadOnly Property DefaultUpdateSettings As ImportDefaultSettings
            Get
                Return _defaultUpdateSettings
            End Get
        End Property

        Public ReadOnly Property Propertydisp As ImportSiteSettings
            Get
                Return _propertydisp
            End Get
        End Property

        Public Property LoadOption As String = String.Empty
        Public Property IsLoadUpdate As Boolean
        Public Property IsContinueImport As Boolean
        Public Property SourceType As String = String.Empty
        Public Property FilePathField As String = String.Empty

        ''' <summary>Reads the file's sheet and counts its rows; throws with the reader's message when it can't.</summary>
        Public Function ReadExcel(ByVal filePath As String, ByVal sheetName As String, ByRef rowCount As Long) As Boolean
            Dim loaded As Boolean = LoadData(filePath, sheetName)
            rowCount = DocumentTools.MetadataFileHelper.RowCount
            Return loaded
        End Function

        Public Sub SetFilePath(ByVal filePath As String)
            SetFileName(filePath)
        End Sub

        Public Sub SetSheetName(ByVal sheetName As String)
            SetListName(sheetName)
        End Sub

        ''' <summary>The rows read last.</summary>
        Public ReadOnly Property Table As DataTable
            Get
                Return GetData()
            End Get
        End Property
    End Class

    ''' <summary>The file an import loads: for a task, its metadata file and sheet.</summary>
    Public Class ImportLoadSettings
        Private ReadOnly _task As ImportModel.ContentSource
        Private _excelPath As String = String.Empty
        Private _sheetName As String = String.Empty

        Public Sub New(ByVal task As ImportModel.ContentSource)
            _task = task
        End Sub

        Public Property ExcelPath As String
            Get
                If _task IsNot Nothing Then Return If(_task.MetadataFileName, String.Empty)
                Return _excelPath
            End Get
            Set(ByVal value As String)
                If _task IsNot Nothing Then _task.MetadataFileName = value Else _excelPath = value
            End Set
        End Property

        Public Property SheetName As String
            Get
                If _task IsNot Nothing Then Return If(_task.MetadataSheetName, String.Empty)
                Return _sheetName
            End Get
            Set(ByVal value As String)
                If _task IsNot Nothing Then _task.MetadataSheetName = value Else _sheetName = value
            End Set
        End Property

        ''' <summary>The number format chosen for the file's values.</summary>
        Public Property ViewName As String = String.Empty
        ''' <summary>The date format chosen for the file's values.</summary>
        Public Property WSSName As String = String.Empty
    End Class

    ''' <summary>The default source of an update import.</summary>
    Public Class ImportDefaultSettings
        Public Property DefaultValue As String = String.Empty
        Public Property SheetName As String = String.Empty
    End Class

    ''' <summary>The site an import's source was read from, and the account used for it.</summary>
    Public Class ImportSiteSettings
        Public Property UseCurrentUserCredential As Boolean = True
        Public Property SPUrlSelected As String = String.Empty
        Public Property MultiSiteSelected As Boolean
    End Class

End Namespace

Namespace ApplicationHost

    Partial Public Class ProfileStore

        ''' <summary>The sites a profile is stored for (profiles are named by site).</summary>
        Public Shared Function GetSiteUrls() As String()
            Return GetProfiles()
        End Function

        Public Shared Function Contains(ByVal siteUrl As String) As Boolean
            Return IsProfileExists(siteUrl)
        End Function

        Public Shared Function Add(ByVal siteUrl As String, ByVal password As String) As Boolean
            Return AddProfile(siteUrl, password)
        End Function

    End Class

    Partial Public NotInheritable Class GridPaintSuspender

        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock.</summary>
        Public Shared Sub SetTarget(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub

    End Class

    Partial Public NotInheritable Class AppDirectories

        Public Shared Function StartupFolder() As String
            Return System.Windows.Forms.Application.StartupPath
        End Function

        ''' <summary>Where the program's help is (its help folder; the page adds the topic).</summary>
        Public Shared Function HelpFilePath() As String
            Return HelpDirectory()
        End Function

    End Class

End Namespace

Namespace Dialogs

    Partial Friend Class ImportPreviewDialog

        ''' <summary>The import whose source the preview shows.</summary>
        Public Property ImportManager As SourceModels.ImportManager
            Get
                Return TryCast(Data, SourceModels.ImportManager)
            End Get
            Set(ByVal value As SourceModels.ImportManager)
                Data = value
            End Set
        End Property

        ''' <summary>The rows of the source, as its page counted them.</summary>
        Public Property RowCount As Long
            Get
                Return CLng(MyBase.RecordCount)
            End Get
            Set(ByVal value As Long)
                MyBase.RecordCount = value
            End Set
        End Property

    End Class

End Namespace

Namespace App.Credentials

    Partial Class ImportSourcePage

        Private Sub SetChanged(ByVal changed As Boolean)
            SetDirty(changed)
        End Sub

        ''' <summary>Shows a message at a control (the page base's message and error mark).</summary>
        Private Overloads Sub ShowError(ByVal target As Control, ByVal message As String)
            ShowMessage(target, message)
        End Sub

        Private Overloads Sub ClearError(ByVal target As Control)
            ClearError()
        End Sub

    End Class

End Namespace
