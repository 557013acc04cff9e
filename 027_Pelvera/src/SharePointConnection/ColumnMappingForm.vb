' Lets the user edit two column lists, SharePoint columns and metadata columns, each kept one name
' per line in a rich text box. On load the settings are fetched and a process is started through
' the status updater. The updater's ProcessStart handler then fills both boxes from the stored
' settings. Two browse buttons open selection dialogs and append any chosen names not already
' listed. On closing, the box lines are written back into the settings, skipping blanks and
' repeats, and the settings are saved, so the box text is what carries edits from loading to
' saving.
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports TaskWizard

Namespace SharePointConnection
Public Class ColumnMappingForm

#Region "Declarations"

    ''' <summary>
    ''' Declared WithEvents so its ProcessStart event reaches the handler below, which is what
    ''' triggers the column load.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    Private m_SharePointList As New List(Of String)
    Private m_Metadata As New List(Of String)
    ''' <summary>
    ''' Assigned in the Load handler and read by the loading and closing code, so that code must not
    ''' run before Load.
    ''' </summary>
    Dim ColumnManagerSettings As Pelvera.DocKIT.Controls.ColumnManagerSettings
    Dim SharePointColumnsGroup As ListViewGroup
    Dim MetadataColumnsGroup As ListViewGroup

#End Region

#Region "Methods"

    ''' <summary>
    ''' Sets marquee progress at 0, then writes each stored column name plus a newline into its box,
    ''' replacing earlier text. A failure is logged, not raised. The Finally block reports 100 so
    ''' the progress finishes even after an error.
    ''' </summary>
    Private Sub LoadColumns()
        Try
            processStatusUpdater.MarqueeStyle = True

            processStatusUpdater.OnProcessStatusUpdate(UiText.FormLoadText, 0)

            RtxtSharePointColumns.Text = ""
            For Each c As String In ColumnManagerSettings.ColumnManager.Columns
                RtxtSharePointColumns.AppendText(c & UiText.NewLine)
                m_SharePointList.Add(c)
            Next

            RtxtMetadataColumns.Text = ""
            For Each c As String In ColumnManagerSettings.ColumnManager.MetadataColumns
                RtxtMetadataColumns.AppendText(c & UiText.NewLine)
                m_Metadata.Add(c)
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ColumnManagerLogSource, UiText.ColumnLoadingException, ex.Message)
        Finally
            UIManagement.LockWindowUpdate(IntPtr.Zero)
            processStatusUpdater.OnProcessStatusUpdate(UiText.FormLoadText, 100)
        End Try
    End Sub

    Private Sub ClearColumns()
        Try
            RtxtMetadataColumns.Clear()
            RtxtSharePointColumns.Clear()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ColumnManagerName, UiText.ColumnClearException, ex.Message)
        End Try

    End Sub

    Private Sub processStatusUpdater_ProcessCancel()
        'Canel Operations
    End Sub

    ''' <summary>
    ''' Chooses by process name. Only the column-manager process loads the columns and then reports
    ''' completion.
    ''' </summary>
    Private Sub ProcessStatusUpdate1_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case UiText.ColumnManagerProcessName
                processStatusUpdater.MarqueeStyle = True
                LoadColumns()
                processStatusUpdater.OnProcessStatusUpdate(UiText.ProcessCompletedMessage, 100)
            Case UiText.ColumnManagerProcessName2
        End Select

    End Sub

    ''' <summary>
    ''' Takes a snapshot of the current lines before the dialog so names already listed are not
    ''' added again. For example, with Title present, picking Title and Author appends only Author.
    ''' The dialog is disposed whether or not OK was chosen.
    ''' </summary>
    Private Sub BrowseSharePointButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseSharePointButton.Click
        Dim LstSelectedColumns As New List(Of String)
        Dim temp As String
        For Each temp In RtxtSharePointColumns.Lines
            LstSelectedColumns.Add(temp)
        Next
        Dim SharePointList As New ActivityExport.LibraryBrowserForm(Nothing, False, "", "")
        Dim SelectedColumn As String
        If SharePointList.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            For Each SelectedColumn In SharePointList.SelectedColumns.Keys
                If Not LstSelectedColumns.Contains(SelectedColumn) Then
                    RtxtSharePointColumns.AppendText(SelectedColumn & UiText.NewLine)
                End If
            Next

        End If
        SharePointList.Dispose()

    End Sub


    Private Sub ColumnManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The settings must be loaded before the process starts, because the load it triggers
        ' reads them.
        ColumnManagerSettings = Pelvera.DocKIT.Controls.ColumnManagerSettings.ColumnManagerDetails()
        processStatusUpdater.StartProcess(Me, UiText.ColumnManagerProcessName, Nothing)
    End Sub

    ''' <summary>
    ''' Rebuilds the stored lists from the box text. Blank lines, such as the empty last line left
    ''' by each appended newline, and repeats are dropped, so lines A, A and an empty line store
    ''' just A. The settings are then saved.
    ''' </summary>
    Private Sub ColumnManager_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ColumnManagerSettings.ColumnManager.Columns.Clear()
        For Each strItem As String In RtxtSharePointColumns.Lines()
            If strItem <> "" AndAlso Not ColumnManagerSettings.ColumnManager.Columns.Contains(strItem) Then
                ColumnManagerSettings.ColumnManager.Columns.Add(strItem)
            End If
        Next
        ColumnManagerSettings.ColumnManager.MetadataColumns.Clear()
        For Each strItem As String In RtxtMetadataColumns.Lines()
            If strItem <> "" AndAlso Not ColumnManagerSettings.ColumnManager.MetadataColumns.Contains(strItem) Then
                ColumnManagerSettings.ColumnManager.MetadataColumns.Add(strItem)
            End If
        Next
        ColumnManagerSettings.SaveSettings()
    End Sub

    ''' <summary>
    ''' Uses the same pattern as the SharePoint browse, taking the names from the metadata dialog's
    ''' ColumnsList keys.
    ''' </summary>
    Private Sub MetadataButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseMetadatabutton.Click
        Dim LstSelectedColumns As New List(Of String)
        Dim temp As String
        For Each temp In RtxtMetadataColumns.Lines
            LstSelectedColumns.Add(temp)
        Next
        Dim Metadatalist As New ActivityExport.MetadataExportForm()
        Dim Selectedcolumn As String
        If Metadatalist.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            For Each Selectedcolumn In Metadatalist.ColumnsList.Keys
                If Not LstSelectedColumns.Contains(Selectedcolumn) Then
                    RtxtMetadataColumns.AppendText(Selectedcolumn & UiText.NewLine)
                End If
            Next
        End If
        Metadatalist.Dispose()

    End Sub

#End Region

End Class
End Namespace
