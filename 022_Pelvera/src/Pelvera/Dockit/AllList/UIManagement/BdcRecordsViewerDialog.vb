' Lets the user search the records behind a BDC field and pick one. When the dialog is first
' shown, it fills the filter list. Each search refills the grid with the matching records. OK
' copies the current row's display value and encoded key into the two read-only properties. Both
' loads run inside a ProcessStatusUpdater process, and its ProcessStart event sends control to
' GetBdcFilters or LoadBDCRecords by process name. LoadBDCRecords stores the match count in a
' field, and the search handler reads that field right after StartProcess returns to set the
' result label.
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Dockit.AllList.Updating.ProcessManagement
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.AllList
Imports System.Web
Imports Pelvera.XPlica.Exporting.XPlicaListManagement12
Imports Pelvera.Web.Utilities.Logging
Imports Pelvera.DMS
Imports pelvera.sharepoint.remoting
Imports Pelvera.Dockit.UIManagement
Imports Pelvera.DMS.AllList

Namespace Pelvera.Dockit.AllList.UIManagement
Public Class BdcRecordsViewerDialog
    ''' <summary>
    ''' Declared WithEvents so that assigning a new instance hooks
    ''' processStatusUpdater_ProcessStart; outside ShowProcessStatusDialog it is always Nothing.
    ''' </summary>
    Private WithEvents m_ProcessStatusUpdater As ProcessStatusUpdater = Nothing
    Dim _bdcRecordViewer As BdcRecordEnumerator = Nothing
    Dim _requestManager As ClientRequestManager
    Dim _bdcField As BdcFieldDetails = Nothing
    Dim m_BdcFieldName As String = String.Empty
    ''' <summary>
    ''' Record count from the last search that returned an array; it starts at 0 and is reset only
    ''' when the search call fails with a message.
    ''' </summary>
    Dim m_MatchedRecordCount As Integer = 0
    Dim m_FilterName As String = String.Empty
    Dim m_QueryValue As String = String.Empty
    Dim _bdcShowFieldValue As String = String.Empty
    Dim _encodedPropertyFieldKey As String = String.Empty

    Public Sub New(ByVal webURL As String, ByVal requestManager As ClientRequestManager, ByVal bdcField As BdcFieldDetails)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        MatchedRecordLabel.Visible = False
        _bdcField = bdcField
        _requestManager = requestManager
        ' Every filter and record query in the dialog goes through this enumerator, built for the
        ' given web URL.
        _bdcRecordViewer = New BdcRecordEnumerator(webURL, requestManager)
    End Sub

    Private Sub BDCFilter_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ShowProcessStatusDialog(ProcessNames.GetListFilters)
    End Sub

    Private Sub ShowProcessStatusDialog(ByVal processName As String)
        ' Assigning the field must come before StartProcess, because the ProcessStart handler
        ' reads the updater through it.
        m_ProcessStatusUpdater = New ProcessStatusUpdater(False)
        Me.Refresh()
        m_ProcessStatusUpdater.StartProcess(Me, processName, Nothing)
        ' Clearing the field detaches the handler, so the next call wires up a fresh updater.
        m_ProcessStatusUpdater = Nothing
    End Sub

    Private Sub GetBdcFilters()
        Dim errorMessage As String = Nothing
        Try
            ' If the call returns Nothing, the For Each throws; the exception is caught and
            ' logged, and the filter list stays as it was.
            Dim bdcFilters() As String = _bdcRecordViewer.GetBdcFilters(_bdcField, errorMessage)
            For Each item As String In bdcFilters
                FilterCombobox.Items.Add(item)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BdcRecordsViewerDialog", ProcessNames.GetListFilters, ex.Message)
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Try
            ShowProcessStatusDialog(ProcessNames.FilterItems)
            ' OK is enabled only when the rebuilt grid has a selected row, so a search with no
            ' results disables it.
            OKButton.Enabled = BDCRecordsDatagridView.SelectedRows.Count > 0
            ' The count is set only from an array length or 0, so it is never negative and one of
            ' the two branches always runs.
            If m_MatchedRecordCount = 0 Then
                MatchedRecordLabel.Visible = True
                MatchedRecordLabel.Text = "No items found."
            ElseIf m_MatchedRecordCount > 0 Then
                MatchedRecordLabel.Visible = True
                MatchedRecordLabel.Text = "No of matched items found: " & CStr(m_MatchedRecordCount) & "."
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BdcRecordsViewerDialog", ProcessNames.AddUpdatePostings, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a BDC column name to its display field name using the first entry whose BDCColumn
    ''' matches exactly. With no match, the input is returned unchanged, so the grid column keeps
    ''' the internal name.
    ''' </summary>
    Private Function GetBdcFieldName(ByVal internalName As String) As String
        Dim bdcFieldName As String = String.Empty
        bdcFieldName = internalName
        For Each item As BdcFieldDetails In _bdcField.GetBdcFieldDetailsCollection()
            If internalName.Equals(item.BDCColumn) Then
                bdcFieldName = item.BDCFieldName
                Exit For
            End If
        Next
        Return bdcFieldName
    End Function

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Close()
    End Sub

    Private Delegate Function AddGridViewColumnCallBack(ByVal columnName As String, ByVal caption As String) As Integer
    Private Delegate Sub ClearGridCallBack()

    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal columnName As String, ByVal caption As String)
        Try
            Dim columnIndex As Integer = 0
            If contentGridView.InvokeRequired Then
                ' Columns.Add has a two-string overload that returns the new index; wrapping it in
                ' the delegate lets Invoke run it on the UI thread and return the index as an
                ' Object.
                columnIndex = CInt(contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {columnName, caption}))
            Else
                columnIndex = contentGridView.Columns.Add(columnName, caption)
            End If
            ' Sorting is turned off so rows stay in the order the enumerator returned them.
            contentGridView.Columns(columnIndex).SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BdcRecordsViewerDialog", ProcessNames.GetViewColumns, ex.Message, columnName, caption)
        End Try
    End Sub

    Private Sub ClearAll(ByVal contentGridView As DataGridView)
        ' Invoke is used even when already on the UI thread; rows are cleared before columns.
        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Columns.Clear))
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles m_ProcessStatusUpdater.ProcessStart
        Try
            ' Marquee mode shows indefinite progress, and the Finally turns it off even when a
            ' load throws. Any process name other than the two cases does nothing.
            m_ProcessStatusUpdater.MarqueeStyle = True
            Select Case e.ProcessName
                Case ProcessNames.FilterItems
                    m_ProcessStatusUpdater.OnProcessStatusUpdate(ProcessStatusMessages.GetListItems)
                    LoadBDCRecords()
                Case ProcessNames.GetListFilters
                    m_ProcessStatusUpdater.OnProcessStatusUpdate(ProcessStatusMessages.GetListFilters)
                    GetBdcFilters()
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BdcRecordsViewerDialog", ProcessNames.FilterGroups, ex.Message)
        Finally
            m_ProcessStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim selectedRow As DataGridViewRow = Nothing
        Try
            ' The current row, not the selection, decides the picked record; with no current row,
            ' both results keep their previous values.
            selectedRow = BDCRecordsDatagridView.CurrentRow
            If selectedRow IsNot Nothing Then
                Dim propertyKey = HttpUtility.UrlEncode(_bdcField.EncodedPropertyFieldKey)
                Dim associationProperites As Dictionary(Of String, String) = _bdcField.AssociatedProperites
                ' When the field's own encoded key is mapped in AssociatedProperites, the value
                ' comes from the grid column named after the mapped field, resolved the same way
                ' LoadBDCRecords names it. Otherwise it comes from the first cell, which holds the
                ' record's PropertyFieldKey.
                If associationProperites.ContainsKey(propertyKey) Then
                    m_BdcFieldName = _bdcField.PropertyFieldName
                    Dim bdcCloumnFieldName As String = associationProperites(propertyKey)
                    Dim propertyFieldName = GetBdcFieldName(bdcCloumnFieldName)
                    _bdcShowFieldValue = CStr(selectedRow.Cells(propertyFieldName).Value)
                    ' The Tag carries the record's EncodedPropertyFieldKey, set when the row was
                    ' built.
                    _encodedPropertyFieldKey = CStr(selectedRow.Tag)
                Else
                    _bdcShowFieldValue = CStr(selectedRow.Cells(0).Value)
                    _encodedPropertyFieldKey = CStr(selectedRow.Tag)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BdcRecordsViewerDialog", ProcessNames.SelectValue, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' When Nothing comes back without an error message, the grid and the previous
    ''' m_MatchedRecordCount are left as they were. When Nothing comes back with an error message,
    ''' the grid is cleared, the count is reset and the message is logged. An empty array clears
    ''' the grid, including its columns.
    ''' </summary>
    Private Function LoadBDCRecords() As Boolean
        Dim errorMessage As String = Nothing
        Dim lobSystems As LobSystemDetails() = Nothing
        Dim filterKey As String = Nothing
        Dim filteredValue As String = Nothing
        Dim propertyFieldKey As String = String.Empty
        Dim encodedFieldKey As String = String.Empty
        Dim viewDataGridViewRow As DataGridViewRow = Nothing
        Try
            ' Both inputs are trimmed and kept as the last filter name and query value before the
            ' query runs.
            filterKey = FilterCombobox.Text.Trim()
            filteredValue = FindValueTextBox.Text.Trim()
            m_QueryValue = filteredValue
            m_FilterName = filterKey
            lobSystems = _bdcRecordViewer.GetBdcSecondaryFields(_bdcField, filterKey, filteredValue, errorMessage)
            If lobSystems IsNot Nothing Then
                m_MatchedRecordCount = lobSystems.Length
                ' The count is stored before the grid is rebuilt, so the search handler can report
                ' it afterwards.
                ClearAll(BDCRecordsDatagridView)
                ' Columns come only from the first record, because of the Exit For below. Its
                ' PropertyFieldName heads the key column, followed by one column per secondary
                ' field whose URL-encoded name is a key of AssociatedProperites. For example, the
                ' field "Order Date" encodes to "Order+Date"; if that key maps to "OrderDate" and
                ' a field entry has BDCColumn "OrderDate" and BDCFieldName "Date Ordered", the
                ' column is named "Date Ordered".
                For Each lobSystem As LobSystemDetails In lobSystems
                    propertyFieldKey = String.Empty
                    AddColumn(BDCRecordsDatagridView, lobSystem.PropertyFieldName, lobSystem.PropertyFieldName)
                    For Each lobSystemValue As SecondaryBdcDetails In lobSystem.SecondaryBdcValues
                        encodedFieldKey = HttpUtility.UrlEncode(lobSystemValue.SecondaryBdcFieldName)
                        Dim associationProperites As Dictionary(Of String, String) = _bdcField.AssociatedProperites
                        If associationProperites.ContainsKey(encodedFieldKey) Then
                            m_BdcFieldName = _bdcField.PropertyFieldName
                            propertyFieldKey = associationProperites(encodedFieldKey)
                            Dim propertyFieldName = GetBdcFieldName(propertyFieldKey)
                            AddColumn(BDCRecordsDatagridView, propertyFieldName, propertyFieldName)
                        End If
                    Next
                    Exit For
                Next
                encodedFieldKey = String.Empty

                ' Row cells line up with the columns by position: the key first, then the mapped
                ' secondary values in the order the record lists them. Each record is therefore
                ' expected to list its mapped fields in the same order as the first record.
                For Each lobSystem As LobSystemDetails In lobSystems
                    propertyFieldKey = String.Empty
                    viewDataGridViewRow = New DataGridViewRow()
                    Dim dataRecord As New List(Of Object)
                    dataRecord.Add(lobSystem.PropertyFieldKey)

                    For Each lobSystemValue As SecondaryBdcDetails In lobSystem.SecondaryBdcValues
                        encodedFieldKey = HttpUtility.UrlEncode(lobSystemValue.SecondaryBdcFieldName)
                        Dim associationProperites As Dictionary(Of String, String) = _bdcField.AssociatedProperites
                        If associationProperites.ContainsKey(encodedFieldKey) Then
                            propertyFieldKey = associationProperites(encodedFieldKey)
                            dataRecord.Add(lobSystemValue.SecondaryBdcFieldValue)
                        End If
                    Next
                    ' CreateCells builds cells for the grid's current columns and fills them from
                    ' the array in order.
                    viewDataGridViewRow.CreateCells(BDCRecordsDatagridView, dataRecord.ToArray())
                    viewDataGridViewRow.Tag = lobSystem.EncodedPropertyFieldKey
                    ' Off the UI thread, the row is added through GridView.AddRow instead of
                    ' directly.
                    If BDCRecordsDatagridView.InvokeRequired Then
                        GridView.AddRow(BDCRecordsDatagridView, viewDataGridViewRow)
                    Else
                        BDCRecordsDatagridView.Rows.Add(viewDataGridViewRow)
                    End If
                Next
            ElseIf Not String.IsNullOrEmpty(errorMessage) Then
                ' A failure with a message empties the grid and sets the count to 0, so the search
                ' handler reports that no items were found.
                m_MatchedRecordCount = 0
                ClearAll(BDCRecordsDatagridView)
                ErrorLog.ActiveErrorLogWriter.WriteToLog("BdcRecordsViewerDialog", ProcessNames.LoadContent, errorMessage)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("BdcRecordsViewerDialog", ProcessNames.LoadContent, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Display value of the record chosen with OK; it stays empty until OK picks a row.
    ''' </summary>
    Public ReadOnly Property ShowFieldValue() As String
        Get
            Return _bdcShowFieldValue
        End Get
    End Property

    ''' <summary>
    ''' Encoded property key taken from the chosen row's Tag.
    ''' </summary>
    Public ReadOnly Property EncodedPropertyKey() As String
        Get
            Return _encodedPropertyFieldKey
        End Get
    End Property
End Class
End Namespace
