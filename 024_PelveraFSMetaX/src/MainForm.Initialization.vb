' Sets up the main form's controls and runs the metadata export one folder at a time.
' InitializeForm fills the format and file-type pickers, prepares two single-column list views,
' and builds the folder grid with a read-only path column and a sub-folder option column.
' ProcessFolders reads that grid. It first checks that every row has a sub-folder choice. It then
' copies each row's path and choice into form state and calls ExportMetadataToFile once per
' folder. _isOperationCanceled, IsFinished and the status updater's cancel request are checked
' before each folder, so any of them stops the loop at the next row.
#Region "Imports"

Imports App
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

#End Region 'Imports

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Controls"

#End Region 'Controls

#Region "Variable declarations"

    Private _currentDetailText As String = String.Empty
    Private _fileCount As Integer = 1
    Private _exportedCount As Integer = 0
    Private _allFileTypes As ArrayList = New ArrayList()
    Private ProcessingStage As Integer = 0
    Private ExecutionStep As Integer = 1
    Private _totalCount As Integer = 2
    Private DirectoryErrorCode As Integer = 0
    Dim _metadataExtractor As New ExtractMetadataToXml
    Dim _favorites As New Favorites
    Dim _favoriteSet As New Favorites
    Dim _currentExtension As New FileExtensionsAndProperties
    Dim _fileProperties As New FileProperties
    Dim _currentValues As New FilePropertyValues
    Dim _itemIndex As Integer = 0
    Dim _distinctExtensions As New ArrayList
    Dim _currentList As ArrayList = New ArrayList()
    Dim _errorFiles As ArrayList = New ArrayList()
    Dim _exportedFiles As ArrayList = New ArrayList
    Private _cancelRequested As Boolean = False
    Private _selectedPaths As ArrayList = New ArrayList()
    ''' <summary>
    ''' Checked at the top of each folder iteration in ProcessFolders; once True, no further folders
    ''' are exported.
    ''' </summary>
    Private _isOperationCanceled As Boolean = False
    Private _isErrorOccured As Boolean = False
    Private _selectedPropertyNames As New List(Of String)
    Private IsFirstRun As Boolean = False
    Private ConfirmOnClose As Boolean = True
    Private _propertyNames As New List(Of String)
    Private _currentFileType As String = String.Empty
    Private DirectoryCount As Long = 0
    Private FileCount As Long = 0
    Private CurrentStatusCode As Integer = 0
    Private ProcessedAmount As Double = 0.0
    Private TotalAmount As Double = 100.0
    Private _outputFolder As String = Nothing
    ''' <summary>
    ''' When True, ProcessFolders calls CancelProcess and stops the loop instead of exporting the
    ''' next folder.
    ''' </summary>
    Private IsFinished As Boolean = False
    Private _allFiles As ArrayList = New ArrayList
    Private _extensionMap As FileExtensionsAndProperties = New FileExtensionsAndProperties
    Private _maxRecordLimit As Integer = -1

#End Region 'Variable declarations

    Public Sub New()
        InitializeComponent()
        ' Set only after the designer-built controls exist.
        IsFirstRun = True
    End Sub

