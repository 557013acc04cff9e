' What App/Credentials/ImportMappingPage (the mapping page of the navigator set PageSets/DocumentSourceWizard; its twin in
' the task wizard's navigators is App/Filters/ColumnMappingPage) calls and no file holds, written from its calls:
' - the context's mapping choices: GetMappingOptions (the metadata mode, by name or by position, the mapping template's
'   name = the task's mapping template, Metadata.TemplateName, which the twin sets), GetListSettings (the date, name and
'   folder lists), GetFolderBreak/GetFileBreak (a column and a count); 010's task model holds no lists or breaks, so they
'   are kept on the wizard context;
' - ApplicationHost.MappingRegistry.GetColumnNames = the columns of the source (metadata) file as the task page loaded it
'   (020's MetadataFileHelper, as WizardContext.GetSourceTable reads it); AppDirectories.GetDataFolder = the mapping
'   templates' folder (020's MappingBase), under which the page lists its mappings and lists;
' - BackgroundTask.TaskCompleted (the named process runs, as its Completed), GridPaintSuspender.LockUpdates (the lock,
'   IntPtr.Zero ends it), the page's IsModified (IsDirty), Documentation and TabText (its help topic and title);
' - Dialogs.PreviewForm: the rows of a mapping template (its first table) in a grid.
Imports Pelvera.Windows.Application.UI

Namespace WizardViews

    Partial Public Class BackgroundTask

        ''' <summary>The named process runs (ImportMappingPage loads its lists in the handler).</summary>
        Public Event TaskCompleted(ByVal sender As Object, ByVal e As ProgressEventArgs)

        Private Sub OnProcessStartTaskCompleted(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles MyBase.ProcessStart
            RaiseEvent TaskCompleted(sender, New ProgressEventArgs(e.ProcessName, e.ProcessStartInfo))
        End Sub

    End Class

End Namespace

Namespace SourceModels

    Partial Public Class WizardContext

        Private _mappingOptions As ContextMappingOptions
        Private ReadOnly _listSettings As New ContextListSettings()
        Private ReadOnly _folderBreak As New ContextBreak()
        Private ReadOnly _fileBreak As New ContextBreak()

        Public Function GetMappingOptions() As ContextMappingOptions
            If _mappingOptions Is Nothing Then _mappingOptions = New ContextMappingOptions(Task)
            Return _mappingOptions
        End Function

        Public Function GetListSettings() As ContextListSettings
            Return _listSettings
        End Function

        Public Function GetFolderBreak() As ContextBreak
            Return _folderBreak
        End Function

        Public Function GetFileBreak() As ContextBreak
            Return _fileBreak
        End Function

    End Class

    ''' <summary>The metadata mode, the column mapping and the mapping template's name (the task's template).</summary>
    Public Class ContextMappingOptions
        Private ReadOnly _task As ImportModel.ContentSource
        Private _metadataOption As Pelvera.Dockit.Importing.Model.MetadataOptions = Pelvera.Dockit.Importing.Model.MetadataOptions.Static
        Private _columnMapping As Pelvera.Dockit.Importing.Model.ColumnMappingOptions = Pelvera.Dockit.Importing.Model.ColumnMappingOptions.ByName
        Private _mappingName As String = String.Empty

        Public Sub New(ByVal task As ImportModel.ContentSource)
            _task = task
        End Sub

        Public Function GetMetadataOption() As Pelvera.Dockit.Importing.Model.MetadataOptions
            Return _metadataOption
        End Function

        Public Sub SetMetadataOption(ByVal value As Pelvera.Dockit.Importing.Model.MetadataOptions)
            _metadataOption = value
        End Sub

        Public Function GetColumnMapping() As Pelvera.Dockit.Importing.Model.ColumnMappingOptions
            Return _columnMapping
        End Function

        Public Sub SetColumnMapping(ByVal value As Pelvera.Dockit.Importing.Model.ColumnMappingOptions)
            _columnMapping = value
        End Sub

        Public Function GetMappingName() As String
            If _task IsNot Nothing Then Return If(_task.Metadata.TemplateName, String.Empty)
            Return _mappingName
        End Function

        Public Sub SetMappingName(ByVal value As String)
            If _task IsNot Nothing Then _task.Metadata.TemplateName = value
            _mappingName = value
        End Sub
    End Class

    ''' <summary>The date, name and folder lists the import uses (by list name; empty for none).</summary>
    Public Class ContextListSettings
        Private _dateList As String = String.Empty
        Private _nameList As String = String.Empty
        Private _folderList As String = String.Empty

        Public Function GetDateList() As String
            Return _dateList
        End Function

        Public Sub SetDateList(ByVal value As String)
            _dateList = value
        End Sub

        Public Function GetNameList() As String
            Return _nameList
        End Function

        Public Sub SetNameList(ByVal value As String)
            _nameList = value
        End Sub

        Public Function GetFolderList() As String
            Return _folderList
        End Function

        Public Sub SetFolderList(ByVal value As String)
            _folderList = value
        End Sub
    End Class

    ''' <summary>A break on a source column: the column, and after how many rows it breaks or repeats (0 for none).</summary>
    Public Class ContextBreak
        Private _columnName As String = String.Empty
        Private _breakCount As Integer
        Private _repeatCount As Integer

        Public Function GetColumnName() As String
            Return _columnName
        End Function

        Public Sub SetColumnName(ByVal value As String)
            _columnName = value
        End Sub

        Public Function GetBreakCount() As Integer
            Return _breakCount
        End Function

        Public Sub SetBreakCount(ByVal value As Integer)
            _breakCount = value
        End Sub

        Public Function GetRepeatCount() As Integer
            Return _repeatCount
        End Function

        Public Sub SetRepeatCount(ByVal value As Integer)
            _repeatCount = value
        End Sub
    End Class

