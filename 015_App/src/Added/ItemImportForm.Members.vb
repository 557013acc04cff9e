' The items editor's (ItemImport.ItemImportForm) own state that its eight files use and none declares: the connected
' source web (handed in by the export-items page or reached through the request manager), the chosen view,
' and the search queries of its search tab.
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ItemImport

Partial Public Class ItemImportForm

    Private _siteConnector As HttpRequestManager
    Private _siteContext As SPWeb

    ''' <summary>
    ''' The connected source web, one value under the editor's two names: the web the export-items page hands in
    ''' (SourceWeb), which the editor's Shown reads as the connected site (its server's search controls), and the one
    ''' Go connects to.
    ''' </summary>
    Private Property _sourceWeb As SourceSiteContext
        Get
            Return _siteContext
        End Get
        Set(ByVal value As SourceSiteContext)
            _siteContext = value
        End Set
    End Property
    Private _selectedView As ExportItems.SourceViewMenuItem
    Private _searchRequest As Search.Query
    Private _basicSearch As Search.Query
    Private _keywordSearch As Search.Query
    Private _legacySearch As Search.Query
    Private _advancedSearch As Search.Query

    Private ReadOnly _sharePointListFields As New Dictionary(Of String, List(Of String))

    ''' <summary>The field titles of each source item's web, list or folder, which the export-items page fetches once per item.</summary>
    Public ReadOnly Property SharePointListFields As Dictionary(Of String, List(Of String))
        Get
            Return _sharePointListFields
        End Get
    End Property

    Private Delegate Sub AddItemDelegate(ByVal item As ExportItems.SourceViewMenuItem)

    ''' <summary>
    ''' Adds the chosen source items to the task's items to export (the Add button's work, run behind the status
    ''' dialog): the selected tree node when the tree had the focus, else the items selected in the two lists, each
    ''' with the export folder of the run, the full folder structure and its node type. The grid is bound to the
    ''' table, so the rows are added on the window's thread.
    ''' </summary>
    Private Sub BeginExport()
        Dim items As App.ExportFilters.ItemSource
        If _taskSettings.GetObjectType() = App.Strings.StringTable.DecodeObjectTypeName() Then
            items = _taskSettings.SessionAttachmentSettings
        Else
            items = _taskSettings.ContentSettings
        End If
        Dim addItem As ExportItemHandler = AddressOf items.AddRow
        Dim nodes As New List(Of UI.SPTreeNode)
        If _isCancelled Then
            Dim selectedNode As UI.SPTreeNode = TryCast(SourceTreeView.SelectedNode, UI.SPTreeNode)
            If selectedNode IsNot Nothing Then nodes.Add(selectedNode)
        Else
            For Each item As ListViewItem In SourceListView.SelectedItems
                nodes.Add(CType(item.Tag, UI.SPTreeNode))
            Next
            For Each item As ListViewItem In SearchListView.SelectedItems
                nodes.Add(CType(item.Tag, UI.SPTreeNode))
            Next
        End If
        For Each node As UI.SPTreeNode In nodes
            Me.Invoke(addItem, node.AbsoluteUrl, node.Text, _lastExportFolder, App.Strings.StringTable.DecodeAt48654Len42(), CInt(node.Type), String.Empty)
        Next
    End Sub

End Class

End Namespace
