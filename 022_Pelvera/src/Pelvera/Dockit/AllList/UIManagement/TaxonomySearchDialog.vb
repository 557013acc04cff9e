' Lets the user search a taxonomy field's terms by label and pick one term, or several for
' multi-value fields. A search click clears the grid and starts a ProcessStatusUpdater. Its
' ProcessStart event, handled here, matches the process name and runs LoadTerms. LoadTerms queries
' a TermSetEnumerator when that reports a Dockit web service, and otherwise asks the DocField
' itself; either way it fills the grid with label and path columns, or with one not-found
' placeholder row. Selection changes switch OK on or off, and the caller then reads ShowFieldValue
' and AbsoluteTermPath, which are both built from the selected rows.
Imports System.ComponentModel
Imports System.Windows.Forms

Imports Pelvera.Dockit.AllList.Updating.ProcessManagement
Imports Pelvera.Dockit.UIManagement

Imports Pelvera.RibbonLibrary.ExtensionMethods

Imports Pelvera.SharePoint.RemotingTypes

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.AllList.UIManagement
Partial Public Class TaxonomySearchDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clause below binds to whichever instance the field
    ''' currently holds; assigning a new updater rewires the handler automatically.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = Nothing
    ''' <summary>
    ''' Built in the constructor from the web URL and request manager; LoadTerms uses it only when
    ''' it reports HasDockitWebService.
    ''' </summary>
    Private _termRecordViewer As TermSetEnumerator = Nothing
    Private _requestManager As RequestManager

    ''' <summary>
    ''' The field being edited. Its FieldType decides single versus multi selection in the
    ''' constructor and in both result properties, and the constructor dereferences it at once, so
    ''' it must not be Nothing.
    ''' </summary>
    Private _termField As DocField = Nothing

    Public Sub New(ByVal webURL As String, ByVal requestManager As RequestManager, ByVal termField As DocField)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _termField = termField
        _requestManager = requestManager
        Me._termRecordViewer = New TermSetEnumerator(webURL, requestManager)

        ' Only field types ending in TaxonomyFieldTypeMulti allow selecting several rows; for any
        ' other type MultiSelect stays as the designer set it.
        If _termField.FieldType.EndsWith("TaxonomyFieldTypeMulti") = True Then
            TermRecordsDatagridView.MultiSelect = True
        End If
    End Sub

    Private Sub TermSearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TermSearchButton.Click
        Try
            ' Rows from the previous search are removed before the new search starts, so the grid
            ' never mixes results from two searches.
            TermRecordsDatagridView.Rows.Clear()
            Me.ShowProcessStatusDialog(Constants.loadTermsLabel)

        Catch ex As Exception
            ' A failure here is only logged; the dialog stays open so the user can search again.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaxonomySearchDialog", Constants.getDocument, ex.Message)
        End Try
    End Sub

#Region " Process Status Dialog "

    Private Sub ShowProcessStatusDialog(ByVal processName As String)
        ' A new updater is created for every search, and the field is cleared once StartProcess
        ' returns. Refresh repaints the form first so the emptied grid is painted before the
        ' process starts.
        processStatusUpdater = New ProcessStatusUpdater(False)
        Me.Refresh()
        processStatusUpdater.StartProcess(Me, processName, Nothing)
        processStatusUpdater = Nothing
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            processStatusUpdater.MarqueeStyle = True

            ' Only the loadTerms process name triggers any work; any other name is ignored.
            Select Case e.ProcessName
                Case Constants.loadTermsLabel
                    processStatusUpdater.OnProcessStatusUpdate(Constants.fieldTermDefaultValueSearchingStatusLabel)
                    LoadTerms()

            End Select

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaxonomySearchDialog", Constants.getHookOutEventStatus, ex.Message)
        Finally
            ' Finally turns the marquee off whether LoadTerms completed or threw.
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub
#End Region

