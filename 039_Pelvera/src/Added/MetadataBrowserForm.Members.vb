' The members that MetadataViewer.MetadataBrowserForm calls under hashed names and no file holds. The form is part 027's
' SharePointConnection/MetadataForm in another version (the same paged grid over a data file reader), so each name is
' the member that form calls at the same place: the progress reporter's run, busy bar, status with percentage, cancel
' button and status window, and the grid's painting lock and column fit.
Namespace WizardViews

    Partial Public Class ProgressReporter

        ''' <summary>Starts a run with the screen's key (MetadataForm: StartProcess).</summary>
        Public Sub RunProcess(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        ''' <summary>A running bar while the row count is unknown (MetadataForm: MarqueeStyle).</summary>
        Public Sub SetMarqueeStyle(ByVal marquee As Boolean)
            ProgressMarquee = marquee
        End Sub

        ''' <summary>The status text and percentage (MetadataForm: OnProcessStatusUpdate).</summary>
        Public Sub ShowStatusText(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        ''' <summary>Whether the status window's Cancel is on (MetadataForm: CanCancel).</summary>
        Public Sub __nf0af8cc65dc0498c2851cd99(ByVal enabled As Boolean)
            CancelEnabled = enabled
        End Sub

        ''' <summary>The status window (MetadataForm: UpdaterUI).</summary>
        Public Function StatusWindow() As System.Windows.Forms.Form
            Return Dialog
        End Function

    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        ''' <summary>Stops the grid's painting while it is filled (MetadataForm: SuspendDrawing).</summary>
        Public Shared Sub SuspendGridPainting(ByVal grid As System.Windows.Forms.DataGridView)
            BeginGridUpdate(grid)
        End Sub

        ''' <summary>Fits the columns to their contents (MetadataForm: FitColumnWidths).</summary>
        Public Shared Sub FitGridColumns(ByVal grid As System.Windows.Forms.DataGridView)
            AutoResizeColumns(grid)
        End Sub

    End Class

End Namespace
