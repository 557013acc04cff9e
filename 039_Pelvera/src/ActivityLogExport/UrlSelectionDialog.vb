' Fills a checked list with list names from the task's action info when the dialog is shown, and
' lets the user check or uncheck all of them through one check box. The task settings passed to
' the constructor are the state shared by every method. Names appear only for the site-collection
' export task. On OK, pending changes on that same list table are committed, but only when at
' least one item is checked.
Imports Pelvera.XPlica.Exporting.Model


Namespace ActivityLogExport
Public Class UrlSelectionDialog
  Private _taskSetting As TaskSettings
  Private _urlName As String

  Public Sub New(ByVal taskSetting As TaskSettings, ByVal urlName As String)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.
    _taskSetting = taskSetting
    _urlName = urlName
  End Sub

  Private Sub LoadListName()

    Dim lstsDt As DataTable = Nothing

    Dim listTitle As String

    Try
      ' For any other task the list stays empty. A failing read is logged instead of raised.
      If (_taskSetting.TaskName = TaskSettings.Tasks.ExportSharePointSiteCollection) Then

        lstsDt = _taskSetting.ActionInfo.List
        Dim row As DataRow
        For Each row In lstsDt.Rows
          ' Each row needs a LISTNAME column. If it is missing, filling stops at that row and
          ' names added before it stay.
          listTitle = row("LISTNAME").ToString()
          UrlList.Items.Add(listTitle)
        Next row


      End If


    Catch ex As Exception
      Logging.LogManager.GetLogger().WriteToLog("ListSelectorForm", "Unable to populate list details", ex.Message)
    Finally
      If (Not lstsDt Is Nothing) Then
        lstsDt.Dispose()
        lstsDt = Nothing
      End If
    End Try

  End Sub

  ''' <summary>
  ''' Works by index over the current items, so it covers whatever LoadListName added.
  ''' </summary>
  Private Sub SelectAll(ByVal isChecked As Boolean)
    For index As Integer = 0 To UrlList.Items.Count - 1 Step 1
      UrlList.SetItemChecked(index, isChecked)
    Next
  End Sub

  Private Sub RemoveNotSelectedList()
    Try
      If (UrlList.CheckedItems.Count > 0) Then
        Dim listName As String
        For Each listName In UrlList.CheckedItems
        Next
        _taskSetting.ActionInfo.List.AcceptChanges()
      End If
    Catch ex As Exception
      Logging.LogManager.GetLogger().WriteToLog("ListSelectorForm", "&Save", ex.Message)
    End Try
  End Sub
#Region " Controls Events "


  Private Sub SelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllCheck.CheckedChanged
    SelectAll(SelectAllCheck.Checked)
  End Sub

  Private Sub ListSelectorForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    LoadListName()
  End Sub

  Private Sub SelectedURLListBox_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles UrlList.ItemCheck
    If (e.NewValue = CheckState.Checked) Then
      Return
    End If
  End Sub

  Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
    RemoveNotSelectedList()
  End Sub

#End Region

End Class
End Namespace
