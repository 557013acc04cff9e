' What the mapping validator (SharePointConnection/MappingValidationDialog, opened by App/Filters/ColumnMappingPage's
' Validate button) calls and no file of the first commit holds, written from its callers:
' - its grid: WizardFramework.ValidationGridView / FormulaColumn / RowBindingSource = 017's tree grid (TreeGridView,
'   TreeGridColumn, TreeGridRow; 022's twin ValidationDialog names them ErrorDataGrid / FormulaColumn / ErrorRowSource);
'   its ColumnResize event is the grid's column width change;
' - its data source: the task's metadata file, the only item source of this version (the other version's data links
'   also read a database or a file in the cloud): providerType "CSV" for a text file, "Excel" for a workbook;
'   FileLocation = the file's folder and name; GetValidatedData / GetExcelValidator().Loadvalue read the whole file through
'   020's MetadataFileHelper (delimited reader, OpenXml for .xlsx); no database: dlDatabaseSettings names none;
' - its processor: ValidationResultStore(task) (the importer's runner, 010 TaskRunner; MoveFilesForm's members file): PathCreation = the
'   runner's Evaluate (the formula against the item's row), ResultTable = its ErrorList (the steps: formula, value,
'   remark), AddTable sets that list;
' - its constants: the column names it offers, placeholders (their own names); the formula columns' type = the type
'   the mapping pages save for a function column (Wizard/Pages mappedcolumns.grp_FunctionalColumns); msg019 = the
'   remark the runner gives a step that succeeded (010 SecurityResource.InfoSuccessMessage); the messages and the
'   row filters.

Namespace WizardFramework

    ''' <summary>The validator's result grid: 017's tree grid whose top rows are RowBindingSource rows.</summary>
    Public Class ValidationGridView
        Inherits Pelvera.DMS.Controls.TreeGridView

        Public Event ColumnResize As EventHandler(Of ColumnResizeEventArgs)

        Private ReadOnly _rows As New ValidationRowCollection(Me)

        Public Shadows ReadOnly Property Nodes As ValidationRowCollection
            Get
                Return _rows
            End Get
        End Property

        Protected Overrides Sub OnColumnWidthChanged(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnWidthChanged(e)
            RaiseEvent ColumnResize(Me, New ColumnResizeEventArgs(e.Column))
        End Sub
    End Class

    ''' <summary>The grid's top rows: each added row holds a value for each column.</summary>
    Public Class ValidationRowCollection
        Private ReadOnly _grid As ValidationGridView

        Public Sub New(ByVal grid As ValidationGridView)
            _grid = grid
        End Sub

        Public Function Add(ByVal ParamArray values() As Object) As RowBindingSource
            Return CType(_grid.ChildRows().AddRow(New RowBindingSource(), values), RowBindingSource)
        End Function
    End Class

    ''' <summary>A result row of the validator; its Nodes are the steps of the evaluation.</summary>
    Public Class RowBindingSource
        Inherits Pelvera.DMS.Controls.TreeGridRow
    End Class

    ''' <summary>The grid's first column (the formula or path), with the image the designer sets.</summary>
    Public Class FormulaColumn
        Inherits Pelvera.DMS.Controls.TreeGridColumn

        Public Property Image As Image
    End Class

    Public Class ColumnResizeEventArgs
        Inherits EventArgs

        Public ReadOnly Column As DataGridViewColumn

        Public Sub New(ByVal column As DataGridViewColumn)
            Me.Column = column
        End Sub
    End Class

End Namespace

Namespace SharePointConnection

    Partial Public Class MappingValidationDialog
        Private Const FORMULA_FIELD_LEBEL As String = Global.Pelvera.Dockit.UIManagement.Wizard.Pages.mappedcolumns.grp_FunctionalColumns
        Private Const column_FolderName As String = NameOf(column_FolderName)
        Private Const column_FolderContentType As String = NameOf(column_FolderContentType)
        Private Const column_FileName As String = NameOf(column_FileName)
        Private Const column_FileContentType As String = NameOf(column_FileContentType)
        Private Const column_CheckInComment As String = NameOf(column_CheckInComment)
        Private Const msg008 As String = NameOf(msg008)
        Private Const msg019 As String = Global.Pelvera.Dockit.Importing.ProcessManagement.SecurityResource.InfoSuccessMessage
        Private Const msg020 As String = NameOf(msg020)
        Private Const msg021 As String = NameOf(msg021)
        Private Const msg023 As String = NameOf(msg023)
        ' The row of an item: its path column ("FileName" in a text file, "File Name" in a workbook) equal to the item.
        Private Const CSV_EQUALS_STRING_FORMAT As String = "[FileName] = {0}"
        Private Const EQUALS_STRING_FORMAT As String = "[File Name] = {0}"
    End Class

    ''' <summary>The dialog's processor of the task's items (its validation runs through ValidationResultStore).</summary>
    Public Class ValidationProcessor
        Private ReadOnly _source As ImportModel.ContentSource

        Public Sub New(ByVal source As ImportModel.ContentSource)
            _source = source
        End Sub
    End Class

    Partial Public Class ValidationResultStore

        ''' <summary>The value of a formula for an item: the runner's Evaluate against the item's row.</summary>
        Public Function PathCreation(ByVal expression As String, ByVal metadata As Dictionary(Of String, Object), ByVal itemPath As String, ByRef errorMessage As String) As String
            Return Evaluate(expression, metadata, itemPath, errorMessage)
        End Function

        ''' <summary>The steps of the last evaluations (formula, value, remark).</summary>
        Public ReadOnly Property ResultTable As DataTable
            Get
                Return ErrorList
            End Get
        End Property

        Public Sub AddTable(ByVal table As DataTable)
            ErrorList = table
        End Sub
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public Class ConfigurationSource

        ''' <summary>The kind of the task's metadata file: "CSV" (a text file), "Excel" (a workbook) or none.</summary>
        Public ReadOnly Property providerType As String
            Get
                Select Case IO.Path.GetExtension(If(MetadataFileName, "")).ToLowerInvariant()
                    Case ".csv", ".txt"
                        Return "CSV"
                    Case ".xlsx", ".xls"
                        Return "Excel"
                End Select
                Return ""
            End Get
        End Property

    End Class

End Namespace

Namespace ImportModel

    Partial Public Class ContentSource

        ''' <summary>This version's metadata file is a local file.</summary>
        Public ReadOnly Property IsDataFromCloud As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property FileLocation As DataLinkLocation
            Get
                Return New DataLinkLocation(IO.Path.GetDirectoryName(MetadataFileName), IO.Path.GetFileName(MetadataFileName))
            End Get
        End Property

        ''' <summary>This version's tasks read no database.</summary>
        Public ReadOnly Property dlDatabaseSettings As DataLinkLocation
            Get
                Return New DataLinkLocation("", "")
            End Get
        End Property

        ''' <summary>All rows of the file name in the folder path (the task's metadata file, its sheet for a workbook).</summary>
        Public Function GetValidatedData(ByVal path As String, ByVal name As String) As DataTable
            Return New MetadataRowsReader(IO.Path.Combine(path, name), MetadataSheetName).Loadvalue()
        End Function

        Public Function GetExcelValidator() As MetadataRowsReader
            Return New MetadataRowsReader(MetadataFileName, MetadataSheetName)
        End Function

        Public Function GetExcelValidatorCloud() As MetadataRowsReader
            Return GetExcelValidator()
        End Function

    End Class

    ''' <summary>Where a data link's rows are: a folder and a file (or a database and a table).</summary>
    Public Class DataLinkLocation
        Private ReadOnly _path As String
        Private ReadOnly _name As String

        Public Sub New(ByVal path As String, ByVal name As String)
            _path = path
            _name = name
        End Sub

        Public Function GetFilePath() As String
            Return _path
        End Function

        Public Function GetFileName() As String
            Return _name
        End Function

        Public Function GetDatabaseName() As String
            Return _path
        End Function

        Public Function GetTableName() As String
            Return _name
        End Function
    End Class

    ''' <summary>Reads all rows of a metadata file as 020's MetadataFileHelper pages it for a run.</summary>
    Public Class MetadataRowsReader
        Private ReadOnly _file As String
        Private ReadOnly _sheet As String

        Public Sub New(ByVal file As String, ByVal sheet As String)
            _file = file
            _sheet = sheet
        End Sub

        Public Function Loadvalue() As DataTable
            Global.DocumentTools.MetadataFileHelper.LoadMetadataTable(_file, _sheet, True)
            Global.DocumentTools.MetadataFileHelper.LoadMetadataPage(0, CInt(Global.DocumentTools.MetadataFileHelper.RowCount))
            Return Global.DocumentTools.MetadataFileHelper.GetMetadataTable().Copy()
        End Function
    End Class

End Namespace
