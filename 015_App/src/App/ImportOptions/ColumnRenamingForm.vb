' Lets the user build a list of column renamings. Each row pairs a column name with an alternate
' name, and the list starts as a copy of the rows the caller passes in. The TaskSettings given to
' the constructor choose the input mode. When metadata columns are exported with new column names,
' the column is picked from a combo box filled from the incoming rows and the settings' metadata
' columns; otherwise it is typed into a text box. Add validates the inputs, then either replaces a
' row whose name matches or appends a new one. OK hands the list view's items to the caller
' through ListViewItems.
Imports Pelvera.SPListX.Exporting.Model
Imports App.Strings
Namespace App.ImportOptions
Partial Public Class ColumnRenamingForm : Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Kept from the constructor so the Shown handler can check the metadata export mode again.
    ''' </summary>
    Private currentSettings As TaskSettings
    ''' <summary>
    ''' Reset and set by CheckForDuplicate on every call; only that function reads it.
    ''' </summary>
    Private isItemExists As Boolean
    Public Sub New()
        MyBase.New()
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Constructor with the list view items and TaskSettings as arguments.
    ''' </summary>
    Public Sub New(ByVal value As ListView.ListViewItemCollection, ByVal settingsValue As TaskSettings)
        ' Me.New runs InitializeComponent first, so the controls exist before their visibility is
        ' set below.
        Me.New()
        Try
            currentSettings = settingsValue
            ' The visibility set here acts as the mode flag for the rest of the form: later
            ' methods test ColumnNameTextBox.Visible or SelectedColumnsComboBox.Visible rather
            ' than the settings.
            If settingsValue.Metadata.ExportMetadataColumns = MetadataOptions.ExportMetadataColumnsOptions.WithNewColumnNames Then
                ColumnNameTextBox.Visible = False
                SelectedColumnsComboBox.Visible = True
                'Showing all the available column in the combobox.
                FetchColumns(value)
                'Selecting all the currently selected column in the combobox.
                SelectingMetadataColumns(settingsValue)

            Else
                ColumnNameTextBox.Visible = True
                SelectedColumnsComboBox.Visible = False
            End If
            ColumnRenamingListView.BeginUpdate()
            For Each valueItem As ListViewItem In value
                ' Clones are added because a ListViewItem can belong to only one ListView at a
                ' time. Edits made here also leave the caller's collection unchanged.
                ColumnRenamingListView.Items.Add(valueItem.Clone)
            Next
            ' With at least one row, the list is activated and its first row is marked focused, so
            ' Remove has a FocusedItem to act on before any click. Keyboard focus then moves to
            ' the name box.
            If ColumnRenamingListView.Items.Count > 0 Then
                ColumnRenamingListView.Select()
                ColumnRenamingListView.Items.Item(0).Focused = True
                ColumnNameTextBox.Focus()
            End If

        Catch ex As Exception
            ' A failure during setup is only logged, and the form keeps whatever was loaded before
            ' the error.
            Logging.ErrorLogger.GetErrorLogWriter.WriteToLog("CopyColumnListRenamingForm", "Initialization", ex.Message)
        Finally
            ColumnRenamingListView.EndUpdate()
        End Try

    End Sub
    ''' <summary>
    ''' Gets or sets ListViewItemsCollection.
    ''' </summary>
    Public Property ListViewItems() As ListView.ListViewItemCollection
    ''' <summary>
    ''' Shows the selected item values.
    ''' </summary>
    Private Sub ColumnRenamingListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnRenamingListView.SelectedIndexChanged
        ' Buttons are refreshed first. When several rows are selected, the loop leaves the inputs
        ' showing the last one; subitem 1 holds the alternate name written by AddToListView.
        EnableButtons()
        Dim index As Integer
        For Each index In Me.ColumnRenamingListView.SelectedIndices
            If Me.ColumnNameTextBox.Visible Then
                Me.ColumnNameTextBox.Text = Me.ColumnRenamingListView.Items.Item(index).Text
            Else
                Me.SelectedColumnsComboBox.SelectedItem = Me.ColumnRenamingListView.Items.Item(index).Text
            End If
            Me.AlternateColumnTextBox.Text = Me.ColumnRenamingListView.Items.Item(index).SubItems(1).Text
        Next
    End Sub


    Private Sub ColumnRenamingForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'Enable or disable the buttons.
        If Me.currentSettings.Metadata.ExportMetadataColumns <> MetadataOptions.ExportMetadataColumnsOptions.WithNewColumnNames Then
            Me.AddButton.Enabled = False
        End If
        EnableButtons()
    End Sub

#Region "Helper Methods"
    ''' <summary>
    ''' Handles the text changed event of the old name textbox.
    ''' </summary>
    Private Sub ColumnNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColumnNameTextBox.TextChanged
        ' Only an empty string disables Add. Whitespace-only text still enables it, and
        ' ValidateInput then rejects it after trimming.
        AddButton.Enabled = Not "" = ColumnNameTextBox.Text
        ' The alternate name is prefilled with the typed name. For example, typing "Status" gives
        ' "Status" to "Status" unless the alternate box is edited afterwards.
        AlternateColumnTextBox.Text = ColumnNameTextBox.Text
    End Sub


    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Try
            ' The inputs are cleared only after validation passes, so on failure the typed text
            ' stays for correction.
            If ValidateInput() Then
                If Not CheckForDuplicate() Then
                    'Inserts the new item to the listview if it doesn't already exists
                    AddToListView()
                End If
                ColumnNameTextBox.Text = ""
                AlternateColumnTextBox.Text = ""
                ColumnNameTextBox.Focus()
                'Enables or Disables the Buttons
                EnableButtons()
            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetErrorLogWriter.WriteToLog("CopyColumnListRenamingForm", "Add Button Click", ex.Message)
        End Try
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        RemoveItem()
    End Sub

    Private Sub RemoveAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        ' Only the name box is cleared; the alternate box keeps its text.
        ColumnRenamingListView.Items.Clear()
        ColumnNameTextBox.Text = ""
        'Disables the buttons
        EnableButtons()
    End Sub
    ''' <summary>
    ''' The property refers to the list view's own collection, not a copy. Nothing in this handler
    ''' closes the form.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        'listviewitems is a public property that returns the content in Source listview.
        ListViewItems = Me.ColumnRenamingListView.Items
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        ' Closing this way leaves ListViewItems unset unless OK was clicked before.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the text fields.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim isInputValid As Boolean = False
        ' Checks run in order: both fields empty, then name empty, then alternate empty. The first
        ' two apply only in typed-name mode, so in combo mode only the alternate name is required.
        ' For example, name "  " with alternate "New" shows the second message.
        If String.IsNullOrEmpty(Me.ColumnNameTextBox.Text.Trim()) And String.IsNullOrEmpty(Me.AlternateColumnTextBox.Text.Trim()) And Me.ColumnNameTextBox.Visible Then
            MessageBox.Show(StringTable.euf(), Logging.ErrorLogger.GetErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf String.IsNullOrEmpty(Me.ColumnNameTextBox.Text.Trim()) And Me.ColumnNameTextBox.Visible Then
            MessageBox.Show(StringTable.eug(), Logging.ErrorLogger.GetErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf String.IsNullOrEmpty(Me.AlternateColumnTextBox.Text.Trim()) Then
            MessageBox.Show(StringTable.euh(), Logging.ErrorLogger.GetErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            isInputValid = True
        End If
        Return isInputValid
    End Function

    ''' <summary>
    ''' Adds the item values to the listview.
    ''' </summary>
    Private Sub AddToListView()
        ' The text comes from whichever input is visible, trimmed. The alternate name goes into
        ' subitem 1, which the SelectedIndexChanged handler reads back.
        Dim newItem As New ListViewItem
        If Me.ColumnNameTextBox.Visible Then
            newItem.Text = ColumnNameTextBox.Text.Trim()
        Else
            newItem.Text = Me.SelectedColumnsComboBox.Text.Trim()
        End If
        newItem.SubItems.Add(AlternateColumnTextBox.Text.Trim())
        ' Appends the single new row at the end of the list.
        Me.ColumnRenamingListView.Items.AddRange(New ListViewItem() {newItem})
    End Sub

    ''' <summary>
    ''' Replaces the given item with the current input values at the same position.
    ''' </summary>
    Private Sub UpdateListViewItem(ByVal item As ListViewItem)
        ' The index is captured before Remove, because an item no longer in a ListView reports
        ' Index -1.
        Dim currentPosition As Integer = item.Index
        Me.ColumnRenamingListView.Items.Remove(item)
        Dim newItem As New ListViewItem
        If Me.ColumnNameTextBox.Visible Then
            newItem.Text = ColumnNameTextBox.Text.Trim()
        Else
            newItem.Text = Me.SelectedColumnsComboBox.Text.Trim()
        End If
        newItem.SubItems.Add(AlternateColumnTextBox.Text.Trim())
        ' A fresh item is inserted at the old position, so row order is kept and the old item is
        ' dropped.
        Me.ColumnRenamingListView.Items.Insert(currentPosition, newItem)
    End Sub
    ''' <summary>
    ''' Removes the selected item from the listview.
    ''' </summary>
    Private Sub RemoveItem()
        If Me.ColumnRenamingListView.Items.Count > 0 Then
            ' Only the focused item is removed, so when several rows are selected, just the
            ' focused one goes.
            If Not ColumnRenamingListView.FocusedItem Is Nothing Then
                Dim lw As ListViewItem = CType(Me.ColumnRenamingListView.FocusedItem, ListViewItem)
                lw.Remove()
                ColumnNameTextBox.Text = ""
            End If
        End If
        EnableButtons()
    End Sub
    ''' <summary>
    ''' Checks the listview for an item with the same column name and updates it if found.
    ''' </summary>
    Private Function CheckForDuplicate() As Boolean
        isItemExists = False
        For Each item As ListViewItem In Me.ColumnRenamingListView.Items
            ' Both sides are trimmed and compared ignoring case, so " status" matches "Status".
            ' Each test applies only when its input is visible.
            If String.Equals(item.Text.Trim(), Me.ColumnNameTextBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) And Me.ColumnNameTextBox.Visible Then
                UpdateListViewItem(item)
                isItemExists = True
                ' Leaving right after the update matters: UpdateListViewItem has just removed and
                ' inserted items in the collection being looped over, and only the first match is
                ' replaced.
                Exit For
            End If
            If String.Equals(item.Text.Trim(), Me.SelectedColumnsComboBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) And Me.SelectedColumnsComboBox.Visible Then
                UpdateListViewItem(item)
                isItemExists = True
                Exit For
            End If
        Next
        Return isItemExists
    End Function
    ''' <summary>
    ''' Enables or Disables the buttons.
    ''' </summary>
    Private Sub EnableButtons()
        ' Both remove buttons depend only on whether any row exists, not on the selection.
        RemoveAllButton.Enabled = Me.ColumnRenamingListView.Items.Count > 0
        RemoveButton.Enabled = Me.ColumnRenamingListView.Items.Count > 0
    End Sub
    ''' <summary>
    ''' Sets the items to the combobox.
    ''' </summary>
    Private Sub FetchColumns(ByVal lists As ListView.ListViewItemCollection)
        For Each item As ListViewItem In lists
            ' Rows named "Title" or "ID", in any case, are kept out of the combo's choices.
            If Not String.Equals("Title", item.Text, StringComparison.InvariantCultureIgnoreCase) And Not String.Equals("ID", item.Text, StringComparison.InvariantCultureIgnoreCase) Then
                Me.SelectedColumnsComboBox.Items.Add(item.Text)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets the values to combobox.
    ''' </summary>
    Private Sub SelectingMetadataColumns(ByVal settingsValue As TaskSettings)
        ' Metadata columns from the settings are added only when not already listed, using a
        ' case-insensitive match.
        For Each selectedColumns As String In settingsValue.Metadata.MetadataColumns
            If Not SelectedColumnsContains(selectedColumns) Then
                Me.SelectedColumnsComboBox.Items.Add(selectedColumns)
            End If
        Next
        ' Preselects the first entry: the first incoming row other than Title or ID if there is
        ' one, otherwise the first metadata column.
        SelectedColumnsComboBox.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Checks the combobox for matching item.
    ''' </summary>
    Private Function SelectedColumnsContains(ByVal value As String)
        Dim isFound As Boolean = False
        ' A linear case-insensitive scan that stops at the first match.
        For Each item As String In SelectedColumnsComboBox.Items
            If String.Equals(item, value, StringComparison.InvariantCultureIgnoreCase) Then
                isFound = True
                Exit For
            End If
        Next
        Return isFound
    End Function
#End Region

End Class
End Namespace
