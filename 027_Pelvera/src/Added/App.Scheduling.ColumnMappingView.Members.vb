' What the other version's column mapping step (App/Scheduling/ColumnMappingView: the task's column mapping template and
' its rows – source group, source, destination column, default value) calls and no file holds, joined to the classes its
' built twin (Wizard/Pages/ColumnMappingPage) and 010's task model use:
' - ColumnSpec (App.vbproj alias) = the twin's ColumnInfo, one row: Name = SourceName, Title = TargetName,
'   Description = AlternateValue, Origin = From (the view's LoadControlPanel reads a row back by these names);
' - TaskSettings2.ColumnMappingSettings = the task's MappingMetadata under the view's names (App/Filters/ColumnMappingPage's
'   ImportModel.ColumnMappingChoice): MappingName = ColumnMappingValue (TemplateName, the template the importer reads,
'   010 TaskSettings.MappingSettings), ColumnMappingOptions = ColumnMappingOption, MetadataOptions = MetadataOption; FunctionTableObject = the rows the view last wrote to the task (kept with the task object: the view
'   reads them back before the saved template); MetadataFileInfo.FieldNames = the column names of the task's metadata
'   file (ImportModel.MetadataRowsReader); ApplyMapping(template) = the task takes that template;
' - Contracts.ITaskSettings.SourceType = the task's type (GetSourceType);
' - Controls2.MappingComboBox SetSelectedIndex/SetGroupMember/SetDataSource = its SelectedIndex/GroupMember/DataSource;
' - RefreshDelegate: the view's own delegate for its Invoke (as ImportResultsForm's, ShareSelectionForm's).
Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    Partial Public Class ColumnInfo

        Public ReadOnly Property Name As String
            Get
                Return SourceName
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return TargetName
            End Get
        End Property

        Public ReadOnly Property Description As String
            Get
                Return AlternateValue
            End Get
        End Property

        Public ReadOnly Property Origin As ColumnFrom
            Get
                Return From
            End Get
        End Property

    End Class

End Namespace

Namespace App.Scheduling

    Partial Class ColumnMappingView
        Private Delegate Sub RefreshDelegate()
    End Class

End Namespace

Namespace Controls2

    Partial Public Class MappingComboBox

        Public Sub SetSelectedIndex(ByVal index As Integer)
            Me.SelectedIndex = index
        End Sub

        Public Sub SetGroupMember(ByVal groupMember As String)
            Me.GroupMember = groupMember
        End Sub

        Public Sub SetDataSource(ByVal source As Object)
            Me.DataSource = source
        End Sub

    End Class

End Namespace

Namespace Contracts

    Partial Public Interface ITaskSettings
        ReadOnly Property SourceType() As String
    End Interface

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        Private _columnMappingSettings As TaskColumnMapping

        Public ReadOnly Property ColumnMappingSettings() As TaskColumnMapping
            Get
                If _columnMappingSettings Is Nothing Then _columnMappingSettings = New TaskColumnMapping(MappingMetadata)
                Return _columnMappingSettings
            End Get
        End Property

        Public ReadOnly Property SourceType() As String Implements Contracts.ITaskSettings.SourceType
            Get
                Return GetSourceType()
            End Get
        End Property

        ''' <summary>The task takes the column mapping template (the importer reads its rows by name).</summary>
        Public Sub ApplyMapping(ByVal mapping As Pelvera.DocKIT.Controls.MappingSettings)
            MappingMetadata.TemplateName = mapping.TemplateName
            MappingMetadata.ColumnMappingOptions = Pelvera.Dockit.Importing.Model.ColumnMappingOptions.UseMappingTemplate
        End Sub

    End Class

    ''' <summary>The task's column mapping under the names of App/Scheduling/ColumnMappingView.</summary>
    Public Class TaskColumnMapping
        Inherits ImportModel.ColumnMappingChoice
        Private ReadOnly _metadata As Pelvera.Dockit.Importing.Model.Metadata
        Private ReadOnly _functionTable As New FunctionTable()

        Public Sub New(ByVal metadata As Pelvera.Dockit.Importing.Model.Metadata)
            MyBase.New(metadata)
            _metadata = metadata
        End Sub

        Public Property MappingName As String
            Get
                Return ColumnMappingValue
            End Get
            Set(ByVal value As String)
                ColumnMappingValue = value
            End Set
        End Property

        Public Property ColumnMappingOptions As Pelvera.Dockit.Importing.Model.ColumnMappingOptions
            Get
                Return ColumnMappingOption
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.ColumnMappingOptions)
                ColumnMappingOption = value
            End Set
        End Property

        Public Property MetadataOptions As Pelvera.Dockit.Importing.Model.MetadataOptions
            Get
                Return MetadataOption
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.MetadataOptions)
                MetadataOption = value
            End Set
        End Property

        Public ReadOnly Property FunctionTableObject As FunctionTable
            Get
                Return _functionTable
            End Get
        End Property

        Public ReadOnly Property MetadataFileInfo As MetadataFileColumns
            Get
                Return New MetadataFileColumns(_metadata.MetadataFile, _metadata.MetadataSheet)
            End Get
        End Property
    End Class

    ''' <summary>The mapping rows: source group, source, destination column, default value.</summary>
    Public Class FunctionTable
        Private ReadOnly _table As New DataTable()

        Public Sub New()
            _table.Columns.Add(TaskWizard.ResourceStrings.SourceTypeKey())
            _table.Columns.Add(TaskWizard.ResourceStrings.SourceKey())
            _table.Columns.Add(TaskWizard.ResourceStrings.DestinationKey())
            _table.Columns.Add(TaskWizard.ResourceStrings.DefaultValueKey())
        End Sub

        Public ReadOnly Property MappingRows As DataRowCollection
            Get
                Return _table.Rows
            End Get
        End Property

        Public Sub ClearRows()
            _table.Rows.Clear()
        End Sub

        Public Sub AddFunctionTableRow(ByVal sourceType As String, ByVal source As String, ByVal destination As String, ByVal defaultValue As String)
            _table.Rows.Add(sourceType, source, destination, defaultValue)
        End Sub
    End Class

    ''' <summary>The column names of the task's metadata file (none while the task names no file).</summary>
    Public Class MetadataFileColumns
        Private ReadOnly _file As String
        Private ReadOnly _sheet As String

        Public Sub New(ByVal file As String, ByVal sheet As String)
            _file = file
            _sheet = sheet
        End Sub

        Public ReadOnly Property FieldNames As List(Of String)
            Get
                Dim names As New List(Of String)
                If String.IsNullOrEmpty(_file) OrElse Not System.IO.File.Exists(_file) Then Return names
                For Each column As DataColumn In New ImportModel.MetadataRowsReader(_file, _sheet).Loadvalue().Columns
                    names.Add(column.ColumnName)
                Next
                Return names
            End Get
        End Property
    End Class

End Namespace
