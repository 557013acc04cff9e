' Manages the mapped-columns list on the mapping settings form: it fills the list with fixed
' system rows, opens a modal editor for the selected row, deletes later rows after the user
' confirms, and fills two text boxes with SharePoint and metadata column names. Rows sit in
' ListView groups whose position matters: group 0 holds the default rows, group 1 the metadata
' rows, and rows in group 2 open the editor with its edited flag set. Edits and deletions report
' changes through the shared XMLNeedToSave flag. Each method catches its own exceptions and writes
' them to a log instead of raising them.
Imports AppHost
Imports ExportWizard
Imports Logging
Imports Utilities
Imports Pelvera.XPlica

Namespace ActivityLogExport
Partial Public Class MappingSettingsForm
    Inherits System.Windows.Forms.Form
    Implements IColumnEditor, IColumnPage, IFormState

#Region "Properties"
#End Region

#Region "Private functions"
    ''' <summary>
    ''' Opens the modal MappingEditorForm for the first selected row and sets shared form state
    ''' before the dialog appears.
    ''' </summary>
    Private Sub EditSelectedItem()
        Try
            Dim columnMapping As MappingEditorForm
            Dim isMetadata As Boolean
            ' With no selection this throws; the Catch logs it, and the Finally still sets both
            ' flags.
            Dim columnDetails As ListViewItem = listMappedColumns.SelectedItems.Item(0)
            Dim columnEdited As Boolean = False

            ' The index is reset and the row count refreshed before the editor is built, so shared
            ' fields do not keep values from an earlier edit.
            Me.columnIndex = 0
            Me.columnsCount = Me.listMappedColumns.Items.Count

            If columnDetails.Group IsNot Me.listMappedColumns.Groups(0) Then
                isMetadata = True
            End If

            ' Only group 2 rows are passed as edited. Rows in groups 0 and 1 open the editor with
            ' False.
            If columnDetails.Group Is Me.listMappedColumns.Groups(2) Then
                columnEdited = True
            End If

            columnMapping = New MappingEditorForm(Me, SelectedNodeText, columnEdited)
            ' This must be set before LoadSelectedItem so that call works on the clicked row. For
            ' example, the third row of the list gives columnIndex 2.
            Me.columnIndex = columnDetails.Index

            Me.LoadSelectedItem()

            ' Blocks until the editor closes. Dispose then frees the dialog, because ShowDialog
            ' does not dispose it.
            columnMapping.ShowDialog(Me)
            columnMapping.Dispose()

        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.ColumnMappingLogFileLocation(), Strings2.EditColumnMappingError(), ex.Message)

        Finally
            ' Runs on every path, including cancel and errors, so any opened edit marks the
            ' mapping as needing to be saved and clears the delete state.
            XMLNeedToSave = True
            IsDeleteMapping = False
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected row only after the user confirms in a Yes/No box, then moves the
    ''' selection so a row stays selected.
    ''' </summary>
    Private Sub RemoveSelectedItem()
        Try
            ' Rows at or before metadataIndex cannot be deleted. With no selection, nothing
            ' happens.
            If listMappedColumns.SelectedItems.Count > 0 AndAlso listMappedColumns.SelectedItems.Item(0).Index > metadataIndex Then
                Dim returnValue As DialogResult = MessageBox.Show(String.Concat(Strings2.SureWantToDeleteMapping1(), listMappedColumns.SelectedItems.Item(0).Text, Strings2.SureWantToDeleteMapping2()), Strings2.DeleteMapping(), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                If returnValue = DialogResult.Yes Then
                    ' The index is read before removal because SelectedItems is empty afterwards.
                    Dim index As Integer = listMappedColumns.SelectedItems(0).Index

                    listMappedColumns.Items.Remove(listMappedColumns.SelectedItems.Item(0))
                    ' The next row moves up into the removed row's slot, so it gets the selection.
                    ' If the last row was removed, the row before it is selected instead. For
                    ' example, removing index 9 from 10 rows leaves 9, so 9 < 9 fails and index 8
                    ' is selected.
                    If index < listMappedColumns.Items.Count Then
                        listMappedColumns.Items.Item(index).Selected = True

                    Else
                        listMappedColumns.Items.Item(index - 1).Selected = True
                    End If

                    ' Only a confirmed delete marks the mapping for saving. Answering No leaves
                    ' the flag unchanged.
                    XMLNeedToSave = True
                End If
            End If

        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.ColumnMappingLogFileLocation(), Strings2.DeleteColumnMappingError(), ex.Message)

        Finally

        End Try
    End Sub
#End Region

