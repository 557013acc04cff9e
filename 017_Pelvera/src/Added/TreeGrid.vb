' Missing tree grid of the two main windows (008) and the validator dialogs (022, 027), written from their callers:
' a DataGridView whose rows hold child rows that are shown under them when they are expanded. Moved here from 008's
' program project so that every caller sees it, in the namespace the dialogs name.

Namespace Pelvera.DMS.Controls


''' <summary>A row of the tree grid with its child rows.</summary>
Public Class TreeGridRow
    Inherits DataGridViewRow

    Private ReadOnly _children As New TreeRowCollection(Me)
    Friend ParentRow As TreeGridRow

    Public Function ChildRows() As TreeRowCollection
        Return _children
    End Function

    Public ReadOnly Property Items As TreeRowCollection
        Get
            Return _children
        End Get
    End Property

    Public ReadOnly Property Nodes As TreeRowCollection
        Get
            Return _children
        End Get
    End Property

    ''' <summary>Shows the child rows under the row.</summary>
    Public Sub Expand()
        For Each child As TreeGridRow In _children
            If child.Index >= 0 Then child.Visible = True
        Next
    End Sub

    ''' <summary>Hides the child rows (and theirs).</summary>
    Public Sub Collapse()
        For Each child As TreeGridRow In _children
            child.Collapse()
            If child.Index >= 0 AndAlso Not child.Selected Then child.Visible = False
        Next
    End Sub
End Class

''' <summary>Child rows of a row (or the top rows of the grid); added rows show in the grid.</summary>
Public Class TreeRowCollection
    Inherits System.Collections.ObjectModel.Collection(Of TreeGridRow)

    Private ReadOnly _owner As TreeGridRow
    Private _grid As DataGridView

    Public Sub New(ByVal owner As TreeGridRow)
        _owner = owner
    End Sub

    Friend Sub New(ByVal grid As DataGridView)
        _grid = grid
    End Sub

    Private ReadOnly Property Grid As DataGridView
        Get
            If _grid IsNot Nothing Then Return _grid
            Return If(_owner Is Nothing, Nothing, _owner.DataGridView)
        End Get
    End Property

    ''' <summary>Adds a placeholder row that shows only the text (a row not yet loaded).</summary>
    Public Overloads Function Add(ByVal text As String) As TreeGridRow
        Dim row As New TreeGridRow()
        Dim target As DataGridView = Grid
        If target IsNot Nothing Then row.CreateCells(target, text)
        Add(row)
        Return row
    End Function

    ''' <summary>Adds a row with a value for each column (the validator dialogs' result rows).</summary>
    Public Overloads Function Add(ByVal ParamArray values() As Object) As TreeGridRow
        Return AddRow(New TreeGridRow(), values)
    End Function

    ''' <summary>Adds the given row (of a subclass the caller keeps) with a value for each column.</summary>
    Public Function AddRow(ByVal row As TreeGridRow, ByVal ParamArray values() As Object) As TreeGridRow
        Dim target As DataGridView = Grid
        If target IsNot Nothing Then row.CreateCells(target, values)
        Add(row)
        Return row
    End Function

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TreeGridRow)
        MyBase.InsertItem(index, item)
        item.ParentRow = _owner
        Dim target As DataGridView = Grid
        If target IsNot Nothing AndAlso item.Index < 0 Then
            Dim at As Integer = target.Rows.Count
            If _owner IsNot Nothing AndAlso _owner.Index >= 0 Then at = Math.Min(target.Rows.Count, _owner.Index + Count)
            target.Rows.Insert(at, item)
        End If
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim item As TreeGridRow = Me(index)
        For Each child As TreeGridRow In item.ChildRows().ToList()
            item.ChildRows().Remove(child)
        Next
        If item.DataGridView IsNot Nothing AndAlso item.Index >= 0 Then item.DataGridView.Rows.Remove(item)
        MyBase.RemoveItem(index)
    End Sub

    Protected Overrides Sub ClearItems()
        For i As Integer = Count - 1 To 0 Step -1
            RemoveItem(i)
        Next
    End Sub
End Class

''' <summary>The tree grid: its top rows are ChildRows/Items/Nodes.</summary>
Public Class TreeGridView
    Inherits DataGridView

    Private ReadOnly _top As TreeRowCollection
    Private _imageList As ImageList
    Private _imageIndication As Boolean

    Public Sub New()
        _top = New TreeRowCollection(CType(Me, DataGridView))
    End Sub

    Public Function ChildRows() As TreeRowCollection
        Return _top
    End Function

    Public ReadOnly Property Items As TreeRowCollection
        Get
            Return _top
        End Get
    End Property

    Public ReadOnly Property Nodes As TreeRowCollection
        Get
            Return _top
        End Get
    End Property

    Public ReadOnly Property TaskRows As DataGridViewRowCollection
        Get
            Return Rows
        End Get
    End Property

    Public Function GridRows() As DataGridViewRowCollection
        Return Rows
    End Function

    Public Sub SetImageList(ByVal images As ImageList)
        _imageList = images
    End Sub

    Public Property ImageList As ImageList
        Get
            Return _imageList
        End Get
        Set(ByVal value As ImageList)
            _imageList = value
        End Set
    End Property

    Public Sub SetImageIndicationEnabled(ByVal enabled As Boolean)
        _imageIndication = enabled
    End Sub
End Class

''' <summary>The grid's tree column: a text column holding the node image its designer sets.</summary>
Public Class TreeGridColumn
    Inherits DataGridViewTextBoxColumn

    Public Property DefaultNodeImage As Image
End Class

End Namespace
