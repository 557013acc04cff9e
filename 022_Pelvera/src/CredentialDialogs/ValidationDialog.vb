' Lets the user test one mapped destination column against up to ten of the task's source items
' and shows the outcome for each item in a result grid. Load reads the item locations from the
' task's lookup table and builds the column choices from the mapping settings. Picking a column
' then narrows the item list to folders or to files. Validate finds each checked item's row
' through the locator and has the destination client evaluate the column's expression. It then
' turns the client's result table into a parent grid row with child detail rows. The client, the
' locator and the selected column are form state that Load sets before any validation runs.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.Controls
Imports Pelvera.Windows.Application
Imports AllListUpdatingWizard
Imports ListUpdaterEngine

Namespace CredentialDialogs
Public Class ValidationDialog
    Private dtItems As New DataTable
    ''' <summary>
    ''' Task settings given to the constructor; they supply the destination authentication, the
    ''' lookup table and the locator's input.
    ''' </summary>
    Private _Taskcache As TaskSettings
    Private rowLocator As ItemLocator
    Private destClient As DestinationClient
    Private matchedRows As DataRow()
    ''' <summary>
    ''' First row matched for the item being validated, or Nothing when the locator found none; it
    ''' is what the formula is evaluated against.
    ''' </summary>
    Private currentRow As DataRow = Nothing
#Region " VARIABLES "
    ''' <summary>
    ''' Rebuilt for each item that has a matching row, mapping each column name to that row's cell
    ''' value.
    ''' </summary>
    Private columnValues As Dictionary(Of String, Object)

    Private currentItem As String
    ''' <summary>
    ''' When True, every item is validated against the first row of the lookup table instead of the
    ''' locator's match; it starts False.
    ''' </summary>
    Private singleItemMode As Boolean = False
    Private itemPath As String

#End Region

