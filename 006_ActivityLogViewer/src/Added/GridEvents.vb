' Missing tree grid of the task manager window, written from its callers: a DataGridView whose rows
' (ExportItem) hold child rows that are shown when the row is expanded.
Namespace GridEvents

    Public Class TaskNode
        Private ReadOnly _nodes As New List(Of ExportItem)
        Public ReadOnly Property Nodes() As List(Of ExportItem)
            Get
                Return _nodes
            End Get
        End Property
    End Class

    Public Class ExportItem
        Inherits DataGridViewRow

        Private ReadOnly _items As New List(Of ExportItem)
        Private _parent As ExportItem
        Private _expanded As Boolean

        Public ReadOnly Property Nodes() As List(Of ExportItem)
            Get
                Return _items
            End Get
        End Property

        Public Function GetItems() As List(Of ExportItem)
            Return _items
        End Function

        Public Function GetParentRow() As ExportItem
            Return _parent
        End Function

        Public Function AddItem(ByVal item As ExportItem) As ExportItem
            item._parent = Me
            _items.Add(item)
            Return item
        End Function

        Public Function IsExpanded() As Boolean
            Return _expanded
        End Function

        Public Sub Expand()
            If _expanded OrElse DataGridView Is Nothing Then Return
            Dim grid As TaskDataGrid = TryCast(DataGridView, TaskDataGrid)
            If grid IsNot Nothing Then grid.OnRowExpanding(Me)
            _expanded = True
            Dim at As Integer = Index + 1
            For Each item As ExportItem In _items
                If item.Index < 0 Then
                    DataGridView.Rows.Insert(at, item)
                End If
                at += 1
            Next
        End Sub

        Public Sub Collapse()
            If Not _expanded OrElse DataGridView Is Nothing Then Return
            For Each item As ExportItem In _items
                item.Collapse()
                If item.Index >= 0 Then DataGridView.Rows.Remove(item)
            Next
            _expanded = False
        End Sub
    End Class

    Public Class RowSelectionChangedArgs
        Inherits EventArgs
        Public Sub New(ByVal node As ExportItem)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As ExportItem
    End Class

    Public Class RowChangingArgs
        Inherits System.ComponentModel.CancelEventArgs
        Public Sub New(ByVal node As ExportItem)
            Me.Node = node
        End Sub
        Public ReadOnly Property Node As ExportItem
    End Class

    Public Class BackgroundWorkArgs
        Inherits EventArgs
    End Class

    Public Class LoadArgs
        Inherits EventArgs
    End Class

    Public Class TaskDataGrid
        Inherits DataGridView

        Public Event RowExpanding As EventHandler(Of RowChangingArgs)
        Public Event RowExpanded As EventHandler(Of RowSelectionChangedArgs)
        Public Event BackgroundWorkCompleted As EventHandler(Of BackgroundWorkArgs)
        Public Event LoadLayout As EventHandler(Of LoadArgs)

        Public Function GetRows() As DataGridViewRowCollection
            Return Rows
        End Function

        ''' <summary>Top-level rows.</summary>
        Public Function GetItems() As List(Of ExportItem)
            Dim items As New List(Of ExportItem)
            For Each row As DataGridViewRow In Rows
                Dim item As ExportItem = TryCast(row, ExportItem)
                If item IsNot Nothing AndAlso item.GetParentRow() Is Nothing Then items.Add(item)
            Next
            Return items
        End Function

        Public Function GetSelectedTasks() As List(Of DataGridViewRow)
            Return SelectedRows.Cast(Of DataGridViewRow)().ToList()
        End Function

        Private _chosen As ExportItem

        ''' <summary>Choosing another row (click, arrow keys) announces it as expanding does: the window lists its runs.</summary>
        Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
            MyBase.OnCurrentCellChanged(e)
            Dim item As ExportItem = TryCast(CurrentRow, ExportItem)
            If item Is Nothing OrElse item Is _chosen Then Return
            _chosen = item
            OnRowExpanding(item)
        End Sub

        Friend Sub OnRowExpanding(ByVal item As ExportItem)
            RaiseEvent RowExpanding(Me, New RowChangingArgs(item))
            RaiseEvent RowExpanded(Me, New RowSelectionChangedArgs(item))
        End Sub

        Public Sub RaiseLoadLayout()
            RaiseEvent LoadLayout(Me, New LoadArgs())
            RaiseEvent BackgroundWorkCompleted(Me, New BackgroundWorkArgs())
        End Sub
    End Class

    ''' <summary>Record navigator under the task grid.</summary>
    Public Class GridNavigator
        Inherits BindingNavigator
        Public Sub New()
            MyBase.New(True)
        End Sub
    End Class

End Namespace
