' Stand-in for RibbonLibrary's ExtListView (a WPF list in the original, hosted in an ElementHost; Mono has no WPF).
' A plain Windows Forms list of a task's export items (one row per source/target pair of the table it is given) that
' hands the row commands to the page's ISelectActions and keeps the apply-all choices the page sets.
Imports System.Collections.Generic
Imports System.Data
Imports System.Windows.Forms

Public Class ExtListView
    Inherits UserControl

    Private ReadOnly _list As New ListView()
    Private ReadOnly _menu As New ContextMenuStrip()
    Private _actions As ISelectActions
    Private ReadOnly _filterApplyAll As New Dictionary(Of String, Boolean)
    Private ReadOnly _metadataApplyAll As New Dictionary(Of String, Boolean)

    Public Sub New()
        _list.Dock = DockStyle.Fill
        _list.View = View.Details
        _list.FullRowSelect = True
        _list.Columns.Add("Source", 300)
        _list.Columns.Add("Target", 300)
        _menu.Items.Add("Filter", Nothing, Sub() RunOnSelected(Sub(s, t) _actions.ShowFilter(s, t)))
        _menu.Items.Add("Settings", Nothing, Sub() RunOnSelected(Sub(s, t) _actions.ShowSettings(s, t)))
        _menu.Items.Add("Traversal", Nothing, Sub() RunOnSelected(Sub(s, t) _actions.ShowTraversal(s, t)))
        _menu.Items.Add("Metadata file", Nothing, Sub() RunOnSelected(Sub(s, t) _actions.ShowMetadataFile(s, t)))
        _menu.Items.Add("Open metadata file", Nothing, Sub() RunOnSelected(Sub(s, t) _actions.MetadataFileHyperLink(s, t)))
        _menu.Items.Add("Remove", Nothing, Sub() RemoveSelected())
        _list.ContextMenuStrip = _menu
        Controls.Add(_list)
    End Sub

    ''' <summary>The page that answers the row commands.</summary>
    Public Sub SetAction(ByVal actions As ISelectActions)
        _actions = actions
    End Sub

    ''' <summary>Shows one row per source/target pair (the table's key) and reports the row count to the page.</summary>
    Public Overloads Sub Load(ByVal table As DataTable, ByVal actions As ISelectActions)
        _actions = actions
        _list.Items.Clear()
        If table IsNot Nothing Then
            For Each row As DataRow In table.Rows
                If row.RowState = DataRowState.Deleted Then Continue For
                Dim pair As String() = KeyOf(table, row)
                _list.Items.Add(New ListViewItem(pair))
            Next
        End If
        If _actions IsNot Nothing Then _actions.Count(_list.Items.Count)
    End Sub

    Public Sub UpdateFilterApplyAll(ByVal applyAll As Boolean, ByVal itemId As String)
        _filterApplyAll(itemId) = applyAll
        Invalidate()
    End Sub

    Public Sub UpdateMetadataApplyAll(ByVal applyAll As Boolean, ByVal itemId As String)
        _metadataApplyAll(itemId) = applyAll
        Invalidate()
    End Sub

    ' The source and target of a row: the table's two key columns (the export items are keyed by them).
    Private Shared Function KeyOf(ByVal table As DataTable, ByVal row As DataRow) As String()
        Dim keys As DataColumn() = table.PrimaryKey
        If keys.Length >= 2 Then Return New String() {CStr(row(keys(0))), CStr(row(keys(1)))}
        Return New String() {Convert.ToString(row(0)), Convert.ToString(row(1))}
    End Function

    Private Sub RunOnSelected(ByVal action As Action(Of String, String))
        If _actions Is Nothing OrElse _list.SelectedItems.Count = 0 Then Return
        Dim item As ListViewItem = _list.SelectedItems(0)
        action(item.SubItems(0).Text, item.SubItems(1).Text)
    End Sub

    Private Sub RemoveSelected()
        If _actions Is Nothing OrElse _list.SelectedItems.Count = 0 Then Return
        Dim item As ListViewItem = _list.SelectedItems(0)
        _actions.Remove(item.SubItems(0).Text, item.SubItems(1).Text)
        _list.Items.Remove(item)
        _actions.Count(_list.Items.Count)
    End Sub

End Class
