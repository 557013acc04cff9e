Imports DocumentTools

Namespace Contracts

    ''' <summary>
    ''' The other version's grid helper (ActivityDialogs' results and category forms, App/Scheduling panels): 020's
    ''' DocumentTools.DataGridHelper under the names those forms call. The pairs show in the callers: the painting lock
    ''' taken with a handle ends with IntPtr.Zero; the Fill sizing that locks the grid ends with the sizing that
    ''' unlocks it.
    ''' </summary>
    Partial Public NotInheritable Class GridHelper

        Private Sub New()
        End Sub

        ''' <summary>Locks painting of a window; IntPtr.Zero ends the lock.</summary>
        Public Shared Sub LockWindowPainting(ByVal handle As IntPtr)
            DataGridHelper.LockWindowUpdate(handle)
        End Sub

        ''' <summary>Locks painting of the active view's window; IntPtr.Zero ends the lock (LockWindowPainting).</summary>
        Public Shared Sub SetActiveHandle(ByVal handle As IntPtr)
            LockWindowPainting(handle)
        End Sub

        ''' <summary>Locks the grid and sizes its columns to fill it (ended by EndColumnFill).</summary>
        Public Shared Sub BeginColumnFill(ByVal grid As DataGridView)
            DataGridHelper.FitColumns(grid)
        End Sub

        ''' <summary>Keeps the filled widths, widens narrow columns and unlocks painting.</summary>
        Public Shared Sub EndColumnFill(ByVal grid As DataGridView)
            DataGridHelper.AutoSizeColumns(grid)
        End Sub

        ''' <summary>Clears the rows on the grid's own thread.</summary>
        Public Shared Sub ClearRows(ByVal grid As DataGridView)
            DataGridHelper.ClearRows(grid)
        End Sub

        ''' <summary>Widens every column to the minimum when the first one is narrower.</summary>
        Public Shared Sub FitGridColumns(ByVal grid As DataGridView)
            DataGridHelper.EnsureMinimumColumnWidth(grid)
        End Sub
    End Class

    ''' <summary>
    ''' The OLE DB connection string of an activity-log file, as the results form calls it: 010's
    ''' Contracts.ConnectionStringHelper (the table name to read comes back in the second argument).
    ''' </summary>
    Partial Public NotInheritable Class ConnectionStringBuilder

        Private Sub New()
        End Sub

        Public Shared Function GenerateConnectionString(ByVal filePath As String, ByRef tableName As String) As String
            Return ConnectionStringHelper.Build(filePath, tableName)
        End Function
    End Class
End Namespace
