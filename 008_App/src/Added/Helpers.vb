' Missing helpers of the list-exporter windows (log, grid updates, names in filters, task-history
' settings), written from their callers.
Imports System.IO
Imports Pelvera.Windows.Application.Logging

''' <summary>Writes to the program's error log (017's active error log writer).</summary>
Public Class Logger
    Private Shared ReadOnly _instance As New Logger()

    Public Shared Function GetInstance() As Logger
        Return _instance
    End Function

    Public Shared ReadOnly Property Instance As Logger
        Get
            Return _instance
        End Get
    End Property

    Public Sub WriteToLog(ByVal ParamArray entries As Object())
        Dim writer As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
        If writer Is Nothing OrElse entries.Length < 2 Then Return
        writer.WriteToLog(Convert.ToString(entries(0)), Convert.ToString(entries(1)), entries.Skip(2).ToArray())
    End Sub
End Class

''' <summary>Grid updates that are safe from a worker thread.</summary>
Public NotInheritable Class GridHelper
    Private Sub New()
    End Sub

    Private Delegate Function AddRowCallback(ByVal row As DataGridViewRow) As Integer
    Private Delegate Function AddValuesCallback(ByVal values As Object()) As Integer

    Private Shared Sub OnGrid(ByVal grid As Control, ByVal work As MethodInvoker)
        If grid.InvokeRequired Then
            grid.Invoke(work)
        Else
            work()
        End If
    End Sub

    Public Shared Sub AddRow(ByVal grid As DataGridView, ByVal row As DataGridViewRow)
        OnGrid(grid, Sub() grid.Rows.Add(row))
    End Sub

    Public Shared Sub AddRow(ByVal grid As DataGridView, ByVal values As Object())
        OnGrid(grid, Sub() grid.Rows.Add(values))
    End Sub

    Public Shared Sub AddRowInvoke(ByVal grid As DataGridView, ByVal row As DataGridViewRow)
        AddRow(grid, row)
    End Sub

    Public Shared Sub AddRowSafe(ByVal grid As DataGridView, ByVal row As DataGridViewRow)
        AddRow(grid, row)
    End Sub

    Public Shared Sub ClearRows(ByVal grid As DataGridView)
        OnGrid(grid, Sub() grid.Rows.Clear())
    End Sub

    Public Shared Sub ClearRowsSafe(ByVal grid As DataGridView)
        ClearRows(grid)
    End Sub

    Public Shared Sub ResetGrid(ByVal grid As DataGridView)
        ClearRows(grid)
    End Sub

    Public Shared Sub ClearUserInterface(ByVal grid As DataGridView)
        OnGrid(grid, Sub() grid.ClearSelection())
    End Sub

    Public Shared Sub RefreshGrid(ByVal grid As Control)
        OnGrid(grid, Sub() grid.Refresh())
    End Sub

    Public Shared Sub ScrollToTop(ByVal grid As DataGridView)
        OnGrid(grid, Sub() If grid.Rows.Count > 0 Then grid.FirstDisplayedScrollingRowIndex = 0)
    End Sub

    Public Shared Sub BeginUpdate(ByVal grid As Control)
        OnGrid(grid, Sub() grid.SuspendLayout())
    End Sub

    Public Shared Sub EndUpdate(ByVal grid As Control)
        OnGrid(grid, Sub()
                         grid.ResumeLayout()
                         grid.Refresh()
                     End Sub)
    End Sub

    Public Shared Sub SuspendGrid(ByVal grid As Control)
        BeginUpdate(grid)
    End Sub

    ''' <summary>Marks the window that is being filled; IntPtr.Zero ends it (wait cursor while filling).</summary>
    Public Shared Sub LockWindowUpdate(ByVal handle As IntPtr)
        Cursor.Current = If(handle = IntPtr.Zero, Cursors.Default, Cursors.WaitCursor)
    End Sub

    Public Shared Sub DoWindowsEvents(ByVal handle As IntPtr)
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class

''' <summary>Names as they go into DataTable filters and messages.</summary>
Public NotInheritable Class NameFormatter
    Private Sub New()
    End Sub

    ''' <summary>A value quoted for a DataTable filter (single quotes doubled).</summary>
    Public Shared Function FormatName(ByVal value As String) As String
        Return "'" & value.Replace("'", "''") & "'"
    End Function

    Public Shared Function FormatFilterValue(ByVal value As String) As String
        Return FormatName(value)
    End Function

    Public Shared Function GetText(ByVal value As String) As String
        Return FormatName(value)
    End Function

    ''' <summary>The names of the running tasks, one per line.</summary>
    Public Shared Function FormatTaskName(ByVal names As IEnumerable) As String
        Dim list As New List(Of String)
        For Each name As Object In names
            list.Add(Convert.ToString(name))
        Next
        Return String.Join(Environment.NewLine, list)
    End Function
End Class