#Region "Private variables"

    Private destinationTable As DataTable
    Private Destds As New DataSet
    ''' <summary>
    ''' Holds the parent grid row just added, so the client's detail rows can be nested under it.
    ''' </summary>
    Private errorRowSource As New SharedControls.ErrorRowSource


    Private hasError As Boolean = False

    Private dsts As New DataSet
    ''' <summary>
    ''' Set whenever the combo selection changes and read by Validate to decide which expression to
    ''' evaluate.
    ''' </summary>
    Private selectedColumn As String = String.Empty


    Private _mappingColumns As MappingSettings
    Private dttab As New DataTable
    Private Netwrk As New Net.NetworkCredential
    ''' <summary>
    ''' Every non-empty file location from the lookup table, in table order with duplicates kept;
    ''' the list box is refiltered from this master list.
    ''' </summary>
    Private alerrors As List(Of String) = Nothing



#End Region

#Region "Constructor.... "

    Public Sub New(ByVal _task As TaskSettings, ByVal _Mapping As MappingSettings)

        _Taskcache = _task
        _mappingColumns = _Mapping
        alerrors = New List(Of String)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Form Event Handlers...."

    Private Sub ValidationDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim coloptions As New List(Of String)
        Try
            ' The client is built with empty strings and an empty credential, so only the
            ' destination site's authentication setting is carried in.
            destClient = New DestinationClient("", "", Netwrk, _Taskcache.DestinationSite.Authentication)
            rowLocator = New ItemLocator(_Taskcache)
            dtItems = _Taskcache.Lookup.ContentTable
            For Each row1 As DataRow In dtItems.Rows
                ' Missing, DBNull and blank cells are skipped so that only usable paths reach the
                ' list.
                If Not row1(ResourceStrings.FileLocationColumn()) Is Nothing AndAlso Not IsDBNull(row1(ResourceStrings.FileLocationColumn())) AndAlso Not String.IsNullOrEmpty(row1(ResourceStrings.FileLocationColumn()).ToString()) Then
                    alerrors.Add(row1(ResourceStrings.FileLocationColumn()).ToString())
                End If
            Next
            Me.ItemsListBox.Items.AddRange(alerrors.ToArray())
            ' These queries are deferred, so each Count re-runs Directory.Exists against the
            ' current file system. A path counts as a folder only if it exists as a directory, and
            ' any path that is missing is treated as a file.
            Dim Fldercontype = From item In alerrors Where Directory.Exists(item) Select item
            Dim Fleconttype = From item In alerrors Where Not Directory.Exists(item) Select item
            Dim mapcolmn = From formulaValue In _mappingColumns.ColumnMapping.Columns Where String.Equals(formulaValue.type, ResourceStrings.FormulaMappingType(), StringComparison.InvariantCultureIgnoreCase) Select formulaValue.Destination
            ' Example: with locations C:\Docs and C:\Docs\a.txt, and both name options set to
            ' CurrentCellValue, the combo offers the folder name and the file name, followed by
            ' any formula destinations.
            If Fldercontype.Count > 0 Then
                If _mappingColumns.MetadataSettings.FolderNameOption = NameOptions.CurrentCellValue Then
                    coloptions.Add(ResourceStrings.FolderNameColumn())
                End If
                If _mappingColumns.MetadataSettings.FolderContentTypeOption = ContentTypeOptions.CustomValue Then
                    coloptions.Add(ResourceStrings.FolderContentTypeColumn())
                End If
            End If
            If Fleconttype.Count > 0 Then
                If _mappingColumns.MetadataSettings.FileNameOption = NameOptions.CurrentCellValue Then
                    coloptions.Add(ResourceStrings.FileNameColumn())
                End If
                If _mappingColumns.MetadataSettings.FileContentTypeOption = ContentTypeOptions.CustomValue Then
                    coloptions.Add(ResourceStrings.FileContentTypeColumn())
                End If
                If _mappingColumns.MetadataSettings.CheckInCommentOption = CheckInCommentOptions.CustomValue Then
                    coloptions.Add(ResourceStrings.CheckInCommentsColumn())
                End If
            End If

            If mapcolmn.Count > 0 Then
                coloptions.AddRange(mapcolmn.ToList())
            End If
            Me.ColumnsComboBox.Items.AddRange(coloptions.ToArray())
            ' Setting the index raises SelectedIndexChanged, which sets selectedColumn and filters
            ' the list before the user sees it; if no option was added, the exception lands in the
            ' empty catch.
            Me.ColumnsComboBox.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ValidateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ValidateButton.Click
        Try
            Dim pPath As String
            Dim sPath As String
            If ValidateSelection() Then
                Me.ErrorGridView.GridRows.Clear()
                ' Only items still in the list and checked are validated, so items hidden by the
                ' column filter are never evaluated.
                For Each item As String In Me.ItemsListBox.CheckedItems
                    Dim sb As New System.Text.StringBuilder
                    currentItem = item
                    If singleItemMode Then
                        matchedRows = New DataRow() {dtItems.Rows(0)}
                    Else
                        matchedRows = rowLocator.Item(currentItem)
                    End If
                    ' A Nothing or empty match leaves currentRow Nothing, and the item still goes
                    ' on to evaluation without a row.
                    If Not matchedRows Is Nothing AndAlso Not matchedRows.Length = 0 Then
                        currentRow = matchedRows(0)
                        columnValues = New Dictionary(Of String, Object)
                    Else
                        currentRow = Nothing
                    End If
                    If Not currentRow Is Nothing Then
                        For Each datCol As DataColumn In currentRow.Table.Columns
                            columnValues.Add(datCol.ColumnName, currentRow.Item(datCol))
                        Next
                    End If

                    sPath = String.Empty
                    pPath = String.Empty


                    ' Built-in columns take their expression from the metadata settings, matched
                    ' case-insensitively.
                    If String.Equals(selectedColumn, ResourceStrings.FolderNameColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        sPath = _mappingColumns.MetadataSettings.FolderName
                    ElseIf String.Equals(selectedColumn, ResourceStrings.FolderContentTypeColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        sPath = _mappingColumns.MetadataSettings.FolderContentType
                    ElseIf String.Equals(selectedColumn, ResourceStrings.FileNameColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        sPath = _mappingColumns.MetadataSettings.FileName
                    ElseIf String.Equals(selectedColumn, ResourceStrings.FileContentTypeColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        sPath = _mappingColumns.MetadataSettings.FileContentType
                    ElseIf String.Equals(selectedColumn, ResourceStrings.CheckInCommentsColumn(), StringComparison.InvariantCultureIgnoreCase) Then
                        sPath = _mappingColumns.MetadataSettings.CheckInComments
                    Else
                        ' Formula columns use the Source of the first mapping whose Destination
                        ' equals the selection exactly and case-sensitively; with no match sPath
                        ' stays empty and the item gets no grid row.
                        Dim mapcolmn = From row As MappingColumns In _mappingColumns.ColumnMapping.Columns
                                      Where String.Equals(row.Destination, selectedColumn)
                                      Select row
                        If mapcolmn.Count > 0 Then
                            sPath = mapcolmn.First().Source
                        End If
                    End If
                    If Not String.IsNullOrEmpty(sPath) Then
                        Dim Actualvalue As String = destClient.EvaluateFormula(sPath, currentRow, pPath)
                        ' Any result row whose status (column 2) is not success marks the item
                        ' as failed. An empty result table means no failure.
                        hasError = False
                        ' Any result row whose status is not success fails the whole item, even if
                        ' other rows succeeded.
                        For Each mrow As DataRow In destClient.ResultTable().Rows
                            If Not String.Equals(mrow(2).ToString(), ResourceStrings.SuccessStatus(), StringComparison.InvariantCultureIgnoreCase) Then
                                hasError = True
                            End If
                        Next
                        If hasError Then
                            ' A failed item shows an empty value; a successful one shows the
                            ' evaluated value.
                            Me.errorRowSource = Me.ErrorGridView.ErrorRows.Add(item, "", ResourceStrings.FailureRemark())
                        Else
                            Me.errorRowSource = Me.ErrorGridView.ErrorRows.Add(item, Actualvalue, ResourceStrings.SuccessRemark())
                        End If

                        ' Each result row becomes a child row: its first two columns as text and
                        ' the status as the raw cell value.
                        For Each row As DataRow In destClient.ResultTable().Rows
                            Me.errorRowSource.ErrorRows.Add(row(0).ToString(), row(1).ToString(), row(2))
                        Next
                        ' The next item's status check reads this same table, so without clearing
                        ' it, earlier failures would also mark later items as failed.
                        destClient.ResultTable().Rows.Clear()
                    End If


                Next
            End If
        Catch ex As Exception
            ' An exception ends the loop, and rows already added for earlier items stay in the
            ' grid.
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Columns are resized only when the grid raises its delayed resize event, rather than once per
    ''' added row.
    ''' </summary>
    Private Sub ErrorGridView_DealyedAutoSizeColumns(ByVal sender As Object, ByVal e As SharedControls.GridResizeEventArgs) Handles ErrorGridView.DealyedAutoSizeColumns
        Me.ErrorGridView.AutoResizeColumns()
    End Sub

    Private Function ValidateSelection() As Boolean
        Dim count As Integer
        count = Me.ItemsListBox.CheckedItems.Count
        ' Example: 11 checked items show the message and leave the grid untouched, while any count
        ' from 0 to 10 passes, and 0 simply validates nothing.
        If count > 10 Then
            MessageBox.Show(ResourceStrings.TooManyItemsMessage())
            Return False
        End If
        Return True
    End Function

    Private Sub ColumnsComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColumnsComboBox.SelectedIndexChanged
        ' Results from the previous column are cleared so that the grid never mixes outcomes from
        ' two different columns.
        If Me.ErrorGridView.ErrorRows.Count > 0 Then
            Me.ErrorGridView.ErrorRows.Clear()
        End If
        selectedColumn = Me.ColumnsComboBox.SelectedItem.ToString()
        ' For the folder columns, only paths that exist as directories stay listed.
        If String.Equals(selectedColumn, ResourceStrings.FolderNameColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(selectedColumn, ResourceStrings.FolderContentTypeColumn(), StringComparison.InvariantCultureIgnoreCase) Then
            For Each item In alerrors
                If Directory.Exists(item) = False Then
                    Me.ItemsListBox.Items.Remove(item)
                Else
                    ' Items that are re-added go to the end of the list unchecked, so after a few
                    ' switches the list order can differ from the order Load produced.
                    If Me.ItemsListBox.Items.Contains(item) = False Then
                        Me.ItemsListBox.Items.Add(item)
                    End If
                End If
            Next
        ElseIf String.Equals(selectedColumn, ResourceStrings.FileNameColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(selectedColumn, ResourceStrings.FileContentTypeColumn(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(selectedColumn, ResourceStrings.CheckInCommentsColumn(), StringComparison.InvariantCultureIgnoreCase) Then
            ' For the file columns the rule is inverted: directories are removed and every other
            ' path is kept or re-added.
            For Each item In alerrors
                If Directory.Exists(item) Then
                    Me.ItemsListBox.Items.Remove(item)
                Else
                    If Me.ItemsListBox.Items.Contains(item) = False Then
                        Me.ItemsListBox.Items.Add(item)
                    End If
                End If
            Next
        Else
            ' Formula columns apply to both folders and files, so every location is restored to
            ' the list.
            For Each item In alerrors
                If Me.ItemsListBox.Items.Contains(item) = False Then
                    Me.ItemsListBox.Items.Add(item)
                End If
            Next
        End If
    End Sub

#End Region
End Class
End Namespace