#Region "OverAllMapping interface implementation"
    ''' <summary>
    ''' Rebuilds the list from scratch with the fixed system rows. It uses six rows in group 0
    ''' (image 0) and eight in group 1 (image 1), and group 1 adds check-in comments and discussion
    ''' last-updated.
    ''' </summary>
    Public Sub LoadMetadataItems()
        Try
            Me.listMappedColumns.Items.Clear()
            Me.listMappedColumns.SmallImageList = imgheight

            ' Each row type is created twice because a ListViewItem can belong to only one group
            ' and one list position.
            Dim defaultColumnItem As New ListViewItem(Strings2.Export(), 0)
            Dim metadataDefaultColumnItem As New ListViewItem(Strings2.Export(), 1)

            Dim SysCreatedDateItem As New ListViewItem(Strings2.CreatedDate1Line(), 0)
            Dim SysCreatedDateMetadataItem As New ListViewItem(Strings2.CreatedDate1Line(), 1)

            Dim SysModifiedDateItem As New ListViewItem(Strings2.ModifiedDate1Line(), 0)
            Dim SysModifiedDateMetadataItem As New ListViewItem(Strings2.ModifiedDate1Line(), 1)
            Dim SysCreatedByItem As New ListViewItem(Strings2.CreatedBy1Line(), 0)
            Dim SysCreatedByMetadataItem As New ListViewItem(Strings2.CreatedBy1Line(), 1)
            Dim SysModifiedByItem As New ListViewItem(Strings2.ModifiedBy1Line(), 0)
            Dim SysModifiedByMetadataItem As New ListViewItem(Strings2.ModifiedBy1Line(), 1)
            Dim SysContentTypeItem As New ListViewItem(Strings2.ContentType1Line(), 0)
            Dim SysContentTypeMetadataItem As New ListViewItem(Strings2.ContentType1Line(), 1)

            Dim SysCheckInCommentsMetadataItem As New ListViewItem(Strings2.CheckInComments(), 1)

            Dim SysDiscussionLastUpdateItem As New ListViewItem(Strings2.DiscussionBoardLastUpdatedDate1Line(), 1)

            Dim defaultColumnGroup As ListViewGroup = Me.listMappedColumns.Groups(0)
            Dim metadataDefaultColumnGroup As ListViewGroup = Me.listMappedColumns.Groups(1)

            ' Each row is added to its group before the ListView so it shows under that group. The
            ' ListView adds run group 0 first, so rows 0–5 are default rows and rows 6–13 are
            ' metadata rows.
            defaultColumnGroup.Items.Add(defaultColumnItem)
            defaultColumnGroup.Items.Add(SysCreatedDateItem)
            defaultColumnGroup.Items.Add(SysModifiedDateItem)
            defaultColumnGroup.Items.Add(SysCreatedByItem)
            defaultColumnGroup.Items.Add(SysModifiedByItem)
            defaultColumnGroup.Items.Add(SysContentTypeItem)

            metadataDefaultColumnGroup.Items.Add(metadataDefaultColumnItem)
            metadataDefaultColumnGroup.Items.Add(SysCreatedDateMetadataItem)
            metadataDefaultColumnGroup.Items.Add(SysModifiedDateMetadataItem)
            metadataDefaultColumnGroup.Items.Add(SysCreatedByMetadataItem)
            metadataDefaultColumnGroup.Items.Add(SysModifiedByMetadataItem)
            metadataDefaultColumnGroup.Items.Add(SysContentTypeMetadataItem)
            metadataDefaultColumnGroup.Items.Add(SysCheckInCommentsMetadataItem)
            metadataDefaultColumnGroup.Items.Add(SysDiscussionLastUpdateItem)

            Me.listMappedColumns.Items.Add(defaultColumnItem)
            ' Group 0 rows get fixed values from Strings2, and most of their alternates are the
            ' do-not-export text.
            Me.AddNameSubItems(defaultColumnItem, NameOptions.UpdateWithSharePointValue, Strings2.Export(), Strings2.DoNotExport())

            Me.listMappedColumns.Items.Add(SysCreatedDateItem)
            Me.AddDateSubItems(SysCreatedDateItem, SystemDateUpdateOptions.AlternateValue, Strings2.SystemCreatedDate(), Strings2.DoNotExport())

            Me.listMappedColumns.Items.Add(SysModifiedDateItem)
            Me.AddDateSubItems(SysModifiedDateItem, SystemDateUpdateOptions.AlternateValue, Strings2.SystemModifiedDate(), Strings2.DoNotExport())

            Me.listMappedColumns.Items.Add(SysCreatedByItem)
            Me.AddUserSubItems(SysCreatedByItem, SystemUserUpdateOptions.AlternateValue, Strings2.CreatedBy1Line(), Strings2.DoNotExport(), AlternatevlaueType.SystemAccount)

            Me.listMappedColumns.Items.Add(SysModifiedByItem)
            Me.AddUserSubItems(SysModifiedByItem, SystemUserUpdateOptions.AlternateValue, Strings2.ModifiedBy1Line(), Strings2.DoNotExport(), AlternatevlaueType.SystemAccount)

            Me.listMappedColumns.Items.Add(SysContentTypeItem)
            Me.AddContentTypeSubItems(SysContentTypeItem, ContentTypeOptions.AlternateValue, Strings2.ContentType1Line(), 0)

            Me.listMappedColumns.Items.Add(metadataDefaultColumnItem)
            ' From here on, most metadata rows take their values and alternates from
            ' MetadataDefaults.MetadataSettings, so saved defaults appear in the list. The name
            ' and created-date rows use fixed values instead.
            Me.AddNameSubItems(metadataDefaultColumnItem, NameOptions.UpdateWithSharePointValue, Strings2.Export(), Strings2.DoNotExport())

            Me.listMappedColumns.Items.Add(SysCreatedDateMetadataItem)
            Me.AddDateSubItems(SysCreatedDateMetadataItem, SystemDateUpdateOptions.AlternateValue, Strings2.SystemCreatedDate(), 0)

            Me.listMappedColumns.Items.Add(SysModifiedDateMetadataItem)
            Me.AddDateSubItems(SysModifiedDateMetadataItem, SystemDateUpdateOptions.AlternateValue, MetadataDefaults.MetadataSettings.FileModifiedDate, MetadataDefaults.MetadataSettings.AlternateFileModifiedDate)

            Me.listMappedColumns.Items.Add(SysCreatedByMetadataItem)
            Me.AddUserSubItems(SysCreatedByMetadataItem, SystemUserUpdateOptions.AlternateValue, MetadataDefaults.MetadataSettings.FileCreatedBy, MetadataDefaults.MetadataSettings.AlternateFileCreatedBy, MetadataDefaults.MetadataSettings.AlternateFileCreatedByType)

            Me.listMappedColumns.Items.Add(SysModifiedByMetadataItem)
            Me.AddUserSubItems(SysModifiedByMetadataItem, SystemUserUpdateOptions.AlternateValue, MetadataDefaults.MetadataSettings.FileModifiedBy, MetadataDefaults.MetadataSettings.AlternateFileModifiedBy, MetadataDefaults.MetadataSettings.AlternateFileModifiedByType)

            Me.listMappedColumns.Items.Add(SysContentTypeMetadataItem)
            Me.AddContentTypeSubItems(SysContentTypeMetadataItem, ContentTypeOptions.AlternateValue, MetadataDefaults.MetadataSettings.FileContentType, MetadataDefaults.MetadataSettings.AlternateFileContentType)

            Me.listMappedColumns.Items.Add(SysCheckInCommentsMetadataItem)
            Me.AddCheckInCommentSubItems(SysCheckInCommentsMetadataItem, CheckInCommentOptions.AlternateValue, MetadataDefaults.MetadataSettings.CheckInComments, MetadataDefaults.MetadataSettings.AlternateCheckInComments)

            Me.listMappedColumns.Items.Add(SysDiscussionLastUpdateItem)
            Me.AddDiscussionDateSubItems(SysDiscussionLastUpdateItem, SystemDateUpdateOptions.AlternateValue, MetadataDefaults.MetadataSettings.DiscussionBoardLastUpdatedDate, MetadataDefaults.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate)

            ' Selects the first default row so the list opens with a selection that
            ' EditSelectedItem can use.
            defaultColumnItem.Selected = True

        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.LoadColumnsLogFileLocation(), Strings2.LoadColumnsError(), ex.Message)

        Finally

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Refreshes two multi-line text boxes with the current SharePoint source column names and
    ''' metadata column names, and reports progress from 0 to 100 around the work.
    ''' </summary>
    Private Sub LoadColumnLists()
        Try
            'Update metadata columns list
            processStatusUpdater.SetBusyStatus(True)
            ' Progress 0 is shown before any text changes. The matching 100 is in Finally, so it
            ' is reported even if the fill fails.
            processStatusUpdater.UpdateProcessStatus(Strings2.RefreshingSharePointColumnsAndMetadataColumns(), 0)

            ' This flag is raised only while the boxes are being filled, and the Finally block
            ' always lowers it again.
            Me.metadataColumnLoading = True
            Me.textBoxSharePointColumn.Text = String.Empty
            For Each columnName As String In SharePointContext.ColumnManager.SourceSharePointColumns
                ' Each name is followed by a separator, so the text ends with a trailing
                ' separator. For example, names A and B give A, separator, B, separator.
                Me.textBoxSharePointColumn.AppendText(String.Concat(columnName, Strings2.LineSeparator()))
            Next

            Me.textBoxMetadataColumnName.Text = String.Empty
            For Each columnName As String In SharePointContext.ColumnManager.MetadataColumns
                Me.textBoxMetadataColumnName.AppendText(String.Concat(columnName, Strings2.LineSeparator()))
            Next

        Catch ex As Exception
            LogManager.GetLogger().WriteToLog(Strings2.OverallMappingLogFileLocation(), Strings2.UpdatingMetadataError(), ex.Message)
        Finally
            ' Passing IntPtr.Zero to the Win32 LockWindowUpdate releases any window-drawing lock,
            ' so the form repaints after the fill.
            NativeMethods.LockWindowUpdate(IntPtr.Zero)
            Me.metadataColumnLoading = False
            processStatusUpdater.UpdateProcessStatus(Strings2.RefreshingSharePointColumnsAndMetadataColumns(), 100)
        End Try
    End Sub

End Class
End Namespace
