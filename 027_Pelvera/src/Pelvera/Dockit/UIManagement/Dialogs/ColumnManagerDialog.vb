' Shows the SharePoint column list and the metadata column list from the column settings as one
' name per line in two rich text boxes, and lets the user edit them. When the form loads, it
' creates the settings object and starts a named process on the status updater. The ProcessStart
' handler matches that name and calls Load, which fills both boxes. The two browse buttons open
' picker dialogs and append picked names that are not already lines. On closing, each settings
' list is rebuilt from its box and the settings are saved.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DMS.Controls
Imports Pelvera.DocKIT.Configuration
Imports Pelvera.Windows.Application

Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class ColumnManagerDialog

    Private SharePointcolumnList As New List(Of String)()
    Private MetadatacolumnList As New List(Of String)()
    ''' <summary>
    ''' Created in the form's Load handler. FormClosing writes into it and saves it, so closing
    ''' relies on that handler having run first.
    ''' </summary>
    Private _colmnManagerSettings As ColumnManagerSettings

    Private _sharepointgroup As ListViewGroup
    Private _metadatagroup As ListViewGroup

    ''' <summary>
    ''' Errors are logged and not rethrown. The Finally step still reports 100 percent, so the
    ''' progress display ends even when reading the settings fails.
    ''' </summary>
    Private Sub Load()
        Try
            processStatusUpdater.MarqueeStyle = True
            processStatusUpdater.OnProcessStatusUpdate(LocalizedMessages.ColumnManagerDialog_CaptionLoading, 0)
            RtxtSharePointColumns.Text = ""
            For Each ColumnsharePoint As String In _colmnManagerSettings.ColumnManager.Columns
                RtxtSharePointColumns.AppendText(ColumnsharePoint + Constants.vbCrLf)
                SharePointcolumnList.Add(ColumnsharePoint)
            Next
            RtxtMetadataColumns.Text = ""
            For Each Columnmeta As String In _colmnManagerSettings.ColumnManager.MetadataColumns
                RtxtMetadataColumns.AppendText(Columnmeta + Constants.vbCrLf)
                MetadatacolumnList.Add(Columnmeta)
            Next
        Catch ex As Exception
            Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(LocalizedMessages.ColumnManagerDialog_CaptionLoad, LocalizedMessages.CommonCaption_Task, ex.Message)
        Finally
            ' Passing a zero handle releases any window update lock, so the dialog repaints
            ' whether or not loading succeeded.
            Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(IntPtr.Zero)
            processStatusUpdater.OnProcessStatusUpdate(LocalizedMessages.ColumnManagerDialog_CaptionLoading, 100)
        End Try

    End Sub
    ''' <summary>
    ''' Empties both boxes without touching the settings object. A failure is only logged.
    ''' </summary>
    Private Sub ClearList()
        Try
            RtxtMetadataColumns.Clear()
            RtxtSharePointColumns.Clear()
        Catch ex As Exception
            Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ColumnManagerDialog", LocalizedMessages.CaptionClearList, ex.Message)
        End Try
    End Sub
    Private Sub Invalidate()

    End Sub
    Private WithEvents processStatusUpdater As Windows.Application.UI.ProcessStatusUpdater = _
          New Windows.Application.UI.ProcessStatusUpdater(False)

    ''' <summary>
    ''' Raised by the StartProcess call in the form's Load handler. Only the process name started
    ''' there runs Load, and an empty name does nothing.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart( _
    ByVal sender As Object, ByVal e As Windows.Application.UI.ProcessStartEventArgs) _
    Handles processStatusUpdater.ProcessStart

        Select Case e.ProcessName

            Case LocalizedMessages.UIManager_CaptionLoadColumnManager
                processStatusUpdater.MarqueeStyle = True
                Load()
                processStatusUpdater.OnProcessStatusUpdate( _
                      LocalizedMessages.CommonMessages_Completed, 100)
            Case ""
        End Select

    End Sub
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseSharePointButton.Click
        ' The current lines are copied before the picker opens. The check below then skips any
        ' picked name that already appears as an exact, case-sensitive line. Example: if the box
        ' holds "Title" and the picker returns "Title" and "Author", only "Author" is appended.
        Dim Columns As New List(Of String)
        For Each column As String In RtxtSharePointColumns.Lines

            Columns.Add(column)
        Next
        Dim dialog As New SharePointLibraryLists(Nothing, False, "", "")
        If (dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
            For Each column As String In dialog.SelectedColumns.Keys

                If Not Columns.Contains(column) Then
                    RtxtSharePointColumns.AppendText(column + Constants.vbCrLf)
                End If
            Next
        End If
        dialog.Dispose()
    End Sub

    Private Sub ColumnManagerDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' This must come before StartProcess, because Load reads this object's lists.
        _colmnManagerSettings = ColumnManagerSettings.CreateInstance()
        processStatusUpdater.StartProcess(Me, LocalizedMessages.UIManager_CaptionLoadColumnManager, Nothing)
    End Sub

    Private Sub ColumnManagerDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' The stored list is replaced rather than merged, so any name the user deleted from the
        ' box is also removed from the settings.
        _colmnManagerSettings.ColumnManager.Columns.Clear()
        ' Contains is case-sensitive, so "Title" and "title" are both kept. Load ends every entry
        ' with a line break, which yields an empty last line. Empty lines are not stored.
        For Each columnS As String In RtxtSharePointColumns.Lines
            If columnS <> "" AndAlso Not _colmnManagerSettings.ColumnManager.Columns.Contains(columnS) Then
                _colmnManagerSettings.ColumnManager.Columns.Add(columnS)
            End If
        Next
        ' The metadata list is rebuilt the same way, with blank and repeated lines dropped.
        _colmnManagerSettings.ColumnManager.MetadataColumns.Clear()
        For Each columnM As String In RtxtMetadataColumns.Lines
            If columnM <> "" AndAlso Not _colmnManagerSettings.ColumnManager.MetadataColumns.Contains(columnM) Then
                _colmnManagerSettings.ColumnManager.MetadataColumns.Add(columnM)
            End If
        Next

        ' Saving happens on every close, whether or not anything was changed.
        _colmnManagerSettings.Save()
    End Sub


    ''' <summary>
    ''' Works like the SharePoint browse handler, but it reads the keys of the favourite-columns
    ''' picker and appends to the metadata box.
    ''' </summary>
    Private Sub BrowseMetadatabutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseMetadatabutton.Click
        Dim Columns As New List(Of String)
        For Each column As String In RtxtMetadataColumns.Lines

            Columns.Add(column)
        Next
        Dim dialog As New BrowseFavouriteColumnsDialog
        If (dialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
            For Each column As String In dialog.ColumnsList.Keys

                If Not Columns.Contains(column) Then
                    RtxtMetadataColumns.AppendText(column + Constants.vbCrLf)
                End If
            Next
        End If
        dialog.Dispose()
    End Sub

End Class
End Namespace
