' Lets the user search an external data source by a filter field and value, lists the matches in a
' grid and exposes the chosen row's value and encoded key. Loading the filter fields when the form
' is shown and running a search both go through StartProcess. StartProcess raises ProcessStart,
' and ProcessBDCFields sends it by process name to GetBdcFields or SearchListItemInBdc. The field
' mapping passed to the constructor decides which secondary fields become grid columns and which
' column OKButton_Click reads. During a search, grid changes are marshalled onto the grid's thread
' when needed.
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports AllListUpdatingWizard

Namespace BdcRecordLookup
Public Class RecordSearchForm

    ''' <summary>
    ''' Matches the parameterless Clear methods of the grid's row and column collections, so
    ''' ClearDataSource can pass them to Invoke.
    ''' </summary>
    Private Delegate Sub ClearGridDelegate()
    ''' <summary>
    ''' Matches Columns.Add(name, headerText), which returns the new column's index; Invoke hands
    ''' that index back boxed.
    ''' </summary>
    Private Delegate Function AddColumnDelegate(ByVal columnName As String, ByVal caption As String) As Integer

    ''' <summary>
    ''' Declared WithEvents so ProcessBDCFields handles its ProcessStart event; StartProcess assigns
    ''' a new instance for each run and clears it afterwards.
    ''' </summary>
    Private WithEvents processStatusUpdater As Pelvera.Windows.Application.UI.ProcessStatusUpdater = Nothing
    Private recordService As ListUpdaterEngine.LookupService = Nothing

    Private selectedFieldTitle As String = String.Empty

    ''' <summary>
    ''' Result count of the last search whose result array was not Nothing; SearchButton_Click uses
    ''' it for the label.
    ''' </summary>
    Private matchCount As Integer = 0

    ''' <summary>
    ''' Trimmed filter field and value of the last search, stored by SearchListItemInBdc.
    ''' </summary>
    Private filterFieldName As String = String.Empty
    Private filterValue As String = String.Empty
    ''' <summary>
    ''' Values exposed by ShowFieldValue and EncodedPropertyKey; they stay empty until
    ''' OKButton_Click reads a current row.
    ''' </summary>
    Private selectedFieldValue As String = String.Empty
    Private selectedEncodedKey As String = String.Empty

    Public Sub New(ByVal serializedDocumentId As String, ByVal connector As RemoteConnection.SiteConnector, ByVal fieldMap As RemoteSiteModel.FieldMapping)
        InitializeComponent()
        ' Stays hidden until SearchButton_Click has a result count to report.
        MatchedRecordLabel.Visible = False
        _bdcField = fieldMap
        _requestManager = connector
        recordService = New ListUpdaterEngine.LookupService(serializedDocumentId, connector)
    End Sub

    Private Sub Form_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.StartProcess(ResourceStrings.dpd())
    End Sub

    ''' <summary>
    ''' ProcessBDCFields receives functionName as e.ProcessName and reads this field, so the field
    ''' must be set before StartProcess is called. Setting it to Nothing afterwards removes the
    ''' WithEvents handler from that updater.
    ''' </summary>
    Private Sub StartProcess(ByVal functionName As String)
        processStatusUpdater = New Pelvera.Windows.Application.UI.ProcessStatusUpdater(False)

        Me.Refresh()

        processStatusUpdater.StartProcess(Me, functionName, Nothing)

        processStatusUpdater = Nothing
    End Sub

    ''' <summary>
    ''' Fills the filter drop-down with the names returned by the lookup service. If the service
    ''' throws or returns Nothing, which makes For Each throw, the error is logged and the drop-down
    ''' keeps its earlier items.
    ''' </summary>
    Private Sub GetBdcFields()

        Dim listFields As String()
        Dim primaryBdcFieldKey As String = Nothing
        listFields = Nothing
        Dim field As String
        Try
            'acuiting primary field value and Secondary key values
            listFields = recordService.GetBdcFilters(_bdcField, primaryBdcFieldKey)
            For Each field In listFields
                FilterCombobox.Items.Add(field)
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.doy(), ResourceStrings.dpd(), ex.Message)
        End Try

    End Sub

    Private Sub SearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Try
            Me.StartProcess(ResourceStrings.dpb())

            ' Runs after the search process, so OK is enabled only if the refilled grid has a
            ' selected row.
            OKButton.Enabled = BDCRecordsDatagridView.SelectedRows.Count > 0
            ' Zero shows the no-match text; any positive count sits between two resource strings,
            ' so 3 gives prefix & "3" & suffix.
            If matchCount = 0 Then
                MatchedRecordLabel.Visible = True
                MatchedRecordLabel.Text = ResourceStrings.dpf()
            ElseIf matchCount > 0 Then
                MatchedRecordLabel.Visible = True
                MatchedRecordLabel.Text = ResourceStrings.dpg() & CStr(matchCount) & ResourceStrings.dph()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.doy(), ResourceStrings.cwb(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns an internal field name into its display name from the owner list of the mapped field.
    ''' The comparison is case-sensitive and the first match wins; with no match the key is returned
    ''' unchanged, so an unknown "Foo" comes back as "Foo".
    ''' </summary>
    Private Function GetFieldDisplayName(ByVal fieldKey As String) As String
        Dim displayName As String = String.Empty

        displayName = fieldKey

        For Each mapping As RemoteSiteModel.FieldMapping In _bdcField.GetOwnerList().GetListFields()
            If fieldKey.Equals(mapping.GetInternalName()) Then
                displayName = mapping.GetDisplayName()
                Exit For
            End If
        Next

        Return displayName
    End Function

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Adds a non-sortable column and uses the index returned by Columns.Add to fetch it. On
    ''' failure the name and caption are logged and the column may be missing.
    ''' </summary>
    Private Sub AddColumnToDataGrid(ByVal dGrid As DataGridView, ByVal columnName As String, ByVal caption As String)
        Dim columnIndex As Integer
        Try
            If dGrid.InvokeRequired Then
                columnIndex = CInt(dGrid.Invoke(New AddColumnDelegate(AddressOf dGrid.Columns.Add), columnName, caption))
            Else
                columnIndex = dGrid.Columns.Add(columnName, caption)
            End If
            Dim column As DataGridViewColumn = dGrid.Columns(columnIndex)
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ie As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.doy(), ResourceStrings.dlz(), ie.Message, columnName, caption)
        End Try

    End Sub

    ''' <summary>
    ''' Always goes through Invoke, which also runs directly when already on the grid's thread; rows
    ''' are cleared before columns.
    ''' </summary>
    Private Sub ClearDataSource(ByVal gridView As DataGridView)
        'Invoke is sufficient, as Begin Invoke call , does'nt have return object.
        gridView.Invoke(New ClearGridDelegate(AddressOf gridView.Rows.Clear))
        gridView.Invoke(New ClearGridDelegate(AddressOf gridView.Columns.Clear))
    End Sub

    ''' <summary>
    ''' Case values are function results compared in order against the same resource strings that
    ''' callers pass to StartProcess. Marquee mode is on only while the work runs; the Finally turns
    ''' it off even after an error.
    ''' </summary>
    Private Sub ProcessBDCFields(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            processStatusUpdater.MarqueeStyle = True
            Dim stringFunctionName As String = e.ProcessName
            Select Case stringFunctionName
                Case ResourceStrings.dpb()
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.dpc())

                    Call SearchListItemInBdc()
                Case ResourceStrings.dpd()
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.dpe())
                    Call GetBdcFields()

            End Select

        Catch exception As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.doy(), ResourceStrings.cus(), exception.Message)

        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim selectRow As DataGridViewRow = Nothing
        Try
            selectRow = BDCRecordsDatagridView.CurrentRow
            If selectRow IsNot Nothing Then
                ' URL-encoded so it matches the encoded keys of AssociatedProperites, in the same
                ' way the search encodes secondary field names.
                Dim fieldKey As String = System.Web.HttpUtility.UrlEncode(_bdcField.EncodedPropertyFieldKey())
                If (_bdcField.AssociatedProperites().ContainsKey(fieldKey)) Then
                    selectedFieldTitle = _bdcField.GetDisplayName()
                    Dim binding As String
                    ' The mapping gives an internal name whose display name is the column name the
                    ' search created, so the cell is found by that name.
                    Dim mappedFieldKey As String = _bdcField.AssociatedProperites()(fieldKey)
                    binding = GetFieldDisplayName(mappedFieldKey)
                    Me.selectedFieldValue = CStr(selectRow.Cells(binding).Value)
                    ' Tag holds the EncodedPropertyFieldKey that the search stored on each row.
                    Me.selectedEncodedKey = CStr(selectRow.Tag)
                Else
                    ' With no mapping, the first column is used, which holds each result's
                    ' PropertyFieldKey.
                    Me.selectedFieldValue = CStr(selectRow.Cells(0).Value)
                    Me.selectedEncodedKey = CStr(selectRow.Tag)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.doy(), ResourceStrings.dpa(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Queries the service with the trimmed filter field and value and rebuilds the grid. Columns
    ''' come from the first result only. Every row is built with the same key test, so cells line up
    ''' with columns only while each result lists its mapped secondary fields in the first result's
    ''' order.
    ''' </summary>
    Private Function SearchListItemInBdc() As Boolean
        Dim newRow As DataGridViewRow
        Dim searchResult As Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.LobSystemDetails()
        Dim encodedFieldName As String
        Dim stringPrimarybdcfieldkey As String = Nothing
        searchResult = Nothing
        Dim searchFieldName As String = Nothing
        Dim isFieldMapped As Boolean
        Dim searchValue As String = Nothing
        Dim valueToBind As String = String.Empty
        encodedFieldName = String.Empty
        newRow = Nothing
        Try
            'acuiting primary field value and Secondary key values
            searchFieldName = FilterCombobox.Text.Trim()
            searchValue = FindValueTextBox.Text.Trim()
            filterValue = searchValue
            filterFieldName = searchFieldName

            searchResult = recordService.GetBdcSecondaryFields(_bdcField, searchFieldName, searchValue, stringPrimarybdcfieldkey)
            ' If the service returns Nothing, the grid and matchCount keep their earlier state; an
            ' empty array clears the grid and sets matchCount to 0.
            If searchResult IsNot Nothing Then
                matchCount = searchResult.Length
                Me.ClearDataSource(BDCRecordsDatagridView)

                ' The first column is named after the result's PropertyFieldName. Then each
                ' secondary field whose URL-encoded name is a mapping key gets a column titled
                ' with its display name. For example, "Ship To" is checked as "Ship+To"; if that
                ' maps to a field shown as "Address", the columns become [PropertyFieldName,
                ' "Address"].
                For Each list As Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.LobSystemDetails In searchResult
                    'Binding Secondary Fields as columns
                    valueToBind = ""
                    Me.AddColumnToDataGrid(BDCRecordsDatagridView, _
                                           list.PropertyFieldName, list.PropertyFieldName)

                    For Each se As Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SecondaryBdcDetails In list.SecondaryBdcValues
                        encodedFieldName = System.Web.HttpUtility.UrlEncode(se.SecondaryBdcFieldName)
                        If _bdcField.AssociatedProperites().ContainsKey(encodedFieldName) Then
                            selectedFieldTitle = _bdcField.GetDisplayName()
                            valueToBind = _bdcField.AssociatedProperites()(encodedFieldName)
                            Dim bindingValue As String = GetFieldDisplayName(valueToBind)
                            Me.AddColumnToDataGrid(BDCRecordsDatagridView, bindingValue, bindingValue)
                        End If
                    Next
                    ' Stops after the first result, so later results add no columns.
                    Exit For

                Next

                encodedFieldName = String.Empty
                For Each list As Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.LobSystemDetails In searchResult
                    valueToBind = ""
                    newRow = New DataGridViewRow()
                    Dim cellValues As New List(Of Object)
                    ' The first cell, under the PropertyFieldName column, is the value
                    ' OKButton_Click falls back to.
                    cellValues.Add(list.PropertyFieldKey)
                    For Each se As Pelvera.DocKIT.AllList.Updating.DocKITListManagement12.SecondaryBdcDetails In list.SecondaryBdcValues
                        encodedFieldName = System.Web.HttpUtility.UrlEncode(se.SecondaryBdcFieldName)
                        If _bdcField.AssociatedProperites().ContainsKey(encodedFieldName) Then
                            valueToBind = _bdcField.AssociatedProperites()(encodedFieldName)
                            cellValues.Add(se.SecondaryBdcFieldValue)
                        End If
                    Next
                    newRow.CreateCells(BDCRecordsDatagridView, cellValues.ToArray)
                    newRow.Tag = list.EncodedPropertyFieldKey

                    ' Rows go through ControlInvoker.AppendRow when called off the grid's thread.
                    If BDCRecordsDatagridView.InvokeRequired Then
                        __ne731725b715cfff53ae3cbb0.ControlInvoker.AppendRow(BDCRecordsDatagridView, newRow)
                    Else
                        BDCRecordsDatagridView.Rows.Add(newRow)
                    End If

                Next

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.doy(), ResourceStrings.doz(), ex.Message)
        End Try
        Return isFieldMapped
    End Function

    ''' <summary>
    ''' Value of the chosen row's mapped column, or its first cell when the field has no mapping.
    ''' </summary>
    Public ReadOnly Property ShowFieldValue() As String
        Get
            Return Me.selectedFieldValue
        End Get
    End Property

    Public ReadOnly Property EncodedPropertyKey() As String
        Get
            Return Me.selectedEncodedKey
        End Get
    End Property

End Class
End Namespace
