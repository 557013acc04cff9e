' Delegate types matching Items.Add, Columns.Add and ClearAndLoadDefault, so SPListView can pass
' those calls to Invoke on the control's thread.
Imports System.Windows.Forms

Namespace Pelvera.SharePoint.Remoting.UI
    Partial Public Class SPListView
        Private Delegate Function AddListViewItem(ByVal item As ListViewItem) As ListViewItem
        Private Delegate Function AddColumnHeader(ByVal header As ColumnHeader) As Integer
        Private Delegate Sub LoadDefaultDelegate()
    End Class
End Namespace
