' Runs a term search and lists the matches in a grid, then reports the label(s) and path(s) the
' user selected. The search button clears the grid and starts a ProcessStatusUpdater, whose
' ProcessStart event calls DoGetTerms. DoGetTerms queries the term search service when it reports
' an enterprise server, and otherwise uses the field mapping's own SearchTerms. Each grid row
' holds a label in column 0 and a path in column 1, with the path also kept in Tag. When the
' server version ends with the multi-select suffix, the grid allows multi-select, and both result
' properties join every selected row.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList.Updating.DocKITListManagement14
Imports AllListUpdatingWizard

Namespace BdcRecordLookup
Partial Public Class TermSearchForm

    ''' <summary>
    ''' Declared WithEvents so that ProcessStart reaches the handler below. It holds an updater only
    ''' while ShowTermsAndTMs is running a search, and is Nothing the rest of the time.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = Nothing

    ''' <summary>
    ''' Keeps the field mapping and connector, and builds the search service for the given url from
    ''' that connector.
    ''' </summary>
    Public Sub New(ByVal url As String, ByVal config As Connections.SiteConnector, ByVal dockitListMgmt As FieldMapping)
        InitializeComponent()
        termContext = dockitListMgmt
        dataSource = config
        searchService = New Services2.TermSearchService(url, config)

        ' The properties below repeat this same version check, so the values they return match the
        ' grid's selection mode.
        If termContext.GetServerVersion().EndsWith(ResourceStrings.MultiSelectVersionSuffix()) Then
            TermRecordsDatagridView.MultiSelect = True
        End If
    End Sub

    Private Sub TermSearchButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TermSearchButton.Click
        Try
            ' Clears the grid so that earlier results do not mix with the new search.
            TermRecordsDatagridView.Rows.Clear()
            ShowTermsAndTMs(ResourceStrings.SearchTermsProcessName())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TermSelectionDialog", ResourceStrings.SearchTermsError(), ex.Message)
        End Try
    End Sub

    Private Sub ShowTermsAndTMs(ByVal processName As String)
        ' A new updater is created for each search. StartProcess raises ProcessStart, whose
        ' handler calls DoGetTerms, and the field is reset to Nothing once StartProcess returns.
        processStatusUpdater = New ProcessStatusUpdater(False)
        ' Repaints the form before the status display begins.
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, processName, Nothing)
        processStatusUpdater = Nothing
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            ' The marquee shows during the search, and the Finally block switches it off even when
            ' the search throws.
            processStatusUpdater.MarqueeStyle = True
            ' DoGetTerms runs only for the search process name; any other name does nothing.
            Select Case e.ProcessName
                Case ResourceStrings.SearchTermsProcessName()
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.SearchingTermsStatus())
                    DoGetTerms()
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TermSelectionDialog", ResourceStrings.ProcessStartError(), ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    Private Sub DoGetTerms()
        Dim IsEntollment As Boolean = False
        Try
            ' Chooses the search path: the service search when this is true, otherwise the field
            ' mapping's SearchTerms further down.
            IsEntollment = searchService.IsEnterprise()
            If IsEntollment Then

                Dim terms() As TermDetails = searchService.SearchTerm(termContext.GetFieldSettings().GetTermStoreName(), termContext.GetTermSetName(), Me.TermSearchBox.Text.Trim, 100)
                If terms IsNot Nothing AndAlso terms.Length > 0 Then
                    Dim counter As Integer = 0
                    Dim total As Integer = terms.Length
                    For Each term As TermDetails In terms
                        Dim termLabel As String = String.Empty
                        Dim termPath As String = String.Empty
                        Try
                            termLabel = term.TermLabel
                            ' Converts the separators in the path before it is shown and stored in
                            ' Tag.
                            termPath = term.TermPath.Replace(ResourceStrings.TermSeparator(), ResourceStrings.TermSeparatorReplacement())
                            counter += 1
                            ' Reports progress as a percentage. For example, the 3rd of 8 terms
                            ' gives 3/8*100 = 37.5, and CInt rounds this to 38.
                            processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingTermsStatus(), CInt(counter / total * 100))

                            Dim row As New DataGridViewRow
                            row.CreateCells(TermRecordsDatagridView, termLabel, termPath)
                            row.Tag = termPath
                            ' When running off the UI thread, rows are added through the invoker
                            ' rather than directly.
                            If TermRecordsDatagridView.InvokeRequired Then
                                CredentialHelpers.ControlInvoker.AddRow(TermRecordsDatagridView, row)
                            Else
                                TermRecordsDatagridView.Rows.Add(row)
                            End If
                        Catch ex As Exception
                            ' When one term fails, it is logged with its label and path, and the
                            ' loop goes on to the next term.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("TermSelectionDialog", ResourceStrings.TermLoadError(), termLabel, termPath, ex.Message)
                        End Try
                    Next

                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingTermsStatus(), 100)
                Else
                    ' Adds a placeholder row tagged NoneTag, so the selection handler keeps OK
                    ' disabled when this row is selected.
                    Dim row As New DataGridViewRow
                    row.CreateCells(TermRecordsDatagridView, ResourceStrings.NoTermsFound(), "")
                    row.Tag = ResourceStrings.NoneTag()
                    If TermRecordsDatagridView.InvokeRequired Then
                        CredentialHelpers.ControlInvoker.AddRow(TermRecordsDatagridView, row)
                    Else
                        TermRecordsDatagridView.Rows.Add(row)
                    End If
                End If

                ' Resets the status, and Exit Sub skips the fallback path below, so results are
                ' never added twice.
                processStatusUpdater.MarqueeStyle = False
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingTermsStatus())
                Exit Sub
            End If

            ' SearchTerms replaces the empty list created on this line.
            Dim Htlookup As New Generic.List(Of FieldMapping.ListManagement.TermItem)
            Htlookup = termContext.SearchTerms(TermSearchBox.Text.Trim)
            If Htlookup IsNot Nothing AndAlso Htlookup.Count > 0 Then
                Dim counter As Integer = 0
                Dim total As Integer = Htlookup.Count
                For Each term As FieldMapping.ListManagement.TermItem In Htlookup
                    Dim termLabel As String = String.Empty
                    Dim termPath As String = String.Empty
                    Try
                        termLabel = term.FullLabel
                        termPath = term.Path.Replace(ResourceStrings.TermSeparator(), ResourceStrings.TermSeparatorReplacement())
                        ' When the path is empty, the label is used instead, so the path column
                        ' and Tag get the label.
                        If String.IsNullOrEmpty(termPath) = False Then
                            termPath = termPath
                        Else
                            termPath = termLabel
                        End If
                        counter += 1
                        processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingTermsStatus(), CInt(counter / total * 100))

                        Dim row As New DataGridViewRow
                        row.CreateCells(TermRecordsDatagridView, termLabel, termPath)
                        row.Tag = termPath
                        If TermRecordsDatagridView.InvokeRequired Then
                            CredentialHelpers.ControlInvoker.AddRow(TermRecordsDatagridView, row)
                        Else
                            TermRecordsDatagridView.Rows.Add(row)
                        End If

                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TermSelectionDialog", ResourceStrings.TermLookupError(), termLabel, termPath, ex.Message)
                    End Try
                Next

                ' Forces the final progress to 100 even if some terms failed and were skipped.
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingTermsStatus(), 100)
            Else
                Dim row As New DataGridViewRow
                row.CreateCells(TermRecordsDatagridView, ResourceStrings.NoTermsFound(), "")
                row.Tag = ResourceStrings.NoneTag()
                If TermRecordsDatagridView.InvokeRequired Then
                    CredentialHelpers.ControlInvoker.AddRow(TermRecordsDatagridView, row)
                Else
                    TermRecordsDatagridView.Rows.Add(row)
                End If
            End If

        Catch ex As Exception
            ' Logs any failure of the search as a whole. Rows already added stay in the grid.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TermSelectionDialog", ResourceStrings.TermLoadError(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the label column (0) of the selection. In multi-select mode, all selected rows are
    ''' joined with TermSeparator. In single mode, only the first entry of SelectedRows is returned.
    ''' With nothing selected, the result is an empty string.
    ''' </summary>
    Friend ReadOnly Property ShowFieldValue() As String
        Get
            Dim results As New List(Of String)

            Dim selectedTerm As String = String.Empty
            If termContext.GetServerVersion().EndsWith(ResourceStrings.MultiSelectVersionSuffix()) Then
                For Each row As System.Windows.Forms.DataGridViewRow In Me.TermRecordsDatagridView.SelectedRows
                    results.Add(CStr(row.Cells(0).Value))
                Next
                selectedTerm = String.Join(ResourceStrings.TermSeparator(), results.ToArray)
            Else
                ' Single Select Processing
                For Each row As System.Windows.Forms.DataGridViewRow In Me.TermRecordsDatagridView.SelectedRows
                    selectedTerm = CStr(row.Cells(0).Value)
                    Exit For
                Next
            End If
            Return selectedTerm
        End Get
    End Property

    ''' <summary>
    ''' Returns the path column (1) of the selection, following the same mode rules as
    ''' ShowFieldValue.
    ''' </summary>
    Friend ReadOnly Property AbsoluteTermPath() As String
        Get
            Dim results As New List(Of String)

            Dim selectedTerm As String = String.Empty
            If termContext.GetServerVersion().EndsWith(ResourceStrings.MultiSelectVersionSuffix()) Then
                For Each row As System.Windows.Forms.DataGridViewRow In Me.TermRecordsDatagridView.SelectedRows
                    Dim termPath As String = CStr(row.Cells(1).Value)
                    ' Separators inside each path are replaced before the paths are joined with
                    ' the separator.
                    termPath = termPath.Replace(ResourceStrings.TermSeparator(), ResourceStrings.TermSeparatorReplacement())
                    results.Add(termPath)
                Next
                selectedTerm = String.Join(ResourceStrings.TermSeparator(), results.ToArray)
            Else
                ' Single Select Processing
                For Each row As System.Windows.Forms.DataGridViewRow In Me.TermRecordsDatagridView.SelectedRows
                    ' In single mode, the path is returned as stored, without a second
                    ' replacement. It was already converted when the row was loaded.
                    selectedTerm = CStr(row.Cells(1).Value)
                    Exit For
                Next
            End If
            Return selectedTerm
        End Get
    End Property

    Private Sub TermRecordsDatagridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TermRecordsDatagridView.SelectionChanged
        ' OK is enabled only when a row is selected and the first selected row is not the "no
        ' terms found" placeholder.
        OKButton.Enabled = TermRecordsDatagridView.SelectedRows.Count > 0 AndAlso Not Object.Equals(TermRecordsDatagridView.SelectedRows(0).Tag, ResourceStrings.NoneTag())
    End Sub

    Private Delegate Function ItemTransformDelegate(ByVal item As System.Windows.Forms.ListViewItem) As System.Windows.Forms.ListViewItem

End Class
End Namespace
