' Missing classes of the list-exporter task manager (App.TaskTree), written from its callers.

''' <summary>A category or task row of the task tree.</summary>
Public Class TaskTreeRow
    Inherits TreeGridRow

    Public Function StateImage() As Image
        For Each cell As DataGridViewCell In Cells
            If TypeOf cell.Value Is Image Then Return CType(cell.Value, Image)
        Next
        Return Nothing
    End Function

    Public Function RowCells() As DataGridViewCellCollection
        Return Cells
    End Function

    Public Sub SetDelimiterImage(ByVal image As Image)
        If Cells.Count > 0 Then Cells(Cells.Count - 1).Value = image
    End Sub

    Public Function GetRootRow() As TaskTreeRow
        Dim row As TreeGridRow = Me
        While row.ParentRow IsNot Nothing
            row = row.ParentRow
        End While
        Return CType(row, TaskTreeRow)
    End Function
End Class

''' <summary>The task tree grid.</summary>
Public Class TaskTreeControl
    Inherits TreeGridView

    Public Property ImageList As ImageList
    Public Property ShowLines As Boolean

    Public Function TreeRows() As TreeRowCollection
        Return ChildRows()
    End Function
End Class

''' <summary>Name column of the task tree; rows without an image show DefaultNodeImage.</summary>
Public Class ImageTextColumn
    Inherits DataGridViewTextBoxColumn
    Public Property DefaultNodeImage As Image
End Class

''' <summary>Bar that shows how much of a licence quota is used.</summary>
Public Class UsageIndicator
    Inherits ProgressBar

    Public Property DisplayText As Boolean
    Public Property PercentSymbol As Boolean

    Public Property MessageFont As Font
    Public Property ProgressColor As Color = Color.RoyalBlue

    Public Shadows Property Maximum As Double
        Get
            Return MyBase.Maximum
        End Get
        Set(ByVal value As Double)
            MyBase.Maximum = CInt(Math.Max(0, value))
        End Set
    End Property

    Public Shadows Property Minimum As Double
        Get
            Return MyBase.Minimum
        End Get
        Set(ByVal value As Double)
            MyBase.Minimum = CInt(Math.Max(0, value))
        End Set
    End Property

    Public Shadows Property Value As Double
        Get
            Return MyBase.Value
        End Get
        Set(ByVal value As Double)
            MyBase.Value = CInt(Math.Min(MyBase.Maximum, Math.Max(MyBase.Minimum, value)))
        End Set
    End Property

    Public Sub SetMaximum(ByVal value As Double)
        Maximum = value
    End Sub

    Public Function GetMaximum() As Double
        Return Maximum
    End Function

    Public Sub SetValue(ByVal value As Double)
        Me.Value = value
    End Sub

    Public Sub SetBarColor(ByVal color As Color)
        ProgressColor = color
        ForeColor = color
    End Sub

    Public Function GetValue() As Double
        Return Value
    End Function

    Public Sub SetTextFont(ByVal textFont As Font)
        MessageFont = textFont
    End Sub

    Public Sub SetHighlight(ByVal highlight As Boolean)
        ForeColor = If(highlight, Color.Red, ProgressColor)
    End Sub
End Class

Namespace StatusUpdates
    Public Interface IProcessStatusUpdater
    End Interface
End Namespace

Namespace TaskTree

    ''' <summary>What the task tree shows of one saved task.</summary>
    Public Class TaskInfo
        Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal source As String, ByVal destination As String,
                       ByVal lastRunTime As String, ByVal lastRunStatus As String, ByVal nextRun As String, ByVal category As String)
            Me.TaskName = taskName
            Me.TaskType = taskType
            Me.Source = source
            Me.Destination = destination
            Me.LastRunTime = lastRunTime
            Me.LastRunStatus = lastRunStatus
            Me.NextRun = nextRun
            Me.Category = category
        End Sub
        Public Property TaskName As String
        Public Property TaskType As String
        Public Property Source As String
        Public Property Destination As String
        Public Property LastRunTime As String
        Public Property LastRunStatus As String
        Public Property NextRun As String
        Public Property Category As String
    End Class

    ''' <summary>Base of the events of the task-history loader: the tree they refer to.</summary>
    Public Class TaskTreeEventArgs
        Inherits EventArgs
        Private ReadOnly _tree As TaskTreeControl
        Public Sub New(ByVal tree As TaskTreeControl)
            _tree = tree
        End Sub
        Public Function TaskTree() As TaskTreeControl
            Return _tree
        End Function
    End Class

    Public Class WorkerStartArgs
        Inherits TaskTreeEventArgs
        Public Sub New(ByVal tree As TaskTreeControl)
            MyBase.New(tree)
        End Sub
    End Class

    Public Class WorkerCancelArgs
        Inherits TaskTreeEventArgs
        Public Sub New(ByVal tree As TaskTreeControl)
            MyBase.New(tree)
        End Sub
    End Class

    Public Class WorkerDoneArgs
        Inherits TaskTreeEventArgs
        Public Sub New(ByVal tree As TaskTreeControl)
            MyBase.New(tree)
        End Sub
    End Class

    Public Class TaskHistoryLoadedArgs
        Inherits TaskTreeEventArgs
        Public Sub New(ByVal tree As TaskTreeControl)
            MyBase.New(tree)
        End Sub
    End Class

End Namespace