#Region "Load Terms"

    Private Sub LoadTerms()
        Try
            If _termRecordViewer.HasDockitWebService = True Then
                ' The web-service branch searches by the owner's FieldId, this field's FieldId and
                ' the trimmed search box text.
                Dim terms() As Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails = _termRecordViewer.GetTermsByLabel(Me._termField.FieldOwner.FieldId, Me._termField.FieldId, TermSearchBox.Text.Trim, 100)
                If terms IsNot Nothing AndAlso terms.Length > 0 Then
                    Dim i As Integer = 0
                    Dim length As Integer = terms.Length

                    For Each uploadTerm As Pelvera.XPlica.Exporting.XPlicaListManagement14.TermDetails In terms
                        Dim termLabel As String = String.Empty
                        Dim termPath As String = String.Empty
                        Try
                            termLabel = uploadTerm.TermLabel
                            ' Data separators in the path are swapped for term separators before
                            ' display. A term whose TermPath is Nothing throws here, is logged by
                            ' the inner Catch and produces no row.
                            termPath = uploadTerm.TermPath.Replace(Constants.DataSeparator, Constants.TermSeparator)

                            '< Progress Update >
                            processStatusUpdater.OnProcessStatusUpdate(Constants.addingTermsStatusLabel, CInt(i / length * 100))
                            ' i counts rows reported so far, and / yields a Double, so with 4
                            ' terms the updates read 0, 25, 50 and 75, then 100 after the loop.
                            ' With 3 terms, CInt rounds 33.33 to 33 and 66.67 to 67. A row that
                            ' throws before this line does not advance i.
                            i += 1

                            'Add new row
                            'This takes the TermPath from the objects and adds terms by default to the guid row, else term will be displayed with its path which is wrong
                            Dim term As New DataGridViewRow
                            term.CreateCells(TermRecordsDatagridView, termLabel, termPath)
                            ' The Tag carries the path; SelectionChanged compares the Tag with the
                            ' not-found text to tell real rows from the placeholder.
                            term.Tag = termPath

                            ' InvokeRequired is True when LoadTerms runs on a thread other than
                            ' the grid's, and in that case the row goes through
                            ' DataGridHelper.AppendRow instead of Rows.Add.
                            If TermRecordsDatagridView.InvokeRequired Then
                                DocumentTools.DataGridHelper.AppendRow(TermRecordsDatagridView, term)

                            Else
                                TermRecordsDatagridView.Rows.Add(term)

                            End If

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.applicationName, Constants.readingTermsError, termLabel, termPath, ex.Message)

                        End Try
                    Next

                    '< Progress Update >
                    processStatusUpdater.OnProcessStatusUpdate(Constants.addingTermsStatusLabel, 100)
                Else
                    ' With no matches, a single placeholder row holds the not-found text in the
                    ' label column and an empty path. Selecting it leaves OK disabled.
                    Dim term As New DataGridViewRow
                    term.CreateCells(TermRecordsDatagridView, Constants.labelTermNotFoundError, "")
                    term.Tag = Constants.labelTermNotFoundError

                    If TermRecordsDatagridView.InvokeRequired Then
                        DocumentTools.DataGridHelper.AppendRow(TermRecordsDatagridView, term)

                    Else
                        TermRecordsDatagridView.Rows.Add(term)

                    End If
                End If

                ' Only the web-service branch switches the marquee off and posts the final status
                ' here; for the other branch the handler's Finally switches the marquee off.
                processStatusUpdater.MarqueeStyle = False
                processStatusUpdater.OnProcessStatusUpdate(Constants.getRecordStatusLabel)

            Else
                Dim searchResults As New List(Of TermDetail)
                ' Without the web service, the DocField searches its own terms by the trimmed
                ' text, and this result replaces the empty list created just above.
                searchResults = Me._termField.GetAllTermsByLabel(TermSearchBox.Text.Trim)

                If searchResults IsNot Nothing AndAlso searchResults.Count > 0 Then
                    Dim i As Integer = 0
                    Dim length As Integer = searchResults.Count

                    For Each uploadTerm As TermDetail In searchResults
                        Dim termLabel As String = String.Empty
                        Dim termPath As String = String.Empty
                        Try
                            termLabel = uploadTerm.Term
                            termPath = uploadTerm.TermPath.Replace(Constants.DataSeparator, Constants.TermSeparator)

                            'DT:40142  - We need to check for path. If somehow path is empty, we should not let it empty. Instead, the term label should give that value
                            If Not String.IsNullOrEmpty(termPath) Then
                                termPath = termPath
                            Else
                                termPath = termLabel

                            End If

                            '< Progress Update >
                            processStatusUpdater.OnProcessStatusUpdate(Constants.addingTermsStatusLabel, CInt(i / length * 100))
                            ' Same progress arithmetic as the web-service loop: the update uses i
                            ' before it is incremented, and the loop ends with an explicit 100.
                            i += 1

                            'Add new row
                            'This takes the TermPath from the objects and adds terms by default to the guid row, else term will be displayed with its path which is wrong
                            Dim term As New DataGridViewRow
                            term.CreateCells(TermRecordsDatagridView, termLabel, termPath)
                            term.Tag = termPath

                            If TermRecordsDatagridView.InvokeRequired Then
                                DocumentTools.DataGridHelper.AppendRow(TermRecordsDatagridView, term)

                            Else
                                TermRecordsDatagridView.Rows.Add(term)

                            End If

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.applicationName, Constants.readingTermsError, termLabel, termPath, ex.Message)

                        End Try
                    Next

                    '< Progress Update >
                    processStatusUpdater.OnProcessStatusUpdate(Constants.addingTermsStatusLabel, 100)
                Else
                    ' Same placeholder row as in the web-service branch: the not-found text as
                    ' both label and Tag, with an empty path.
                    Dim term As New DataGridViewRow
                    term.CreateCells(TermRecordsDatagridView, Constants.labelTermNotFoundError, "")
                    term.Tag = Constants.labelTermNotFoundError

                    If TermRecordsDatagridView.InvokeRequired Then
                        DocumentTools.DataGridHelper.AppendRow(TermRecordsDatagridView, term)

                    Else
                        TermRecordsDatagridView.Rows.Add(term)

                    End If
                End If
            End If


        Catch ex As Exception
            ' Rows added before a failure stay in the grid; the error is only logged.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.applicationName, Constants.readingTermsError, ex.Message)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns the label column, cell 0, of the selection. For a multi field, every selected row's
    ''' label is joined with DataSeparator in SelectedRows order, so labels A and B give A, then
    ''' DataSeparator, then B. For a single field only the first selected row counts. No selection
    ''' yields String.Empty.
    ''' </summary>
    Friend ReadOnly Property ShowFieldValue() As String
        Get
            Dim fieldValue As String = String.Empty
            Dim selectedItemList As New List(Of String)
            If Me._termField.FieldType.EndsWith("TaxonomyFieldTypeMulti") = True Then
                For Each selectedItem As DataGridViewRow In TermRecordsDatagridView.SelectedRows
                    selectedItemList.Add(Convert.ToString(selectedItem.Cells.Item(0).Value))
                Next
                fieldValue = String.Join(Constants.DataSeparator, selectedItemList.ToArray)
            Else
                For Each selectedItem As DataGridViewRow In TermRecordsDatagridView.SelectedRows
                    fieldValue = Convert.ToString(selectedItem.Cells.Item(0).Value)
                    Exit For
                Next
            End If
            Return fieldValue
        End Get
    End Property

    ''' <summary>
    ''' Mirrors ShowFieldValue but reads the path column, cell 1. In the multi branch, DataSeparator
    ''' is replaced by TermSeparator in each path again before the paths are joined with
    ''' DataSeparator. The single branch returns the first selected path unchanged, and no selection
    ''' yields String.Empty.
    ''' </summary>
    Friend ReadOnly Property AbsoluteTermPath() As String
        Get
            Dim fieldValue As String = String.Empty
            Dim selectedItemList As New List(Of String)
            If Me._termField.FieldType.EndsWith("TaxonomyFieldTypeMulti") = True Then
                For Each selectedItem As DataGridViewRow In TermRecordsDatagridView.SelectedRows
                    Dim selectedTermPath As String = Convert.ToString(selectedItem.Cells.Item(1).Value)
                    selectedTermPath = selectedTermPath.Replace(Constants.DataSeparator, Constants.TermSeparator)
                    selectedItemList.Add(selectedTermPath)
                Next
                fieldValue = String.Join(Constants.DataSeparator, selectedItemList.ToArray)
            Else
                For Each selectedItem As DataGridViewRow In TermRecordsDatagridView.SelectedRows
                    fieldValue = Convert.ToString(selectedItem.Cells.Item(1).Value)
                    Exit For
                Next
            End If
            Return fieldValue
        End Get
    End Property

    ''' <summary>
    ''' Only SelectedRows(0) is compared with the placeholder text; calling Equals on the constant
    ''' means a row whose Tag is Nothing simply counts as a real row.
    ''' </summary>
    Private Sub TermRecordsDatagridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TermRecordsDatagridView.SelectionChanged
        ' OK starts disabled in the designer and becomes enabled only while at least one row is
        ' selected that is not the not-found placeholder row.
        OKButton.Enabled = TermRecordsDatagridView.SelectedRows.Count > 0 AndAlso Not Constants.labelTermNotFoundError.Equals(TermRecordsDatagridView.SelectedRows(0).Tag)
    End Sub

    Private Delegate Function AddItem(ByVal item As ListViewItem) As ListViewItem

End Class
End Namespace
