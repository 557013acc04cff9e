' Adds columns and items to the form's list view from any thread. When called off the UI thread, a
' typed delegate bound to the collection's Add is run through Invoke, which waits until the UI
' thread has finished.
Namespace SiteManagement
Partial Public Class PagedListForm
    Public Sub AddColumn(ByVal header As App.Lists.FieldColumnHeader)
        If Me.InvokeRequired Then
            Dim d As New AddColumnHandler(AddressOf ListView.Columns.Add)
            Me.Invoke(d, New Object() {header})
        Else
            ListView.Columns.Add(header)
        End If
    End Sub
    ''' <summary>
    ''' The signature matches ColumnHeaderCollection.Add(ColumnHeader), so AddressOf binds that
    ''' overload.
    ''' </summary>
    Private Delegate Function AddColumnHandler(ByVal header As System.Windows.Forms.ColumnHeader) As Integer
    Public Sub AddItem(ByVal id As Pelvera.SharePoint.Remoting.UI.SPTreeNode, ByVal objArray() As Object)
        Dim itm As New Pelvera.SharePoint.Remoting.UI.SPListViewItem(id)
        Dim sItem As String
        ' Each array element becomes one sub-item, in order, after the item's own text; the item
        ' is built on the calling thread before it is marshalled.
        For Each sItem In objArray
            itm.SubItems.Add(sItem)
        Next
        If Me.InvokeRequired Then
            Dim d As New AddItemHandler(AddressOf ListView.Items.Add)
            Me.Invoke(d, New Object() {itm})
        Else
            ListView.Items.Add(itm)
        End If
    End Sub
    Private Delegate Function AddItemHandler(ByVal item As System.Windows.Forms.ListViewItem) As System.Windows.Forms.ListViewItem
    ''' <summary>
    ''' Assigns directly, with no InvokeRequired check.
    ''' </summary>
    Public Sub SetSmallImageList(ByVal imageList As System.Windows.Forms.ImageList)
        Me.ListView.SmallImageList = imageList
    End Sub
End Class
End Namespace
