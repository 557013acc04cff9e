' The members that MetadataViewer's metadata, browser and task activity screens call on the migrator UI's progress
' reporter and grid helper and that no file holds (written from those screens): the status dialog's Cancel click (part
' 017's StatusDialogController.CancelClicked) under the event names and arguments each screen handles, its worker event,
' and the dialog's settings under the screens' names.
Namespace WizardViews

    ''' <summary>The cancel click of the status dialog (MetadataViewForm).</summary>
    Public Class CancelStatusEventArgs
        Inherits EventArgs
    End Class

    Partial Public Class ProgressReporter
        Public Event Cancel(ByVal sender As Object, ByVal e As CancelStatusEventArgs)
        ''' <summary>The worker of a run (the screen's Processing handler under the name MetadataViewForm uses).</summary>
        Public Event AsyncFunc(ByVal sender As Object, ByVal e As StatusEventArgs)

        ''' <summary>A run of the status dialog with the screen's command key (MetadataViewForm).</summary>
        Public Overloads Sub UpdateStatus(ByVal sender As Object, ByVal key As String, ByVal args As Object)
            Run(sender, key, args)
        End Sub

        Public Sub ShowStatusInApplicationProgressBar(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

        Public Sub EnableCancel(ByVal enabled As Boolean)
            CancelEnabled = enabled
        End Sub

        ''' <summary>The status dialog.</summary>
        Public Function GetStatusBox() As System.Windows.Forms.Form
            Return Dialog
        End Function

        Private Sub OnCancelClicked(ByVal sender As Object, ByVal e As EventArgs) Handles Me.CancelClicked
            RaiseEvent Cancel(sender, New CancelStatusEventArgs())
        End Sub

        Private Sub OnAsyncFunc(ByVal sender As Object, ByVal e As ProcessingEventArgs) Handles Me.Processing
            RaiseEvent AsyncFunc(sender, New StatusEventArgs(e.Key, e.Argument))
        End Sub
    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        ''' <summary>Locks the grid's painting while it is filled (ended by LockWindowUpdate(IntPtr.Zero)).</summary>
        Public Shared Sub BeginGridUpdate(ByVal grid As System.Windows.Forms.DataGridView)
            LockWindowUpdate(grid.Handle)
        End Sub

        Public Shared Sub AutoResizeColumns(ByVal grid As System.Windows.Forms.DataGridView)
            ResizeColumns(grid)
        End Sub

    End Class

End Namespace