#Region "Form Events"

    ''' <summary>
    ''' Fills the pickers, list views and folder grid, then disables the row and generate buttons
    ''' while the grid is empty.
    ''' </summary>
    Private Sub InitializeForm()
        Try
            Dim sourcelist As List(Of String)
            MetadataFileFormatCombobox.Items.Add(StringTable.MetadataFileFormat1())
            MetadataFileFormatCombobox.Items.Add(StringTable.MetadataFileFormat2())
            MetadataFileFormatCombobox.Items.Add(StringTable.MetadataFileFormat3())
            ' Selecting index 0 makes the first format the default; the items must already be
            ' added, or this assignment throws.
            MetadataFileFormatCombobox.SelectedIndex = 0

            Dim sourcePath As PropertyItemProvider = Nothing

            sourcePath = New PropertyItemProvider
            sourcelist = New List(Of String)
            sourcelist.AddRange(New String() {StringTable.FileType01(), StringTable.FileType02(), StringTable.FileType03(), StringTable.FileType04(), StringTable.FileType05(), StringTable.FileType06(), StringTable.FileType07(), StringTable.FileType08(), StringTable.FileType09(), StringTable.FileType10(), StringTable.FileType11(), StringTable.FileType12(), StringTable.FileType13(), StringTable.FileType14(), StringTable.FileType15(), StringTable.FileType16(), StringTable.FileType17(), StringTable.FileType18(), StringTable.FileType19(), StringTable.FileType20(), StringTable.FileType21(), StringTable.FileType22(), StringTable.FileType23(), StringTable.FileType24(), StringTable.FileType25(), StringTable.FileType26(), StringTable.FileType27(), StringTable.FileType28(), StringTable.FileType29(), StringTable.FileType30(), StringTable.FileType31(), StringTable.FileType32(), StringTable.FileType33(), StringTable.FileType34(), StringTable.FileType35(), StringTable.FileType36(), StringTable.FileType37(), StringTable.FileType38(), StringTable.FileType39(), StringTable.FileType40(), StringTable.FileType41(), StringTable.FileType42(), StringTable.FileType43(), StringTable.FileType44(), StringTable.FileType45(), StringTable.FileType46()})
            ' Binding through DataSource shows the file-type entries in the order of the array
            ' above.
            FileTypeComboBox.DataSource = sourcelist
            ' Each list view gets one blank column whose header is then hidden, so in Details view
            ' the items appear as a plain single-column list 150 pixels wide.
            ExportListView.Columns.Add("")
            DetailsListView.Columns.Add("")
            ExportListView.HeaderStyle = ColumnHeaderStyle.None
            DetailsListView.HeaderStyle = ColumnHeaderStyle.None
            LoadExportImages()
            DetailsListView.View = View.Details
            ExportListView.View = View.Details
            ' Columns(0) exists only because of the Add calls above; without them this indexer
            ' throws.
            ExportListView.Columns(0).Width = 150
            DetailsListView.Columns(0).Width = 150
            LoadPropertyItems()
            PopulateListViewGroups()
            SortExportList()
            ' Setting ColumnCount to 1 creates the folder path column, which is made read-only so
            ' paths can't be edited in place.
            FoldersDataGridView.ColumnCount = 1
            FoldersDataGridView.Columns.Item(0).Name = StringTable.FolderPathColumnName()
            FoldersDataGridView.Columns.Item(0).ReadOnly = True
            Dim FolderCheckBox As DataGridViewCheckBoxColumn
            FolderCheckBox = New DataGridViewCheckBoxColumn
            FolderCheckBox.DisplayIndex = 0
            Dim FolderCombo As DataGridViewComboBoxColumn
            FolderCombo = New DataGridViewComboBoxColumn
            FolderCombo.Name = StringTable.SubFolderOptionColumnName()
            FolderCombo.Items.Add(StringTable.ExcludeSubFoldersOption())
            FolderCombo.Items.Add(StringTable.IncludeSubFoldersOption())
            ' The combo column becomes the grid's second column; ProcessFolders finds each row's
            ' choice by this column name and compares it with the include option's text, so both
            ' strings must stay in step with StringTable.
            FoldersDataGridView.Columns.Add(FolderCombo)
            FolderCombo.DisplayIndex = 1
            FolderCombo.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            FolderCombo.Selected = True
            FolderCombo = Nothing
            RemoveCustomPropertyButton.Enabled = False
            ' With no folder rows yet, there is nothing to remove or export.
            If FoldersDataGridView.RowCount <= 0 Then
                RemoveAllButton.Enabled = False
                RemoveButton.Enabled = False
                GenerateButton.Enabled = False
            End If
        Catch ex As Exception
            ' Any setup failure is shown in a dialog, and every step after the failing one is
            ' skipped.
            MessageBox.Show(ex.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Exports metadata for each folder in the grid using that row's sub-folder option; for
    ''' example, rows A (include) and B (exclude) lead to two ExportMetadataToFile calls, the first
    ''' with IncludeSubFolders True and the second with it False.
    ''' </summary>
    Private Sub ProcessFolders()
        Try
            Dim proceed As Boolean = True
            Dim withSubFolders As Boolean
            Dim emt As String
            ' An empty grid does nothing and shows no message.
            If FoldersDataGridView.RowCount >= 1 Then
                ' Validation pass: each row missing a sub-folder choice shows its own dialog, so
                ' three such rows give three dialogs, and any one of them blocks the whole export.
                For index As Integer = 0 To FoldersDataGridView.RowCount - 1
                    If FoldersDataGridView.Rows.Item(index).Cells(StringTable.SubFolderOptionColumnName()) Is Nothing Then
                        withSubFolders = False
                        MessageBox.Show(StringTable.SelectSubFolderOptionMessage(), Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        proceed = False
                    Else
                        If FoldersDataGridView.Rows.Item(index).Cells(StringTable.SubFolderOptionColumnName()).Value Is Nothing Then
                            withSubFolders = False
                            MessageBox.Show(StringTable.SelectSubFolderOptionMessage(), Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            proceed = False
                        End If
                    End If
                Next
                If proceed Then
                    If FoldersDataGridView IsNot Nothing Then
                        For index As Integer = 0 To FoldersDataGridView.RowCount - 1
                            ' A cancel flag set while folders are exported stops the loop before
                            ' the next row.
                            If _isOperationCanceled Then Exit For
                            If FoldersDataGridView.Rows.Item(index) Is Nothing Then
                                Continue For
                            End If
                            ' Rows without a path value are skipped silently rather than failing
                            ' the run.
                            If FoldersDataGridView.Rows.Item(index).Cells(StringTable.FolderPathColumnName()) Is Nothing Then
                                Continue For
                            End If
                            If FoldersDataGridView.Rows.Item(index).Cells(StringTable.FolderPathColumnName()).Value Is Nothing Then
                                Continue For
                            End If
                            emt = FoldersDataGridView.Rows.Item(index).Cells(StringTable.FolderPathColumnName()).Value.ToString()
                            If FoldersDataGridView.Rows.Item(index).Cells(StringTable.SubFolderOptionColumnName()) Is Nothing Then
                                withSubFolders = False
                            Else
                                If FoldersDataGridView.Rows.Item(index).Cells(StringTable.SubFolderOptionColumnName()).Value Is Nothing Then
                                    withSubFolders = False
                                Else
                                    ' Only an exact text match with the include option turns
                                    ' recursion on; any other value, including the exclude option,
                                    ' means top level only.
                                    If FoldersDataGridView.Rows.Item(index).Cells(StringTable.SubFolderOptionColumnName()).Value.ToString() = StringTable.IncludeSubFoldersOption() Then
                                        withSubFolders = True
                                    Else
                                        withSubFolders = False
                                    End If
                                End If
                            End If
                            ' Progress is reset, and the source folder, sub-folder flag and export
                            ' settings are assigned, before ExportMetadataToFile is called for
                            ' this folder.
                            If Not processStatusUpdater.IsCancelRequested AndAlso Not IsFinished Then
                                ResetProgress()
                                _currentFolderPath = emt
                                SourceFolder = emt
                                IncludeSubFolders = withSubFolders
                                OutputPath = FileBaseName
                                ExportFileName = FileExtension2
                                ExportFormat = _sheetName
                                ExportMetadataToFile()
                            Else
                                ' A pending cancel request or a finished state cancels the process
                                ' and skips the remaining folders.
                                processStatusUpdater.CancelProcess()
                                Exit For
                            End If
                        Next
                    Else
                        If _isErrorOccured Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ErrorLogSource(), StringTable.ErrorLogCategory(), StringTable.ErrorLogMessage(), Err.Number, Err.Description)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception from any folder ends the whole loop, so later folders are not exported.
            MessageBox.Show(ex.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region 'Form Events

End Class
