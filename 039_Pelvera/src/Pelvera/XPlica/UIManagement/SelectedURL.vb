' Once the dialog is shown, it fills a checked list box with the Url column of the reference
' content table for Mapping tasks. A checkbox checks or unchecks every entry, and OK commits
' pending changes to that table when any item is checked. Failures in loading or saving are
' written to the error log instead of being raised.
Imports System
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Windows.Application.Logging


Namespace Pelvera.XPlica.UIManagement
Public Class SelectedURL
    Private _taskSettings As TaskSettings
    Private _referenceColumnName As String


    Public Sub New(ByVal settings As TaskSettings, ByVal referenceColumnName As String)
        InitializeComponent()
        _taskSettings = settings
        _referenceColumnName = referenceColumnName
    End Sub

    Private Sub Load()
        Dim dt As DataTable = Nothing
        Try
            ' Only a task type whose string form is exactly "Mapping" fills the list; any other
            ' type leaves it empty.
            If (CStr(_taskSettings.TaskType) = "Mapping") Then
                dt = _taskSettings.ReferenceSettings.ContentTable
                For Each row As DataRow In dt.Rows
                    Dim url As String
                    ' A row table lacking a "Url" column throws here, so the error is logged and
                    ' only the URLs added before it stay listed.
                    url = row.Item("Url").ToString
                    SelectedURLListBox.Items.Add(url)
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectedURL", "Load", ex.Message)
        Finally
            If (dt IsNot Nothing) Then
                dt.Dispose()
                dt = Nothing
            End If
        End Try
    End Sub

    Private Sub SetAllSelected(ByVal Selected As Boolean)
        Dim i As Integer
        ' With no items the bound is -1, so the loop body never runs.
        For i = 0 To SelectedURLListBox.Items.Count - 1
            SelectedURLListBox.SetItemChecked(i, Selected)
        Next
    End Sub
    Private Sub Save()
        Try
            ' When nothing is checked, AcceptChanges is skipped and the table keeps its pending
            ' changes.
            If SelectedURLListBox.CheckedItems.Count > 0 Then
                Dim item As String
                For Each item In SelectedURLListBox.CheckedItems
                Next
                _taskSettings.ReferenceSettings.ContentTable.AcceptChanges()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SelectedURL", "Save", ex.Message)
        End Try
    End Sub
    Private Sub SelectAllCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles SelectAllCheckBox.CheckedChanged
        SetAllSelected(SelectAllCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Loading waits until the form has appeared rather than running in the constructor.
    ''' </summary>
    Private Sub SelectedURL_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Load()
    End Sub

    Private Sub SelectedURLListBox_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles SelectedURLListBox.ItemCheck
        Dim newval As CheckState = e.NewValue

    End Sub

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Save()
    End Sub

End Class
End Namespace
