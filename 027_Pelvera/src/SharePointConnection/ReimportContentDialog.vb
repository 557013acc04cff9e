' Shows the items of an import content source in a grid, lets the user tick which ones to
' reimport, and writes every row's tick back to the source's reimport manager when OK is pressed.
' When the form is shown, Form_Load starts the process status updater with the process name "",
' and the ProcessStart handler runs Fill for that name. Fill builds the columns and adds one row
' per DataTable row through Invoke, checking m_IsCancelled after each row. The process name given
' to the constructor picks the row layout: "Documents" gives a short row, and any other name gives
' a full file row. The status icon is built once in the constructor, shared by all rows, and its
' native handle is freed when the form is disposed.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Namespace SharePointConnection
''' <summary>
''' This class is used to reimport result
''' </summary>
''' <remarks></remarks>
Friend Class ReimportContentDialog
    Inherits Form
#Region "Winform Region"
    ''' <summary>
    ''' The process name stored here later decides which row layout Fill uses. The icon is built
    ''' once so every row whose size is above zero can show the same instance.
    ''' </summary>
    Public Sub New(ByVal strProcessName As String, ByVal currentPackage As ImportModel.ContentSource, ByVal strTitle As String)
        InitializeComponent()
        m_strCurrentProcessName = strProcessName
        CurrentModel = currentPackage
        TitleLabel.Text = strTitle
        m_fileStatusIcon = GetFileStatusIcon()
    End Sub

    Private Sub Fill()
        ' The table is fetched before the Try, so the Finally that disposes it only runs once a
        ' table exists.
        Dim reimportContent As DataTable = CurrentModel.GetReimportManager().GetReimportContent()
        Try
            ' CreateCells fills cells by position, so the order of these calls is the order the
            ' value arrays below must follow. The hidden ItemId and token columns carry keys that
            ' UpdateFlagCheckedConfirmation reads back by name.
            AddColumnToGrid(ReimportContentGridView, ItemImportIdColumnName, ItemImportIdHeaderText, ColumnType.Normal, True)
            AddColumnToGrid(ReimportContentGridView, ItemIdColumnName, "", ColumnType.Normal, False)
            AddColumnToGrid(ReimportContentGridView, ItemImportCheckedColumnName, "", ColumnType.Checked, True)
            ' The image column takes its name from the same constant that selects the Documents
            ' layout, and BindNewRowToGridView centres it by that name.
            AddColumnToGrid(ReimportContentGridView, AllItemsFrom_Table_Load_Metadata, "", ColumnType.Image, True)
            AddColumnToGrid(ReimportContentGridView, ItemDataRowColumnName, ItemDataRowHeaderText, ColumnType.Normal, True)
            AddColumnToGrid(ReimportContentGridView, ItemImportTokenNameColumnName, "", ColumnType.Normal, False)
            AddColumnToGrid(ReimportContentGridView, FileNameColumnName, FileNameHeaderText, ColumnType.Normal, True)
            AddColumnToGrid(ReimportContentGridView, ItemImportCheckFileSizeColumnName, ItemImportCheckFileSizeColumnName, ColumnType.Normal, True)
            AddColumnToGrid(ReimportContentGridView, ItemImportStatusColumnName, ItemImportStatusColumnName, ColumnType.Normal, True)
            AddColumnToGrid(ReimportContentGridView, SizeColumnName, SizeColumnName, ColumnType.Normal, True)
            AddColumnToGrid(ReimportContentGridView, ItemImportCheckModifiedColumnName, ItemImportCheckModifiedHeaderText, ColumnType.Normal, True)
            AddColumnToGrid(ReimportContentGridView, ModifiedByColumnName, ModifiedByColumnName, ColumnType.Normal, True)
            ' Each Begin call here has its End call and a cleared target handle in the Finally, so
            ' both run even when a column or row throws.
            AppEnvironmentHost.GridNativeHelper.SetTargetHandle(ReimportContentGridView.Handle)
            AppEnvironmentHost.GridNativeHelper.BeginItemLoading(ReimportContentGridView)
            ' Cancelling is switched off in ProcessStart and turned on only here, after the
            ' columns exist.
            processStatusUpdater.CanCancel = (True)
            Dim count As Integer = CInt(0)
            Dim maxCount As Integer = CInt(reimportContent.Rows.Count)
            ' These are declared outside the loop, so a value that a row does not overwrite
            ' carries over from the previous row.
            Dim dataSourceId As String = String.Empty
            Dim isChecked As String = String.Empty
            Dim itemId As String = String.Empty
            Dim itemToken As String = String.Empty
            Dim docmark As String = String.Empty
            Dim fileName As String = String.Empty
            Dim itemStatus As String = String.Empty
            Dim fileSize As String = String.Empty
            Dim extension As String = String.Empty
            Dim itemStatusIcon As String = String.Empty
            Dim modifiedBy As String = String.Empty
            Dim imageIn As Boolean = False
            If maxCount > 0 Then
                For Each row As DataRow In reimportContent.Rows
                    Try
                        ' Documents layout: the ItemDataRow column is hidden, and this is repeated
                        ' for every row.
                        If m_strCurrentProcessName = AllItemsFrom_Table_Load_Metadata Then
                            Me.ReimportContentGridView.Columns(ItemDataRowColumnName).Visible = False
                            'Note: This change is for Implicit conversion from DBNull to 'Integer' is not allowed
                            If (Not row(ItemImportIdColumnName) Is DBNull.Value) Then
                                Dim importId As String = CStr(row(ItemImportIdColumnName))
                                Dim nbr As Integer = 0
                                ' The TryParse result is ignored, so a non-numeric id leaves nbr
                                ' at 0: "12" shows as 12 and "A7" as 0. When the id is DBNull this
                                ' block is skipped and dataSourceId keeps the previous row's
                                ' value, or the empty string for the first row.
                                Integer.TryParse(importId, nbr)
                                dataSourceId = CStr(nbr)
                            End If
                            ' A missing tick counts as ticked. DBNull becomes True, then the
                            ' string "True", which is the text form Boolean.Parse reads back in
                            ' the Count functions and in UpdateFlagCheckedConfirmation.
                            isChecked = CStr(IIf(row(ItemImportCheckedColumnName) Is DBNull.Value, True, (row(ItemImportCheckedColumnName))))
                            ' This reads the ImportId column, not ItemId. A DBNull here throws,
                            ' and the inner Catch drops the row.
                            itemId = CStr(row(ImportIdColumnName))
                            docmark = CStr(IIf(row(ItemImportCheckDocmarkColumnName) Is DBNull.Value, "", row(ItemImportCheckDocmarkColumnName)))
                            ' Five values fill the first five columns. The "" leaves the image
                            ' column without an icon, the docmark goes into the hidden ItemDataRow
                            ' column, and the remaining cells stay without a value.
                            BindNewRowToGridView(ReimportContentGridView, New Object() {dataSourceId, itemId, isChecked, "", docmark})
                        Else
                            ' A DBNull in any of these fields makes CStr throw. The inner Catch
                            ' then logs and drops the row without counting it, and the cancel
                            ' check for that row is skipped.
                            dataSourceId = CStr(row(ItemImportIdColumnName))
                            itemId = CStr(row(ItemIdColumnName))
                            isChecked = CStr(row(ItemImportCheckedColumnName))
                            itemToken = CStr(row(ItemImportTokenNameColumnName))
                            docmark = CStr(row(ItemImportCheckDocmarkColumnName))
                            fileName = CStr(row(FileNameColumnName))
                            fileSize = CStr(row(ItemImportCheckFileSizeColumnName))
                            itemStatus = CStr(row(ItemImportStatusColumnName))
                            extension = CStr(row(ItemImportCheckFileExtensionColumnName))
                            itemStatusIcon = CStr(row(ItemImportStatusColumnName))
                            modifiedBy = CStr(row(ModifiedByColumnName))
                            ' The size is parsed with the current culture. "2048" shows the icon,
                            ' while "0" or a negative size gives Nothing, which draws blank. A
                            ' non-numeric size throws, and the row is dropped.
                            imageIn = Double.Parse(fileSize) > 0
                            ' These twelve values map one to one, by position, onto the twelve
                            ' columns added above.
                            BindNewRowToGridView(ReimportContentGridView, New Object() {dataSourceId, itemId, isChecked, IIf(imageIn, m_fileStatusIcon, Nothing), docmark, itemToken, fileName, fileSize, itemStatus, extension, itemStatusIcon, modifiedBy})
                        End If
                        ' Only rows that bound are counted, so dropped rows keep the running
                        ' percentage below 100 until the final update.
                        count = count + 1
                        ' The / operator is floating division here. With 3 rows, the first row
                        ' gives 33.3, which CInt makes 33, and the second gives 66.7, which
                        ' becomes 67.
                        processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.UpdatingInitializeDescription(), CInt(count / maxCount * 100))
                        ' Cancel is checked after each counted row. Rows already added stay in the
                        ' grid.
                        If m_IsCancelled Then Exit For
                    Catch ex As Exception
                        ' A failure in one row is logged, and the loop goes on with the next row.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TITLE, Creating_Table_Reimport_Content, ex.Message)
                    End Try
                Next
            Else
                ' With no data, a single placeholder row is added. Its three values land by
                ' position in the first three columns.
                BindNewRowToGridView(ReimportContentGridView, New Object() {False, "", TaskWizard.UiText.NoResultMessage()})
            End If
            ' 100 is sent after the loop whether it finished, was cancelled or dropped rows.
            processStatusUpdater.OnProcessStatusUpdate(TaskWizard.UiText.UpdatingInitializeDescription(), 100)

        Catch ex As Exception
            ' This catches failures outside the row loop, such as while adding columns. Rows added
            ' so far remain.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TITLE, Creating_Table_Reimport_Content, ex.Message)
        Finally
            AppEnvironmentHost.GridNativeHelper.EndItemLoading(ReimportContentGridView)
            AppEnvironmentHost.GridNativeHelper.SetTargetHandle(IntPtr.Zero)
            If Not reimportContent Is Nothing Then
                reimportContent.Dispose()
                reimportContent = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Every row is sent, ticked or not, so unticked items are updated too. The first row that
    ''' fails stops the loop, and later rows are not updated: the failure is logged and shown, and
    ''' False is returned so that OK keeps the dialog open.
    ''' </summary>
    Private Function UpdateFlagCheckedConfirmation() As Boolean
        Try
            For Each row As DataGridViewRow In ReimportContentGridView.Rows
                ' Cells are read by name, so column order does not matter here. ToString gives
                ' "True" or "False" whether the tick cell holds the string or a Boolean. A cell
                ' with no value makes ToString throw, which ends the loop through the Catch.
                CurrentModel.GetReimportManager().UpdateReimportContentItemConfirmation(Boolean.Parse(row.Cells(ItemImportCheckedColumnName).Value.ToString), row.Cells(ItemIdColumnName).Value.ToString, row.Cells(ItemImportTokenNameColumnName).Value.ToString, row.Cells(ItemDataRowColumnName).Value.ToString)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TITLE, Updating_Item_Import_Checked, ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
        Return True
    End Function

    Private Function CountSelectedItems() As Boolean
        Dim countItemSelected As Integer = CInt(0)
        Dim isSelected As Boolean = False
        Try
            ' Sorting column 0 (ItemImportId) in descending order changes the order shown and the
            ' order UpdateFlagCheckedConfirmation later walks. The cells hold strings, so the sort
            ' is textual: ids "9", "10" and "2" come out as "9", "2", "10".
            Me.ReimportContentGridView.Sort(Me.ReimportContentGridView.Columns(0), System.ComponentModel.ListSortDirection.Descending)
            For Each row As DataGridViewRow In ReimportContentGridView.Rows
                ' The loop stops at the first ticked row, so the counter never passes 1 and the
                ' result only says whether any row is ticked. An empty grid gives False. A parse
                ' failure is logged and also gives False, so OK then shows the select message.
                If Boolean.Parse(row.Cells(ItemImportCheckedColumnName).Value.ToString) Then
                    countItemSelected = countItemSelected + 1
                    Exit For
                End If
            Next
            isSelected = countItemSelected > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TITLE, Checkeditem, ex.Message)
        End Try
        Return isSelected
    End Function

    ''' <summary>
    ''' Count number un checked item at table reimport
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CountNotSelectedItems() As Boolean
        Dim countItemUnSelected As Integer = CInt(0)
        Dim isUnSelected As Boolean = False
        Try
            For Each row As DataGridViewRow In ReimportContentGridView.Rows
                ' The result is True when any row is unticked. An empty grid or a parse failure
                ' gives False.
                If Not Boolean.Parse(row.Cells(ItemImportCheckedColumnName).Value.ToString) Then
                    countItemUnSelected = countItemUnSelected + 1
                    Exit For
                End If
            Next
            isUnSelected = countItemUnSelected > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TITLE, Checkeditem, ex.Message)
        End Try
        Return isUnSelected
    End Function

    ''' <summary>
    ''' Get image to display on special column
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFileStatusIcon() As Icon
        Dim icon As Icon = Nothing
        ' This is the system small icon size, for example 16 by 16 at default scaling.
        Dim iconSize As Size = System.Windows.Forms.SystemInformation.SmallIconSize
        Dim bitmap As Bitmap = New Bitmap(iconSize.Width, iconSize.Height)
        Using g As Graphics = Graphics.FromImage(bitmap)
            Dim image As Bitmap = My.Resources.ITAGNDA
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic

            ' The resource image is scaled with bicubic interpolation to fill the whole icon
            ' square.
            g.DrawImage(image, New Rectangle(Point.Empty, iconSize))
        End Using
        ' GetHicon creates a native icon handle separate from the bitmap, so the bitmap can be
        ' disposed right after. Icon.FromHandle wraps the handle without owning it, which is why
        ' the Disposed handler calls DestroyIcon.
        Dim hIcon As IntPtr = bitmap.GetHicon
        bitmap.Dispose()
        icon = icon.FromHandle(hIcon)
        Return icon
    End Function

    ''' <summary>
    ''' This frees the handle created by GetHicon.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Private Sub ReimportContentDialog_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Disposed
        If m_fileStatusIcon IsNot Nothing Then
            ' The handle is read before Dispose, because the Icon no longer exposes it afterwards.
            Dim hIcon As IntPtr = m_fileStatusIcon.Handle
            m_fileStatusIcon.Dispose()
            Try
                DestroyIcon(hIcon)
            Catch ex As DllNotFoundException
                ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
            Catch ex As EntryPointNotFoundException
            End Try
            ' Clearing the field means the release runs at most once for this icon.
            m_fileStatusIcon = Nothing
        End If
    End Sub

#End Region
#Region "Private Member"
    ''' <summary>
    ''' Represents column types in grid.
    ''' </summary>
    Public Enum ColumnType
        ''' <summary>
        ''' Normal makes a text column. Checked makes a checkbox column and Image makes an icon
        ''' column, both fixed at 30 px.
        ''' </summary>
        Normal
        Checked
        Image
    End Enum
