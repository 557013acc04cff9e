' Lets the user build the list of SharePoint URLs to export and, when physical files are exported,
' choose a destination folder on disk. Load takes the shared TaskSettings from the
' ExportNavigator, reads favorites from an XML file in the data folder, fills in the URL and
' destination, and binds the grid to TaskSettings.GetContent().ContentTable. Adding (button or
' Enter) and removing all rows go through a short-lived StatusUpdater, whose StatusUpdateCanceled
' event calls back into this page and picks the work by operation key. Every removal path ends
' with AcceptChanges and a rebind of the grid to the same table. Save writes the source settings
' back and rewrites the favorites file; the ExportPhysicalFile flag decides throughout whether the
' destination controls are shown and checked.
Imports System.IO
Imports System.Net
Imports ActivityReports
Imports SearchResultsUI
Imports WizardViews
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Exporting
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Management

Namespace App.Export.Forms
    ''' <summary>
    ''' Wizard page to specify the SharePoint lists or folders to export.
    ''' </summary>
    Friend Class SearchExportPage
        Inherits WizardPageBase
        Implements IWizardPage
        ''' <summary>
        ''' Destination remembered from the last Add; it stays empty when files are not exported,
        ''' and LoadExportPath prefers it over favorites so revisiting the page keeps the user's
        ''' folder.
        ''' </summary>
        Private sharePointExportPath As String = String.Empty
        Private progressValue As Long = 0
        ''' <summary>
        ''' Starts as an empty instance but is replaced on every Load by CreatFavorites, and may be
        ''' Nothing if reading the favorites file threw.
        ''' </summary>
        Private sharepointFavoriteSettings As FavoriteSettings = New FavoriteSettings()
        ''' <summary>
        ''' Set from the constructor argument and then replaced in Load by the navigator's instance;
        ''' the same object is handed to the URL and item import dialogs, so their changes show up
        ''' here.
        ''' </summary>
        Private TaskSettings As TaskSettings

#Region "Constructors"
        ''' <summary>
        ''' Creates an instance of the export source page
        ''' </summary>
        ''' <param name="name">Name of the page.</param>
        ''' <param name="settings">Instance of TaskSettings
        ''' which holds the current export task configuration.</param>
        Public Sub New(ByVal name As String, ByVal settings As TaskSettings)
            MyBase.New(name)

            ' Assigned before the layout block below, because that block reads FileOptions from
            ' it.
            Me.TaskSettings = settings

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
            Me.BalloonToolTip.Show(ResourceManager.BrowseButtonToolTipMessage, Me.BrowseForSelectItemsDialogButton, 2000)

            ' With physical export the destination box and Browse are shown and Add moves right to
            ' x 591 to sit after them; otherwise Add moves left to x 310. Load repeats this
            ' because the flag can change between visits.
            If (Me.TaskSettings.FileOptions.ExportPhysicalFile) Then
                Me.DestinationPathTextBox.Visible = True
                Me.BrowseButton.Visible = True
                Me.AddButton.Location = New Point(591, 8)
            Else
                Me.DestinationPathTextBox.Visible = False
                Me.BrowseButton.Visible = False
                Me.AddButton.Location = New Point(310, 8)
            End If

        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property SupportsCancel As Boolean Implements IWizardPage.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish As Boolean Implements IWizardPage.SupportsFinish
            Get
                ' Finish is offered only on the last page, where the navigator has no next view
                ' name.
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsBack As Boolean Implements IWizardPage.SupportsBack
            Get
                Return Not (Navigator.PreviousViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property SupportsNext As Boolean Implements IWizardPage.SupportsNext
            Get
                Return Not (Navigator.NextViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardPage.ValidateOnBack
            Get
                ' Going back skips Validate, so the user can leave this page with an empty grid.
                Return False
            End Get
        End Property
#End Region

#Region "Events"
        ''' <summary>
        ''' Loads the Wizard page.
        ''' </summary>
        ''' <remarks>loads the wizard page when it is navigating through the wizard.
        ''' </remarks>
        Public Overrides Sub Load()
            Try
                ' Shown again on each visit, here for 1000 ms against 2000 ms in the constructor.
                Me.BalloonToolTip.Show(ResourceManager.BrowseButtonToolTipMessage, Me.BrowseForSelectItemsDialogButton, 1000)
                Me.AddButton.Enabled = False

                ' The current Windows user's default network credentials are put on
                ' SearchResultForm before any search runs from this page.
                SearchResultForm.Credentials = CredentialCache.DefaultCredentials

                ' The cast expects an ExportNavigator; any other navigator throws here, the Catch
                ' logs it, the rest of Load is skipped, and the Finally still runs.
                TaskSettings = CType(Me.Navigator, ExportNavigator).TaskSettings

                Me.DestinationPathTextBox.ReadOnly = Not TaskSettings.FileOptions.ExportPhysicalFile

                ' The column is found by a name taken from ResourceManager, so the grid's column
                ' name must match that resource.
                Me.ItemsToImportGrid.Columns(ResourceManager.DestinationPathDatagridColumn).Visible = TaskSettings.FileOptions.ExportPhysicalFile

                Me.ItemsToImportGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

                If Me.TaskSettings.FileOptions.ExportPhysicalFile Then
                    Me.DestinationPathTextBox.Visible = True
                    Me.BrowseButton.Visible = True
                    Me.AddButton.Location = New Point(591, 8)
                Else
                    Me.DestinationPathTextBox.Visible = False
                    Me.BrowseButton.Visible = False
                    Me.AddButton.Location = New Point(310, 8)
                End If

                ' Order matters: CreatFavorites must fill sharepointFavoriteSettings before
                ' LoadFavorite and LoadExportPath read it, and LoadExportPath runs last, so its
                ' destination text overwrites the one LoadFavorite set.
                CreatFavorites()
                LoadFavorite()
                LoadExportPath()

                ' Only URL search mode rebinds the grid. The Tag is cleared because Save copies
                ' the Tag, not the typed text, into SourceSite.Url.
                If TaskSettings.SearchOptions.SearchBy = SearchOptions.SearchOptionsType.Url Then
                    Me.URLTextBox.Tag = ""
                    Me.URLTextBox.Focus()
                    Me.ItemsToImportGrid.DataSource = Me.TaskSettings.GetContent().ContentTable
                End If
                ' Sets the Remove buttons from whatever rows the rebinding produced.
                EnableRemoveAllButton()
            Catch deserializationException As Exception
                ' Load failures are only logged; the page still opens, with whatever state was set
                ' before the exception.
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.LoadFailedMessage, deserializationException.Message)
            Finally
                ' Always runs, so the base page state and the dirty flag are updated even when
                ' loading failed part way.
                MyBase.Load()
                Me.IsDirty = True
            End Try
        End Sub

        ''' <summary>
        ''' Picks the destination in this order: the remembered sharePointExportPath, then a
        ''' non-empty default file-system favorite, then DefaultDestinationPath under the data
        ''' folder. For example, with no favorite and nothing remembered, the data-folder path is
        ''' chosen and stored, so later visits reuse it. Without physical export, the box gets a
        ''' resource text instead of a path.
        ''' </summary>
        Private Sub LoadExportPath()
            Me.BrowseButton.Enabled = TaskSettings.FileOptions.ExportPhysicalFile

            If TaskSettings.FileOptions.ExportPhysicalFile Then

                Dim defaultPath = IO.Path.Combine(AppEnvironment.AppPaths.DataPath(), ResourceManager.DefaultDestinationPath)

                ' Guards the case where CreatFavorites failed while deserializing and left the
                ' field Nothing.
                If Not sharepointFavoriteSettings Is Nothing Then

                    ' If the default file system favorite is provided in the file then take this as default destination path
                    Dim fileSystemFavorite = sharepointFavoriteSettings.DefaultFileSystemFavorite
                    If Not String.IsNullOrEmpty(fileSystemFavorite) Then
                        defaultPath = fileSystemFavorite
                    End If
                End If

                If String.IsNullOrEmpty(Me.sharePointExportPath) Then
                    Me.sharePointExportPath = defaultPath
                Else
                    defaultPath = Me.sharePointExportPath
                End If

                Me.DestinationPathTextBox.Text = defaultPath
                ' Makes the folder dialog open on the same folder the text box shows.
                Me.DestinationPathSelectorDialog.SelectedPath = defaultPath
            Else
                Me.DestinationPathTextBox.Text = ResourceManager.InAppextractorManager
            End If
        End Sub

        ''' <summary>
        ''' Saves the current changes.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Save()
            ' Forces URL search mode and commits pending grid edits and deletes with
            ' AcceptChanges, so the content table holds only accepted rows when the export runs.
            Try
                Me.TaskSettings.SourceSite.Url = CType(Me.URLTextBox.Tag, String)
                Me.TaskSettings.SearchOptions.SearchBy = SearchOptions.SearchOptionsType.Url
                Me.TaskSettings.GetContent().ContentTable.AcceptChanges()
            Catch configurationException As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.ConfigurationFailureMessage, configurationException.Message)
            Finally
                ' Runs even if writing the settings threw: the navigator is marked dirty,
                ' favorites are rewritten, and the base Save still runs.
                Me.Navigator.IsDirty = True
                SaveFavoriteSettings()
                MyBase.Save()
            End Try
        End Sub

        Public Overrides Function Validate() As Boolean

            ' Blocks moving forward while the grid has no rows, with a warning instead of an
            ' error.
            If Me.ItemsToImportGrid.Rows.Count = 0 Then
                MessageBox.Show(ResourceManager.SelectSharePointObjectsMessage, ResourceManager.InfoCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            Return MyBase.Validate()
        End Function

        Private Sub EnableRemoveAllButton()

            ' With rows present, Remove depends on whether some row has a value in its first cell,
            ' while Remove All only needs any row.
            If Me.ItemsToImportGrid.RowCount = 0 Then
                Me.RemoveButton.Enabled = False
                Me.RemoveAllButton.Enabled = False
            Else
                Me.RemoveButton.Enabled = IsAnyRowsPresentInGrid()
                Me.RemoveAllButton.Enabled = True
            End If

        End Sub
        ''' <summary>
        ''' Checks if the source url is ok.
        ''' </summary>
        ''' <returns>true if source url is ok, else false.</returns>
        ''' <remarks></remarks>
        Private Function IsSourceOk() As Boolean
            ' Checks run in a fixed order: both boxes empty, then URL empty (both with the same
            ' message), then destination empty, then the URL itself through IsSourceLocationOk,
            ' then the destination through SelectDestinationFolder. Any exception is logged and
            ' the result stays False.
            Dim retVal As Boolean = False

            Try

                If (String.IsNullOrEmpty(Me.URLTextBox.Text.Trim()) And String.IsNullOrEmpty(Me.DestinationPathTextBox.Text.Trim())) Then
                    ShowModal(Me.URLTextBox, ResourceManager.SelectDestinationAndSourceMessage, Logging.LogManager.Instance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                If (String.IsNullOrEmpty(Me.URLTextBox.Text.Trim())) Then

                    ShowModal(Me.URLTextBox, ResourceManager.SelectDestinationAndSourceMessage, Logging.LogManager.Instance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If

                If (String.IsNullOrEmpty(Me.DestinationPathTextBox.Text.Trim())) Then

                    ShowModal(Me.DestinationPathTextBox, ResourceManager.SelectDestinationMessage, Logging.LogManager.Instance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False

                End If

                If (IsSourceLocationOk()) Then

                    retVal = SelectDestinationFolder()
                Else
                    ' Selects the rejected URL so the user can retype it at once.
                    Me.URLTextBox.SelectAll()
                    Me.URLTextBox.Focus()
                End If

            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.SourceValidationFailureMessage, ex.Message)
            End Try

            Return retVal
        End Function

        ''' <summary>
        ''' Checks if the source location is ok.
        ''' </summary>
        ''' <returns>true if source location is ok, else false.</returns>
        ''' <remarks></remarks>
        Private Function IsSourceLocationOk()
            ' New Uri throws for empty, relative or malformed text; the Catch shows that message
            ' and returns False. A local path such as C:\data parses as a file URI, so IsFile
            ' rejects it as a location.
            Dim retVal As Boolean = False

            Try
                Dim destinationLocation As Uri
                destinationLocation = New Uri(Me.URLTextBox.Text.Trim())

                If destinationLocation.IsFile Then

                    MessageBox.Show(ResourceManager.InvalidLocation, ResourceManager.InfoCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return retVal
                End If

                retVal = True

                ' Only when files are written to disk must the destination folder already exist.
                If TaskSettings.FileOptions.ExportPhysicalFile Then
                    If Not IsDestinationFolderOk() Then
                        retVal = False
                    End If
                End If

            Catch ex As Exception

                MessageBox.Show(ex.Message, ResourceManager.InfoCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End Try

            Return retVal
        End Function

        ''' <summary>
        ''' Checks if the destination path is ok.
        ''' </summary>
        ''' <returns>true if destination path is ok, else false.</returns>
        ''' <remarks></remarks>
        Private Function IsDestinationFolderOk()
            Dim retVal As Boolean = False

            ' Directory.Exists returns False rather than throwing for an empty or malformed path,
            ' so bad input only leads to the warning.
            retVal = Directory.Exists(Me.DestinationPathTextBox.Text.Trim())

            If Not retVal Then
                MessageBox.Show(ResourceManager.InvalidDestination, ResourceManager.InfoCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

            Return retVal
        End Function

        ''' <summary>
        ''' A class-level Dim is Private; only SelectDestinationFolder writes this field.
        ''' </summary>
        Dim destinationPath As String

        ''' <summary>
        ''' For physical export the typed path is accepted only if GetFullPath leaves it unchanged,
        ''' ignoring case. So relative or unnormalized input is refused: "exports" expands under the
        ''' current directory and "C:\a\..\b" becomes "C:\b", and both differ from the text. A path
        ''' GetFullPath cannot parse throws and is shown in the Catch.
        ''' </summary>
        Private Function SelectDestinationFolder()
            SelectDestinationFolder = False

            Try

                If (Me.TaskSettings.FileOptions.ExportPhysicalFile) Then

                    destinationPath = IO.Path.GetFullPath(Me.DestinationPathTextBox.Text.Trim())

                    If (String.Compare(destinationPath, Me.DestinationPathTextBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) = 0) Then

                        SelectDestinationFolder = True

                    Else
                        MessageBox.Show(ResourceManager.InvalidDestination, ResourceManager.InfoCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.DestinationPathTextBox.SelectAll()
                        Me.DestinationPathTextBox.Focus()

                    End If
                Else
                    ' Without physical export the destination is always the fixed default folder
                    ' under the data path, whatever the text box holds.
                    destinationPath = IO.Path.Combine(AppEnvironment.AppPaths.DataPath(), ResourceManager.DefaultDestinationPath)
                    'save the path to be used in the file exporting view
                    SelectDestinationFolder = True
                End If

            Catch ex As Exception

                ShowModal(Me.DestinationPathTextBox, ex.Message, Logging.LogManager.Instance().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End Try

        End Function

        ''' <summary>
        ''' Deletes every row of the bound content table in a single pass while the grid's painting
        ''' is locked.
        ''' </summary>
        Private Sub RemoveFromTable()
            Dim table As DataTable = Nothing
            Dim rows As DataRowCollection = Nothing
            Dim removeCount As Integer = 0
            Dim rowCount As Integer = 0
            Dim index As Integer = 0

            Try
                processStatusUpdater.SetTitle(ResourceManager.RemovingItemsMessage)
                processStatusUpdater.ReportIndeterminedProgress = True

                table = Me.TaskSettings.GetContent().ContentTable
                rows = table.Rows

                rowCount = rows.Count
                removeCount = rowCount

                ' Suspends painting of the grid during the bulk delete; the Finally must pass
                ' IntPtr.Zero to release the lock even if a delete throws.
                AppEnvironment.NativeHandles.LockWindowUpdate(Me.ItemsToImportGrid.Handle)

                ' Walks from the last index down because deleting a newly added row removes it
                ' from the collection at once, which would shift the indexes of rows not yet
                ' visited.
                For index = rowCount - 1 To 0 Step -1

                    Dim row As DataRow = rows(index)

                    ' Rows already marked Deleted are skipped rather than deleted again.
                    If Not row.RowState = DataRowState.Deleted Then
                        row.Delete()
                    End If
                Next
            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.RemoveOperationFailureMessage, ex.Message)
            Finally
                AppEnvironment.NativeHandles.LockWindowUpdate(IntPtr.Zero)
                processStatusUpdater.ReportIndeterminedProgress = False
                table = Nothing
                ' Rebinding and then AcceptChanges makes the deletions final, so the grid shows
                ' the emptied table.
                Me.ItemsToImportGrid.DataSource = Me.TaskSettings.GetContent().ContentTable
                Me.TaskSettings.GetContent().ContentTable.AcceptChanges()
            End Try
        End Sub

        ''' <summary>
        ''' Returns True at the first grid row whose first cell holds a value; an empty grid, or one
        ''' whose rows are all blank, gives False.
        ''' </summary>
        Private Function IsAnyRowsPresentInGrid() As Boolean
            Dim result As Boolean = False
            Dim row As DataGridViewRow
            For Each row In Me.ItemsToImportGrid.Rows

                If Not row.Cells(0).Value Is Nothing Then
                    result = True
                    Exit For
                End If

            Next
            Return result
        End Function

        ''' <summary>
        ''' Takes the first selected row, removes it from the grid, and removes the matching content
        ''' row by its first two cells. With no selection, SelectedRows(0) throws, which is logged,
        ''' and the Finally still commits and rebinds.
        ''' </summary>
        Private Sub RemoveSharePointFolderFromGrid()
            Try
                processStatusUpdater.SetTitle(ResourceManager.RemovingItemsMessage)
                processStatusUpdater.ReportIndeterminedProgress = True

                AppEnvironment.NativeHandles.LockWindowUpdate(Me.ItemsToImportGrid.Handle)

                Dim selectedRow As DataGridViewRow = Me.ItemsToImportGrid.SelectedRows(0)
                Dim selectedSNo As String = CType(selectedRow.Cells(0).Value, String)
                Dim selectedUrl As String = CType(selectedRow.Cells(1).Value, String)
                Me.ItemsToImportGrid.Rows.Remove(selectedRow)
                Me.TaskSettings.GetContent().RemoveRowForFileSystem(selectedSNo, selectedUrl)
                Me.RemoveButton.Enabled = Me.ItemsToImportGrid.Rows.Count > 0
                Me.RemoveAllButton.Enabled = Me.ItemsToImportGrid.Rows.Count > 0
            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.RemoveOperationFailureMessage, ex.Message)
            Finally
                AppEnvironment.NativeHandles.LockWindowUpdate(IntPtr.Zero)
                processStatusUpdater.ReportIndeterminedProgress = False
                Me.TaskSettings.GetContent().ContentTable.AcceptChanges()
                Me.ItemsToImportGrid.DataSource = Me.TaskSettings.GetContent().ContentTable
            End Try
        End Sub

#Region "ProcessStatus updater events"

        Private bSearchProgressDialogCanceled As Boolean = False

        ''' <summary>
        ''' Assigned only while AddSharepointObjectToGrid runs. Because it is WithEvents, the
        ''' assignment attaches the handler below and setting it to Nothing detaches it.
        ''' </summary>
        Private WithEvents processStatusUpdater As StatusUpdater

        ''' <summary>
        ''' Despite the event name, this is where the requested work runs. It dispatches on the
        ''' process identifier, compared as strings with the resource texts that callers of
        ''' AddSharepointObjectToGrid pass as operation keys. An identifier that matches none of
        ''' them does nothing.
        ''' </summary>
        Private Sub processStatusUpdater_StatusUpdateCanceled(ByVal Sender As Object, ByVal e As ProgressEventArgs) Handles processStatusUpdater.StatusUpdateCanceled
            bSearchProgressDialogCanceled = False
            Try
                Select Case e.GetProcessUniqueIdentifier()
                    Case ResourceManager.RemovingItemsMessage
                        RemoveFromTable()

                    Case ResourceManager.RemoveOneToolTip
                        RemoveSharePointFolderFromGrid()

                    Case ResourceManager.AddToolTipMessage
                        AddToGrid()
                End Select

            Catch ex As Exception
                bSearchProgressDialogCanceled = False
                ' The error box is parented to the updater's window handle so it shows above the
                ' progress window.
                MessageBox.Show(processStatusUpdater.GetParentWin32Win32Handle(), ex.Message, GetProductName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Finally
                ' Always clears indeterminate progress, even when the selected operation threw.
                Me.processStatusUpdater.ReportIndeterminedProgress = False
            End Try
        End Sub
#End Region
#Region "Add/Remove Events"
        ''' <summary>
        ''' After the URL and, for physical export, the destination folder pass the checks, the page
        ''' stores the destination so LoadExportPath restores it. It then runs the add through the
        ''' status updater and clears the URL for the next entry. URLTextBox_KeyDown repeats the
        ''' same steps, so keep the two in step.
        ''' </summary>
        Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
            If IsSourceLocationOk() Then
                Me.AddButton.Enabled = True
                TaskSettings.SearchOptions.SearchBy = SearchOptions.SearchOptionsType.Url
                ' Stores the trimmed destination only for physical export, and an empty string
                ' otherwise.
                sharePointExportPath = CStr(IIf(TaskSettings.FileOptions.ExportPhysicalFile, Me.DestinationPathTextBox.Text.Trim(), String.Empty))
                AddSharepointObjectToGrid(Nothing, ResourceManager.AddToolTipMessage)
                Me.URLTextBox.Text = ""
                EnableRemoveAllButton()
            Else
                Me.AddButton.Enabled = False
            End If
        End Sub

        Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
            ' Only OK changes the text, and that change fires TextChanged, which re-evaluates the
            ' Add button.
            If Me.DestinationPathSelectorDialog.ShowDialog() = DialogResult.OK Then
                Me.DestinationPathTextBox.Text = Me.DestinationPathSelectorDialog.SelectedPath
            End If
        End Sub

        Private Sub BrowseForSelectItemsDialogButton_Click(sender As Object, e As EventArgs) Handles BrowseForSelectItemsDialogButton.Click

            ' Commits pending grid changes before the dialog, which works on the same
            ' TaskSettings, can read the content.
            If (Me.ItemsToImportGrid.Rows.Count > 0) Then
                TaskSettings.GetContent().ContentTable.AcceptChanges()
            End If

            Dim sharefolderSelectionDialog As ItemImport.SearchUrlForm = New ItemImport.SearchUrlForm(Me.URLTextBox.Text, Me.TaskSettings)

            ' The URL box takes the dialog's URL only on OK; cancelling leaves the typed text as
            ' it was.
            If sharefolderSelectionDialog.ShowDialog() = DialogResult.OK Then
                Me.URLTextBox.Text = sharefolderSelectionDialog.SelectedSearchUrl
            End If
            Me.URLTextBox.Focus()
        End Sub


        Private Sub AddSharepointObjectToGrid(ByVal parentNode As TreeNode, ByVal operationKey As String)
            ' A new updater for each operation. Assigning it hooks StatusUpdateCanceled, so events
            ' raised during AddOrRemove reach this page. Refresh repaints first, so the page isn't
            ' left half drawn while the work runs.
            processStatusUpdater = New StatusUpdater(False)
            Refresh()
            processStatusUpdater.AddOrRemove(Me, operationKey, parentNode)
            ' Clearing the field detaches the event handler until the next operation.
            processStatusUpdater = Nothing
        End Sub

#End Region

        Private Sub RemoveSharePointFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
            Try
                ' Removes the content row matching the selected row's first two cells. The grid
                ' itself is refreshed only by the rebind in the Finally, and no selection throws,
                ' which is logged.
                Me.TaskSettings.GetContent().RemoveRowForFileSystem(CType(Me.ItemsToImportGrid.SelectedRows(0).Cells(0).Value, String), CType(Me.ItemsToImportGrid.SelectedRows(0).Cells(1).Value, String))
                Me.RemoveButton.Enabled = Me.ItemsToImportGrid.Rows.Count > 0
                Me.RemoveAllButton.Enabled = Me.ItemsToImportGrid.Rows.Count > 0
            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.RemoveOperationFailureMessage, ex.Message)
            Finally
                Me.TaskSettings.GetContent().ContentTable.AcceptChanges()
                Me.ItemsToImportGrid.DataSource = Me.TaskSettings.GetContent().ContentTable
            End Try

        End Sub

        Private Sub RemoveAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
            ' Remove All goes through the status updater with the RemovingItemsMessage key, which
            ' the event handler maps to RemoveFromTable.
            AddSharepointObjectToGrid(Nothing, ResourceManager.RemovingItemsMessage)
            Me.Refresh()
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Column generation is turned off before rebinding so the designer-defined columns are
            ' kept, and the rows are then sorted by serial number ascending.
            Me.ItemsToImportGrid.AutoGenerateColumns = False
            Me.ItemsToImportGrid.DataSource = Me.TaskSettings.GetContent().ContentTable
            Me.ItemsToImportGrid.Sort(Me.ItemsToImportGrid.Columns(ResourceManager.SNo), System.ComponentModel.ListSortDirection.Ascending)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Me.RemoveButton.Enabled = False
            Me.RemoveAllButton.Enabled = Me.ItemsToImportGrid.Rows.Count > 0

        End Sub

        Private Sub ItemsToImportGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellClick

            Try
                'Enable the remove button.
                If e.ColumnIndex = 4 Then
                    If Not Me.ItemsToImportGrid.Rows(e.RowIndex).Cells(ResourceManager.SNo).Value Is Nothing Then
                        Me.RemoveButton.Enabled = IsAnyRowsPresentInGrid()
                    End If

                End If

            Catch cellClickException As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.GridCellClickFailureMessage, cellClickException.Message)

            End Try

        End Sub

        Private Sub EditQueryButton_Click()
            ' Favorites are written before the import dialog opens, so the file on disk matches
            ' the page.
            SaveFavoriteSettings()
            Try
                TaskSettings.SearchOptions.SearchBy = SearchOptions.SearchOptionsType.Url

                Dim wndSharePointListQuery As ItemImport.ItemImportForm = New ItemImport.ItemImportForm()
                wndSharePointListQuery.TaskSettings = Me.TaskSettings
                ' The grid is rebound only when the dialog returns OK and the grid has not been
                ' disposed meanwhile.
                If (wndSharePointListQuery.ShowDialog() = DialogResult.OK) AndAlso (Not ItemsToImportGrid.IsDisposed) Then
                    ItemsToImportGrid.DataSource = Me.TaskSettings.GetContent().ContentTable
                    Me.RemoveAllButton.Enabled = (Me.ItemsToImportGrid.Rows.Count > 0)
                End If
            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.GridCellClickFailureMessage, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Add is enabled only when both boxes have text. The check doesn't trim, so
        ''' whitespace-only input still enables Add, and IsSourceLocationOk then rejects it on
        ''' click.
        ''' </summary>
        Private Sub EnableAddButton(sender As Object, e As EventArgs) Handles DestinationPathTextBox.TextChanged, URLTextBox.TextChanged
            If (Not String.IsNullOrEmpty(Me.URLTextBox.Text)) AndAlso (Not String.IsNullOrEmpty(Me.DestinationPathTextBox.Text)) Then
                Me.AddButton.Enabled = True
            Else
                Me.AddButton.Enabled = False
            End If
            Me.FormViewError.Clear()
        End Sub

        ''' <summary>
        ''' Commits pending grid edits and then opens the item import dialog through
        ''' EditQueryButton_Click.
        ''' </summary>
        Private Sub GoToListOrLibraryExporting_Click(sender As Object, e As EventArgs)
            If (Me.ItemsToImportGrid.Rows.Count > 0) Then
                TaskSettings.GetContent().ContentTable.AcceptChanges()

            End If
            EditQueryButton_Click()
        End Sub

        Private Sub lblViewStatusMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Starts the help program named in resources, passing the guide location built by
            ' plain concatenation of the install path and the guide URL.
            Process.Start(ResourceManager.HelpFileName, String.Concat(AppEnvironment.AppPaths.InstallPath(), ResourceManager.UserGuideUrl))

        End Sub

        ''' <summary>
        ''' The URL favorite and the file-system favorite are applied together, and only when the
        ''' URL favorite is non-empty; the file-system favorite is copied even if it is empty.
        ''' </summary>
        Private Sub LoadFavorite()
            Try

                If Not Me.sharepointFavoriteSettings Is Nothing Then
                    Dim sharepointURLfavorite = Me.sharepointFavoriteSettings.DefaultSharePointFavorite
                    Dim fileSystemFavorite = Me.sharepointFavoriteSettings.DefaultFileSystemFavorite

                    If Not String.IsNullOrEmpty(sharepointURLfavorite) Then
                        Me.URLTextBox.Text = sharepointURLfavorite
                        Me.DestinationPathTextBox.Text = fileSystemFavorite
                    End If

                End If

            Catch loadfavoriteexception As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.LoadFavoriteFaultMessage, loadfavoriteexception.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Reset first so a stale instance never survives a failed read. The file is read only if
        ''' it exists, and an empty result falls back to a new instance; if deserializing throws,
        ''' the field stays Nothing and the Nothing checks in LoadFavorite and LoadExportPath take
        ''' over.
        ''' </summary>
        Private Sub CreatFavorites()
            Try
                Me.sharepointFavoriteSettings = Nothing
                If System.IO.File.Exists(String.Concat(AppEnvironment.AppPaths.DataPath(), ResourceManager.FavoriteSettingsFileName)) Then
                    Me.sharepointFavoriteSettings =
                     SettingsStorage.SettingsFileStore(Of FavoriteSettings).DeserializeFromXmlFile(String.Concat(AppEnvironment.AppPaths.DataPath(), ResourceManager.FavoriteSettingsFileName))
                End If

                If Me.sharepointFavoriteSettings Is Nothing Then
                    Me.sharepointFavoriteSettings = New FavoriteSettings()
                End If


            Catch loadfaultexception As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.LoadFaultMessage, loadfaultexception.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Writes the instance that CreatFavorites left back to the same data-folder file. Nothing
        ''' on this page edits favorites, so this rewrites the loaded or default values. Failures
        ''' are only logged.
        ''' </summary>
        Private Sub SaveFavoriteSettings()
            Try
                SettingsStorage.SettingsFileStore(Of FavoriteSettings).SerializeToXmlFile(Me.sharepointFavoriteSettings, String.Concat(AppEnvironment.AppPaths.DataPath(), ResourceManager.FavoriteSettingsFileName))
            Catch saveFavoriteException As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.SaveFavoriteSettings, saveFavoriteException.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Handling this event keeps the grid's own error dialog from appearing. Only errors whose
        ''' message contains the resource text show a warning; the rest pass silently.
        ''' </summary>
        Private Sub ItemsToImportGrid_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ItemsToImportGrid.DataError
            Try
                If (e.Exception.Message.Contains(ResourceManager.ColumnExceptionMessage)) Then
                    MessageBox.Show(ResourceManager.SavingChangesMessage, ResourceManager.Attention, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.DataErrorMessage, ex.Message)
            End Try
        End Sub

        Private Sub ItemsToImportGrid_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellEndEdit

            Try
                ' Removes trailing slashes from an edited cell, so "a/b//" becomes "a/b". A cell
                ' left empty gives Nothing here, TrimEnd throws, and that is logged.
                Dim cellVal As String = CType(ItemsToImportGrid.CurrentCell.Value, String)
                ItemsToImportGrid.CurrentCell.Value = cellVal.TrimEnd("/"c)

            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.DatagridEditFailureMessage, ex.Message)

            End Try

        End Sub
        ''' <summary>
        ''' For a data cell, shows the value as a one-second tooltip centred on the cell. For
        ''' example, a cell at x 100 and 80 wide puts the tooltip at x 140. The grid's built-in cell
        ''' tooltips are turned off so they don't show twice. An empty cell value throws on ToString
        ''' and is logged.
        ''' </summary>
        Private Sub ItemsToImportGrid_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellMouseEnter

            Try

                If e.ColumnIndex > -1 AndAlso e.RowIndex > -1 Then
                    Dim cell = ItemsToImportGrid(e.ColumnIndex, e.RowIndex)
                    Dim r As Object = ItemsToImportGrid.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)

                    ToolTip.Show(ItemsToImportGrid(e.ColumnIndex, e.RowIndex).Value.ToString(), ItemsToImportGrid, CInt(r.X + (cell.Size.Width / 2)), CInt(r.Y + (cell.Size.Height / 2)), 1000)

                    ItemsToImportGrid.ShowCellToolTips = False
                Else
                    ' Entering a header cell (row or column index -1) discards any pending edit.
                    ItemsToImportGrid.CancelEdit()
                    ItemsToImportGrid.EndEdit()
                End If

            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ResourceManager.SharePointfileExtractorName, ResourceManager.DataGridMouseEnterEvent, ex.Message)
            End Try


        End Sub

        Private Sub ItemsToImportGrid_Click(sender As Object, e As EventArgs) Handles ItemsToImportGrid.Click
            ' CancelEdit first reverts the uncommitted value and EndEdit then leaves edit mode, so
            ' clicking away never commits a half-typed cell; the two DetailPanel handlers do the
            ' same.
            Me.ItemsToImportGrid.CancelEdit()
            Me.ItemsToImportGrid.EndEdit()
        End Sub

        Private Sub DetailPanel_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DetailPanel.MouseClick
            Me.ItemsToImportGrid.CancelEdit()
            Me.ItemsToImportGrid.EndEdit()
        End Sub

        Private Sub DetailPanel_Click(sender As Object, e As EventArgs) Handles DetailPanel.Click
            Me.ItemsToImportGrid.CancelEdit()
            Me.ItemsToImportGrid.EndEdit()
        End Sub

        Private Sub ItemsToImportGrid_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles ItemsToImportGrid.CellMouseLeave
            ' Hides the tooltip as soon as the pointer leaves a cell, so it doesn't linger over
            ' the next cell.
            Me.ToolTip.Hide(Me)
        End Sub

        Private Sub URLTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles URLTextBox.KeyDown

            ' Pressing Enter in the URL box runs the same checked add as the Add button.
            If (e.KeyCode = Keys.Enter) Then
                If (IsSourceLocationOk()) Then
                    Me.AddButton.Enabled = True
                    TaskSettings.SearchOptions.SearchBy = SearchOptions.SearchOptionsType.Url
                    sharePointExportPath = CStr(IIf(TaskSettings.FileOptions.ExportPhysicalFile, Me.DestinationPathTextBox.Text.Trim(), String.Empty))
                    AddSharepointObjectToGrid(Nothing, ResourceManager.AddToolTipMessage)
                    Me.URLTextBox.Text = ""
                    EnableRemoveAllButton()
                Else
                    Me.AddButton.Enabled = False
                End If
            End If

        End Sub

#End Region

    End Class


End Namespace
