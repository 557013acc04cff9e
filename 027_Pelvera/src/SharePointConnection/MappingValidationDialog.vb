' Loads rows from the configured content source into a table and lists each row's file-name value
' as a checkable item. It also fills a combo box with the metadata and formula columns that the
' mapping settings map. Choosing a column filters the item list by whether each path exists as a
' directory on disk. Validating looks up each checked item's row, resolves the chosen column to
' its mapped source, and asks the result store to build the path. The grid then gets one parent
' node per item, with the store's result rows as children. Load must run first, because it fills
' the table and the master item list that the other handlers read.
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.Logging
Imports System.IO
Imports System.Linq
Namespace SharePointConnection
Public Class MappingValidationDialog

    ''' <summary>
    ''' Content source given at construction. Its providerType, read through a cast to
    ''' AppEnvironmentHost.ConfigurationSource, picks both how rows are loaded and which file column
    ''' and filter format are used ("FileName" for CSV, "File Name" otherwise).
    ''' </summary>
    Private datalinkSourceSettings As ImportModel.ContentSource
    ''' <summary>
    ''' Result store that PathCreation fills through ResultTable. The table is emptied after each
    ''' item so results don't carry over.
    ''' </summary>
    Private IClassExt As ValidationResultStore
    Private m_Processor As ValidationProcessor
    ''' <summary>
    ''' Starts as an empty table, so a providerType matching no branch in Load lists no items and no
    ''' error is raised.
    ''' </summary>
    Private m_DataTable As New DataTable
    Private mMappingSettings As MappingSettings
    Private mRows As DataRow()
    ''' <summary>
    ''' Holds the first row found for the current checked item; its columns feed the dictionary.
    ''' </summary>
    Private mRow As DataRow = Nothing
    ''' <summary>
    ''' Column name to cell value for the matched row, passed to PathCreation.
    ''' </summary>
    Private dictionary As Dictionary(Of String, Object)
    Private itemValue As String
    Private retValue As Boolean = False
    Private colname As String
    Private dt1 As DataTable
    Private ds As New DataSet()
    ''' <summary>
    ''' Last parent node added to the grid; the current item's result rows are added under it.
    ''' </summary>
    Private filecollection As New WizardFramework.RowBindingSource()
    Private hasMoreFiles As Boolean = False
    ''' <summary>
    ''' Empty until the combo box selection changes. It is compared case-insensitively against the
    ''' metadata column names and case-sensitively against formula destinations.
    ''' </summary>
    Private selectedColumn As String = String.Empty
    Private mSettings As MappingSettings
    Private dsataSet As DataSet
    Private mDataTable As DataTable
    ''' <summary>
    ''' Master list of file-name values read in Load. The combo-box handler rebuilds the visible
    ''' item list from it, so it is never filtered itself.
    ''' </summary>
    Private mError As List(Of String) = Nothing

    ''' <summary>
    ''' The list is created before InitializeComponent so that Load can append to it.
    ''' </summary>
    Sub New(ByVal source As ImportModel.ContentSource, ByVal settings As MappingSettings)
        datalinkSourceSettings = source
        mSettings = settings
        mError = New List(Of String)()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the table, the master item list and the column choices; any failure is only logged,
    ''' and nothing is shown to the user.
    ''' </summary>
    Private Sub Validator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dlsource As String = String.Empty
        Dim top As Integer
        Dim dlsourceName As String = String.Empty
        Dim metadataColumns As New List(Of String)
        top = 10

        Try

            IClassExt = New ValidationResultStore(datalinkSourceSettings)
            If DirectCast(datalinkSourceSettings, AppEnvironmentHost.ConfigurationSource).providerType = "Excel" Then
                ' Excel rows come from a cloud or a local validator. Database and CSV both go
                ' through GetValidatedData, with database/table or path/file names as arguments.
                If datalinkSourceSettings.IsDataFromCloud Then
                    m_DataTable = datalinkSourceSettings.GetExcelValidatorCloud().Loadvalue()
                Else
                    m_DataTable = datalinkSourceSettings.GetExcelValidator().Loadvalue

                End If
            ElseIf DirectCast(datalinkSourceSettings, AppEnvironmentHost.ConfigurationSource).providerType = "Database" Then
                dlsource = datalinkSourceSettings.dlDatabaseSettings.GetDatabaseName
                dlsourceName = datalinkSourceSettings.dlDatabaseSettings.GetTableName
                m_DataTable = datalinkSourceSettings.GetValidatedData(dlsource, dlsourceName)
            ElseIf DirectCast(datalinkSourceSettings, AppEnvironmentHost.ConfigurationSource).providerType = "CSV" Then
                dlsource = datalinkSourceSettings.FileLocation.GetFilePath
                dlsourceName = datalinkSourceSettings.FileLocation.GetFileName
                m_DataTable = datalinkSourceSettings.GetValidatedData(dlsource, dlsourceName)
            End If

            IClassExt.AddTable(New DataTable())

            m_Processor = New ValidationProcessor(datalinkSourceSettings)

            If (m_DataTable IsNot Nothing) Then
                If DirectCast(datalinkSourceSettings, AppEnvironmentHost.ConfigurationSource).providerType = "CSV" Then
                    For Each dr As DataRow In m_DataTable.Rows
                        ' `And` evaluates both sides, which is harmless here because
                        ' DBNull.ToString gives an empty string. Null or empty names are skipped;
                        ' duplicates are kept.
                        If ((Not IsDBNull(dr("FileName"))) And Not (String.IsNullOrEmpty(dr("FileName").ToString()))) Then
                            mError.Add(dr("FileName").ToString())
                        End If
                    Next
                Else

                    For Each dr As DataRow In m_DataTable.Rows
                        If ((Not IsDBNull(dr("File Name"))) And Not (String.IsNullOrEmpty(dr("File Name").ToString()))) Then
                            mError.Add(dr("File Name").ToString())
                        End If
                    Next
                End If

            End If
            ' Every name is listed at first; the combo-box handler narrows the list afterwards.
            ItemsListBox.Items.AddRange(mError.ToArray())

            ' Deferred queries, evaluated at each Count. Example: with {"C:\Docs",
            ' "C:\Docs\a.pdf"} where only the first exists as a directory, both counts are 1, so
            ' folder and file columns can both be offered.
            Dim validFolderPaths = From t In mError
                          Where Directory.Exists(t)
                          Select t

            Dim validFilePaths = From t In mError
                          Where Not Directory.Exists(t)
                          Select t

            ' Formula fields are matched on type case-insensitively, and their Destination names
            ' are offered after the metadata columns.
            Dim fieldCollection = From formulaValue In mSettings.ColumnMapping.Columns
                                     Where String.Equals(formulaValue.type, FORMULA_FIELD_LEBEL, StringComparison.InvariantCultureIgnoreCase)
                                  Select formulaValue.Destination

            ' A folder or file metadata column is offered only when at least one listed path is of
            ' that kind and its option is MappedColumn.
            If validFolderPaths.Count > 0 Then
                If mSettings.MetadataSettings.FolderNameOption = NameOptions.MappedColumn Then
                    metadataColumns.Add(column_FolderName)
                End If

                If mSettings.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.MappedColumn Then
                    metadataColumns.Add(column_FolderContentType)
                End If
            End If

            If validFilePaths.Count > 0 Then
                If mSettings.MetadataSettings.FileNameOption = NameOptions.MappedColumn Then
                    metadataColumns.Add(column_FileName)
                End If

                If mSettings.MetadataSettings.FileContentTypeOption = ContentTypeOptions.MappedColumn Then
                    metadataColumns.Add(column_FileContentType)
                End If
                If mSettings.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.MappedColumn Then
                    metadataColumns.Add(column_CheckInComment)
                End If
            End If


            If fieldCollection.Count > 0 Then
                metadataColumns.AddRange(fieldCollection.ToList())
            End If

            ColumnsComboBox.Items.AddRange(metadataColumns.ToArray())
            ' If no column qualifies, index 0 on an empty list throws, and control goes to the
            ' Catch below.
            ColumnsComboBox.SelectedIndex = 0

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Validator", msg008, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Runs only when allowValidate passes. It clears the grid and then adds a node tree for each
    ''' checked item whose chosen column maps to a non-empty source.
    ''' </summary>
    Private Sub Validator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidateButton.Click

        Dim val As String

        Try
            If allowValidate() Then

                If ErrorGridView.RowCount > 0 Then
                    ErrorGridView.Rows.Clear()
                End If

                For Each colResult As String In ItemsListBox.CheckedItems
                    Dim strName As New System.Text.StringBuilder()
                    itemValue = colResult

                    If DirectCast(datalinkSourceSettings, AppEnvironmentHost.ConfigurationSource).providerType = "CSV" Then
                        ' The item value is quoted by StringFormat.Quotes before being put into
                        ' the provider-specific filter format.
                        mRows = m_DataTable.Select(String.Format(CSV_EQUALS_STRING_FORMAT, Pelvera.Windows.Application.Text.StringFormat.Quotes(itemValue)))
                    Else
                        mRows = m_DataTable.Select(String.Format(EQUALS_STRING_FORMAT, Pelvera.Windows.Application.Text.StringFormat.Quotes(itemValue)))
                    End If


                    If mRows IsNot Nothing AndAlso mRows.Length <> 0 Then
                        mRow = mRows(0)
                        dictionary = New Dictionary(Of String, Object)()
                    End If

                    If mRow IsNot Nothing Then
                        For Each column As DataColumn In mRow.Table.Columns
                            dictionary.Add(column.ColumnName, mRow(column.ColumnName))
                        Next
                    End If
                    Dim mappedDestinationColumns As String = String.Empty
                    Dim targetValue As String = String.Empty

                    ' Metadata columns resolve to names held in MetadataSettings. Any other choice
                    ' is treated as a formula destination and resolved to its mapped Source.
                    If String.Equals(selectedColumn, column_FolderName, StringComparison.InvariantCultureIgnoreCase) Then
                        mappedDestinationColumns = mSettings.MetadataSettings.FolderName
                    ElseIf String.Equals(selectedColumn, column_FolderContentType, StringComparison.InvariantCultureIgnoreCase) Then
                        mappedDestinationColumns = mSettings.MetadataSettings.FolderContentType
                    ElseIf String.Equals(selectedColumn, column_FileName, StringComparison.InvariantCultureIgnoreCase) Then
                        mappedDestinationColumns = mSettings.MetadataSettings.FileName
                    ElseIf String.Equals(selectedColumn, column_FileContentType, StringComparison.InvariantCultureIgnoreCase) Then
                        mappedDestinationColumns = mSettings.MetadataSettings.FileContentType
                    ElseIf String.Equals(selectedColumn, column_CheckInComment, StringComparison.InvariantCultureIgnoreCase) Then
                        mappedDestinationColumns = mSettings.MetadataSettings.CheckInComments
                    Else

                        ' String.Equals without a comparison argument is ordinal and
                        ' case-sensitive; the first matching mapping wins.
                        Dim filednsDestinationColum = From row In mSettings.ColumnMapping.Columns
                                   Where (String.Equals(row.Destination, selectedColumn))
                                   Select row
                        If filednsDestinationColum.Count > 0 Then
                            mappedDestinationColumns = filednsDestinationColum.First().Source
                        End If

                    End If

                    ' An item whose column resolves to nothing gets no node at all.
                    If Not String.IsNullOrEmpty(mappedDestinationColumns) Then

                        ' Returns the value shown on the parent node and fills ResultTable;
                        ' targetValue is passed in empty.
                        val = IClassExt.PathCreation(mappedDestinationColumns, dictionary, itemValue, targetValue)

                        ' Any result row whose remark (column 2) differs from msg019 means further
                        ' files. An empty result table means no further files.
                        hasMoreFiles = False
                        For Each row As DataRow In IClassExt.ResultTable.Rows
                            If Not String.Equals(row.Item(2).ToString(), msg019, StringComparison.InvariantCultureIgnoreCase) Then
                                hasMoreFiles = True
                            End If
                        Next
                        ' With further files the parent shows an empty value and msg020; otherwise
                        ' it shows val and msg021.
                        If hasMoreFiles Then
                            filecollection = ErrorGridView.Nodes.Add(colResult, "", msg020)
                        Else
                            filecollection = ErrorGridView.Nodes.Add(colResult, val, msg021)
                        End If


                        For Each dRow As DataRow In IClassExt.ResultTable.Rows
                            ' Columns 0 and 1 become text, and column 2 is passed as it is.
                            filecollection.Nodes.Add(dRow(0).ToString(), dRow(1).ToString(), dRow(2))
                        Next

                        IClassExt.ResultTable.Rows.Clear()
                    End If

                Next
            End If

        Catch myException As Exception
            ' Unlike Load, validation failures are both logged and shown in a message box.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Validator", msg008, myException.Message)
            MessageBox.Show(myException.Message)
        End Try

    End Sub


    Private Sub OnColumnWidthChanged(ByVal sender As System.Object, ByVal e As WizardFramework.ColumnResizeEventArgs) Handles ErrorGridView.ColumnResize
        ' Column 0 is refitted after any column resize.
        ErrorGridView.AutoResizeColumn(0)
    End Sub

    ''' <summary>
    ''' Caps a validation run at 10 checked items. For example, 11 checked shows msg023 and returns
    ''' False, 10 returns True, and 0 returns True with nothing done.
    ''' </summary>
    Private Function allowValidate() As Boolean
        Dim itemsCount As Integer = ItemsListBox.CheckedItems.Count
        If itemsCount > 10 Then
            MessageBox.Show(msg023)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clears the grid and rebuilds the item list for the chosen column. Folder columns keep only
    ''' existing directories, file columns keep only non-directories, and formula columns restore
    ''' every name.
    ''' </summary>
    Private Sub ColumnsComboBox_SelectedIndexChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnsComboBox.SelectedIndexChanged

        If ErrorGridView.RowCount > 0 Then
            ErrorGridView.Rows.Clear()
        End If

        selectedColumn = ColumnsComboBox.SelectedItem.ToString()

        If String.Equals(selectedColumn, column_FolderName, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(selectedColumn, column_FolderContentType, StringComparison.InvariantCultureIgnoreCase) Then
            ' Looping over mError rather than the list lets items be removed mid-loop. Contains
            ' stops re-adding, so a name that appears twice in mError shows only once after the
            ' list has been filtered and restored.
            For Each checkedItem As String In mError

                If Not Directory.Exists(checkedItem) Then
                    ItemsListBox.Items.Remove(checkedItem)
                Else
                    If Not ItemsListBox.Items.Contains(checkedItem) Then
                        ItemsListBox.Items.Add(checkedItem)
                    End If
                End If
            Next
        ElseIf String.Equals(selectedColumn, column_FileName, StringComparison.InvariantCultureIgnoreCase) Or _
            String.Equals(selectedColumn, column_FileContentType, StringComparison.InvariantCultureIgnoreCase) Or _
            String.Equals(selectedColumn, column_CheckInComment, StringComparison.InvariantCultureIgnoreCase) Then
            For Each checkedItem As String In mError
                If Directory.Exists(checkedItem) Then
                    ItemsListBox.Items.Remove(checkedItem)
                Else
                    If Not ItemsListBox.Items.Contains(checkedItem) Then
                        ItemsListBox.Items.Add(checkedItem)
                    End If
                End If
            Next
        Else
            For Each checkedItem As String In mError
                If Not ItemsListBox.Items.Contains(checkedItem) Then
                    ItemsListBox.Items.Add(checkedItem)
                End If
            Next
        End If

    End Sub

End Class
End Namespace
