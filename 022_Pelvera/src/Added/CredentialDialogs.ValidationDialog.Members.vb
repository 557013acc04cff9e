' What the formula validator (CredentialDialogs/ValidationDialog, the fuller twin of Dialogs/validatorDialog) calls and
' no file of the first commit holds, written from its callers:
' - its grid: SharedControls.ErrorDataGrid / FormulaColumn / ErrorRowSource = 017's tree grid (TreeGridView, TreeGridColumn,
'   TreeGridRow; 027's twin MappingValidationDialog names them ValidationGridView / FormulaColumn / RowBindingSource);
'   ErrorRows are the grid's top rows (each an item, its ErrorRows the steps of the evaluation); DealyedAutoSizeColumns
'   is raised once rows have been added, so the dialog sizes the columns to the results;
' - its evaluator ListUpdaterEngine.DestinationClient stands in 027 (Added/ListUpdaterEngine.DestinationClient.vb);
' - ItemLocator: the rows of the task's lookup file whose file location column holds the item.

Namespace SharedControls

    ''' <summary>The validator's result grid: 017's tree grid whose top rows are ErrorRowSource rows.</summary>
    Public Class ErrorDataGrid
        Inherits Pelvera.DMS.Controls.TreeGridView

        Public Event DealyedAutoSizeColumns As EventHandler(Of GridResizeEventArgs)

        Private ReadOnly _rows As ErrorRowCollection

        Public Sub New()
            _rows = New ErrorRowCollection(ChildRows())
        End Sub

        Public ReadOnly Property ErrorRows As ErrorRowCollection
            Get
                Return _rows
            End Get
        End Property

        Protected Overrides Sub OnRowsAdded(ByVal e As DataGridViewRowsAddedEventArgs)
            MyBase.OnRowsAdded(e)
            RaiseEvent DealyedAutoSizeColumns(Me, New GridResizeEventArgs())
        End Sub
    End Class

    ''' <summary>Rows of the validator's grid (its top rows, or a row's steps): each added row holds a value per column.</summary>
    Public Class ErrorRowCollection
        Private ReadOnly _rows As Pelvera.DMS.Controls.TreeRowCollection

        Public Sub New(ByVal rows As Pelvera.DMS.Controls.TreeRowCollection)
            _rows = rows
        End Sub

        Public Function Add(ByVal ParamArray values() As Object) As ErrorRowSource
            Return CType(_rows.AddRow(New ErrorRowSource(), values), ErrorRowSource)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _rows.Count
            End Get
        End Property

        Public Sub Clear()
            _rows.Clear()
        End Sub
    End Class

    ''' <summary>A result row of the validator; its ErrorRows are the steps of the evaluation.</summary>
    Public Class ErrorRowSource
        Inherits Pelvera.DMS.Controls.TreeGridRow

        Private ReadOnly _steps As ErrorRowCollection

        Public Sub New()
            _steps = New ErrorRowCollection(ChildRows())
        End Sub

        Public ReadOnly Property ErrorRows As ErrorRowCollection
            Get
                Return _steps
            End Get
        End Property
    End Class

    ''' <summary>The grid's first column (the formula or path).</summary>
    Public Class FormulaColumn
        Inherits Pelvera.DMS.Controls.TreeGridColumn

        Public Property EllipsisBackColorPath As String
    End Class

    Public Class GridResizeEventArgs
        Inherits EventArgs
    End Class

End Namespace

Namespace CredentialDialogs

    ''' <summary>Finds the rows of the task's lookup file whose file location column holds an item.</summary>
    Public Class ItemLocator
        Private ReadOnly _task As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings

        Public Sub New(ByVal task As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
            _task = task
        End Sub

        Public Function Item(ByVal location As String) As DataRow()
            Dim table As DataTable = _task.Lookup.ContentTable
            If table Is Nothing OrElse Not table.Columns.Contains(ResourceStrings.FileLocationColumn()) Then Return New DataRow() {}
            Return table.Rows.Cast(Of DataRow)().Where(Function(row) String.Equals(row(ResourceStrings.FileLocationColumn()).ToString(), location, StringComparison.InvariantCultureIgnoreCase)).ToArray()
        End Function
    End Class

End Namespace