#End Region

#Region "Keys Const"

    'Reimport Content
    Private Const ItemImportCheckedColumnName As String = "ItemImportChecked"
    Private Const ItemDataRowColumnName As String = "ItemDataRow"
    Private Const ItemDataRowHeaderText As String = "Data Item"
    Private Const ItemImportIdColumnName As String = "ItemImportId"
    Private Const ItemImportIdHeaderText As String = "Id"
    Private Const ItemIdColumnName As String = "ItemId"
    Private Const ImportIdColumnName As String = "ImportId"
    Private Const FileNameColumnName As String = "FileName"
    Private Const FileNameHeaderText As String = "File Name"
    Private Const ItemImportCheckDocmarkColumnName As String = "ItemDocmark"
    Private Const ItemImportCheckFileExtensionColumnName As String = "Extension"
    Private Const ItemImportCheckFileSizeColumnName As String = "FileSize"
    Private Const SizeColumnName As String = "Size"
    Private Const ItemImportCheckModifiedColumnName As String = "ModifiedOn"
    Private Const ItemImportCheckModifiedHeaderText As String = "Last Modified"
    ''' <summary>
    ''' The token column is named "ModifiedBy", while ModifiedByColumnName is "Modified By" with a
    ''' space. Both DataRow and grid lookups use these names, so the two must stay different.
    ''' </summary>
    Private Const ItemImportTokenNameColumnName As String = "ModifiedBy"
    Private Const ModifiedByColumnName As String = "Modified By"
    Private Const ItemImportStatusColumnName As String = "Status"
    ''' <summary>
    ''' This value is both the process name that selects the Documents layout and the name of the
    ''' image column.
    ''' </summary>
    Private Const AllItemsFrom_Table_Load_Metadata As String = "Documents"

    Private Const [TITLE] As String = "[ReimportForm]"
    Private Const [Creating_Table_Reimport_Content] As String = "[Creating Table Reimport Content]"