End Namespace

Namespace ApplicationHost

    ''' <summary>The columns a mapping can break on: those of the source (metadata) file as last loaded.</summary>
    Public Class MappingRegistry

        Public Function GetColumnNames() As List(Of String)
            Dim names As New List(Of String)
            Dim table As DataTable = DocumentTools.MetadataFileHelper.GetMetadataTable()
            If table Is Nothing Then Return names
            For Each column As DataColumn In table.Columns
                names.Add(column.ColumnName)
            Next
            Return names
        End Function

    End Class

    Partial Public NotInheritable Class AppDirectories

        ''' <summary>The settings folder the mapping templates are kept under (020's MappingBase), with its separator.</summary>
        Public Shared Function GetDataFolder() As String
            Return DocumentTools.AppStorage.SettingsFolder & "\"
        End Function

    End Class

    Partial Public NotInheritable Class GridPaintSuspender

        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock.</summary>
        Public Shared Sub LockUpdates(ByVal handle As IntPtr)
            SetTarget(handle)
        End Sub

    End Class

End Namespace

Namespace App.Credentials

    Partial Class ImportMappingPage

        ''' <summary>The page's values changed (IsDirty).</summary>
        Private Property IsModified As Boolean
            Get
                Return IsDirty
            End Get
            Set(ByVal value As Boolean)
                SetModified(value)
            End Set
        End Property

        ''' <summary>The page's help topic.</summary>
        Private Property Documentation As Pelvera.Utilities.Controls.UserDocumentation

        ''' <summary>The page's title (its banner title).</summary>
        Private Property TabText As String
            Get
                Return ViewTitle
            End Get
            Set(ByVal value As String)
                SetPageTitle(value)
            End Set
        End Property

    End Class

End Namespace

Namespace Pelvera.Utilities.Controls

    ''' <summary>A page's help topic.</summary>
    Public Class UserDocumentation
        Private ReadOnly _topic As String

        Public Sub New(ByVal topic As String)
            _topic = topic
        End Sub

        Public ReadOnly Property Topic As String
            Get
                Return _topic
            End Get
        End Property
    End Class

End Namespace

Namespace Dialogs

    ''' <summary>The rows of a mapping template (its first table), read-only in a grid.</summary>
    Public Class PreviewForm
        Inherits Form

        Private ReadOnly PreviewGrid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New(ByVal context As SourceModels.WizardContext, ByVal mappingData As DataSet)
            Text = App.Wizard.Strings2.ImportMappingPageTitle()
            Size = New Size(600, 400)
            Controls.Add(PreviewGrid)
            If mappingData.Tables.Count > 0 Then PreviewGrid.DataSource = mappingData.Tables(0)
        End Sub
    End Class

End Namespace