#End Region
#Region "Default Message Const"
    Private Const [Checkeditem] As String = "[Checkeditem]"
    Private Const Message_SelectItem As String = "You haven't selected any item to reimport."
    Private Const [Updating_Item_Import_Checked] As String = "[Updating Item Import Checked]"

#End Region
    ''' <summary>
    ''' Fill compares this with "Documents" to choose the row layout.
    ''' </summary>
    Private m_strCurrentProcessName As String = ""
    Private m_strCheckType As String = ""
    Private m_folderTWithItems As Boolean = False
    Private CurrentModel As ImportModel.ContentSource = Nothing
    Private m_fileStatusIcon As Icon = Nothing
    ''' <summary>
    ''' WithEvents wires the ProcessStart and ProcessCancel handlers below.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.NewThread)
    Private countProcessedItems As Integer
    Private itemPerPage As Integer
    ''' <summary>
    ''' The cancel handler sets this, ProcessStart resets it, and the Fill loop reads it.
    ''' </summary>
    Private m_IsCancelled As Boolean = False

#Region "Grid Control Region"
    ''' <summary>
    ''' Try to bind data to gridview
    ''' </summary>
    ''' <param name="contentGridView">The grid to bind data to</param>
    ''' <param name="cells">The values to add new row</param>
    ''' <remarks></remarks>
    Private Sub BindNewRowToGridView(ByVal contentGridView As DataGridView, ByVal cells As Object(), Optional ByVal rowTagValue As String = "White", Optional ByVal isBold As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft)
        Dim row As New DataGridViewRow()
        ' CreateCells assigns the values to cells in column order. Any cells past the end of the
        ' array are left without a value.
        row.CreateCells(contentGridView, cells)
        If isBold Then
            row.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
        End If

        'Center align image
        If contentGridView.Columns.Contains(AllItemsFrom_Table_Load_Metadata) Then
            Dim imageColumnIndex As Object = contentGridView.Columns(AllItemsFrom_Table_Load_Metadata).Index
            ' The image cell is centred by column name, so the layout of the values does not
            ' affect it.
            row.Cells.Item(imageColumnIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        End If

        row.DefaultCellStyle.Alignment = alignment
        ' Invoke runs Rows.Add on the thread that owns the grid and waits for it, so Fill may be
        ' called from any thread. The grid's handle must already exist, or Invoke throws.
        contentGridView.Invoke(New AddRowHandler(AddressOf contentGridView.Rows.Add), row)
    End Sub

    Private Sub ClearData(ByVal contentGridView As DataGridView)
        ' Clearing goes through Invoke on the grid's thread, the same way as adding.
        contentGridView.Invoke(New ClearRowsHandler(AddressOf contentGridView.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Add new column to grid
    ''' </summary>
    ''' <param name="contentGridView">the grid to add column</param>
    ''' <param name="colName">column name to bind data;</param>
    ''' <param name="headerText">column header</param>
    ''' <param name="colType">indicate the column type</param>
    ''' <remarks></remarks>
    Private Sub AddColumnToGrid(ByVal contentGridView As DataGridView, ByVal colName As String, ByVal headerText As String, ByVal colType As ColumnType, Optional ByVal isVisible As Boolean = True)
        Dim newColumn As New DataGridViewColumn()
        If colType = ColumnType.Checked Then
            newColumn.CellTemplate = New DataGridViewCheckBoxCell()
            ' A Nothing NullValue makes a cell without a value draw empty instead of a default
            ' check or image glyph.
            newColumn.DefaultCellStyle.NullValue = Nothing
            newColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            newColumn.Resizable = DataGridViewTriState.False
            newColumn.Width = 30
        ElseIf colType = ColumnType.Image Then
            Dim imageCell As New DataGridViewImageCell()
            ' ValueIsIcon is set because these cells receive an Icon (m_fileStatusIcon), not a
            ' Bitmap.
            imageCell.ValueIsIcon = True
            newColumn.CellTemplate = imageCell
            newColumn.DefaultCellStyle.NullValue = Nothing
            newColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            newColumn.Resizable = DataGridViewTriState.False
            newColumn.Width = 30
        Else
            newColumn.CellTemplate = New DataGridViewTextBoxCell()
        End If
        ' AutoSizeMode None keeps the widths set later in Form_Load.
        newColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        newColumn.Name = colName
        newColumn.HeaderText = headerText
        newColumn.Visible = isVisible
        Dim columnIndex As Integer = CInt(contentGridView.Invoke(New AddColumnHandler(AddressOf contentGridView.Columns.Add), newColumn))
    End Sub

    ''' <summary>
    ''' These delegate types give Invoke a concrete signature. AddColumnHandler matches
    ''' Columns.Add(DataGridViewColumn), AddRowHandler matches the Rows.Add(DataGridViewRow)
    ''' overload, and ClearRowsHandler matches Rows.Clear.
    ''' </summary>
    Private Delegate Function AddColumnHandler(ByVal column As DataGridViewColumn) As Integer
    Private Delegate Sub ActionHandler()
    Private Delegate Sub GridActionHandler(ByVal contentGridView As DataGridView)
    Private Delegate Sub ClearRowsHandler()
    Private Delegate Function AddRowHandler(ByVal row As DataGridViewRow) As Integer
#End Region

    ''' <summary>
    ''' At least one row must be ticked. The flags are written before the dialog closes with OK; if
    ''' writing them fails, the dialog stays open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        ' CountSelectedItems also re-sorts the grid, so the flags are sent in descending id text
        ' order.
        If CountSelectedItems() Then
            If Not UpdateFlagCheckedConfirmation() Then Return
            ' DialogResult is set before Close so the caller sees OK.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(Message_SelectItem, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        ' Cancelling writes no flags.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' This handles Shown, not Load, so it runs once the form is visible and the grid's handle
    ''' exists for Invoke.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' And does not short-circuit, so the cast to ConfigurationSource and GetSourceName run
        ' even when CanMoveItem is False, and the cast throws if the model is not of that type.
        ' The button is hidden when moving is not allowed or the source name is "Documents".
        MoveOptionButton.Visible = (CurrentModel.CanMoveItem() And Not (CType(CurrentModel, AppEnvironmentHost.ConfigurationSource).GetSourceName() = AllItemsFrom_Table_Load_Metadata))
        ' The empty process name matches Case "" in ProcessStart, the only name that runs Fill.
        processStatusUpdater.StartProcess(Me, "", Nothing)

        ' Columns are looked up by the names Fill gave them. The width of 40 replaces the 30 set
        ' in AddColumnToGrid.
        ReimportContentGridView.Columns(ItemImportIdColumnName).Width = CInt(50)
        ReimportContentGridView.Columns(ItemImportCheckedColumnName).Width = CInt(40)
        ReimportContentGridView.Columns(ItemImportStatusColumnName).Width = CInt(40)
        ReimportContentGridView.Columns(ItemDataRowColumnName).Width = CInt(160)

        ReimportContentGridView.Columns(ItemImportCheckedColumnName).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ReimportContentGridView.Columns(ItemImportStatusColumnName).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' The box is ticked when no row is unticked, including an empty grid. Changing Checked
        ' raises the CheckedChanged handler below.
        SelectAllCheckBox.Checked = Not CountNotSelectedItems()
    End Sub

    Private Sub MoveOptionButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveOptionButton.Click
        ' The move dialog is shown modally with the same model, and nothing is read back from it.
        Dim moveOptionDialog As New MoveFilesForm(CurrentModel)
        moveOptionDialog.ShowDialog()
    End Sub

    Private Sub CheckingContentGridView_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ReimportContentGridView.CellMouseMove
        Try
            ' A ColumnIndex of -1 is the row header column, which is skipped.
            If e.ColumnIndex <> -1 Then
                Dim column As DataGridViewColumn = ReimportContentGridView.Columns(e.ColumnIndex)
                ' Over the header row RowIndex is -1, so the Rows lookup throws, and the Catch
                ' logs it without changing the cursor.
                Dim cell As DataGridViewCell = ReimportContentGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
                If column.CellType Is GetType(DataGridViewImageCell) Then
                    If Not cell.Value Is Nothing Then
                        ' Location is relative to the cell, and (0,0) counts as empty, so the
                        ' top-left pixel does not show the hand.
                        If Not e.Location.IsEmpty Then
                            ReimportContentGridView.Cursor = Cursors.Hand
                            Return
                        End If
                    End If
                End If

                ' Any other cell resets the cursor.
                ReimportContentGridView.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.UiText.GridMouseMoveLogTitle(), "Handle header text changing mouse over header.", ex.Message)
        End Try
    End Sub

    Private Sub SelectAllCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllCheckBox.CheckedChanged
        If SelectAllCheckBox.Checked Then
            For Each row As DataGridViewRow In ReimportContentGridView.Rows
                ' The string "True" matches the strings Fill stores and that Boolean.Parse reads.
                row.Cells(ItemImportCheckedColumnName).Value = "True"
            Next
        Else
            ' Unticking the box clears all ticks only when every row is ticked. For example, with
            ' rows ticked, unticked, ticked, unticking leaves them as they are.
            If Not CountNotSelectedItems() Then
                For Each row As DataGridViewRow In ReimportContentGridView.Rows
                    row.Cells(ItemImportCheckedColumnName).Value = "False"
                Next
            End If
        End If
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' The flag is reset at each start so an earlier cancel does not stop a new fill.
        m_IsCancelled = False
        ' Cancelling stays off until Fill has added the columns.
        processStatusUpdater.CanCancel = (False)
        Dim processName As String = e.ProcessName
        Select Case processName
            ' Only "", the name Form_Load passes, runs Fill; any other name does nothing.
            Case ""
                Fill()
        End Select
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Fill reads this flag after each counted row, so the cancel takes effect between rows.
        m_IsCancelled = True
        e.Cancel = False
    End Sub

End Class
End Namespace
