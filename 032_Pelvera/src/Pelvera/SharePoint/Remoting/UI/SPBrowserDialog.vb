' Hosts a tree-view dialog for picking a SharePoint node and reports the picked node's absolute
' URL, Guid and type. The root URL and request manager are passed straight through to
' ExplorerView, which does the loading and display. BrowseUpto sets how deep the tree enumerates,
' and BrowseFor narrows which node types enable OK. Each selection change and each BrowseFor
' change re-runs the OK-button check against the selected node. Switching between the title and
' name radio buttons reloads the tree from its current root.
Namespace Pelvera.SharePoint.Remoting.UI
Public Class SPBrowserDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub New(ByVal rootUrl As String, ByVal requestManager As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.RootUrl = rootUrl
        ' Both values are set on ExplorerView before its Load call, so they are in place when the
        ' load runs.
        Me.RequestManager = requestManager
        ExplorerView.Load()
    End Sub

    Public Property BannerText() As String
        Get
            Return lblBanner.Text
        End Get
        Set(ByVal Value As String)
            lblBanner.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Both accessors wrap any failure, such as an empty node collection on get, in an
    ''' ApplicationException that keeps the cause as its inner exception.
    ''' </summary>
    Public Property RootNode() As SPTreeNode
        Get
            Dim root As SPTreeNode = Nothing
            Try
                root = CType(ExplorerView.Nodes.Item(0), SPTreeNode)
            Catch ex As System.Exception
                Throw New System.ApplicationException("Could not get root node", ex)
            End Try
            Return root
        End Get
        Set(ByVal Value As SPTreeNode)
            Try
                ExplorerView.MakeRootNode(Value)
            Catch ex As System.Exception
                Throw New System.ApplicationException("Could not set root node", ex)
            End Try
        End Set
    End Property

    Public Property BrowseUpto() As Pelvera.SharePoint.Remoting.UI.SPTreeNodeType
        Get
            Return ExplorerView.EnumerationLevel
        End Get
        Set(ByVal Value As Pelvera.SharePoint.Remoting.UI.SPTreeNodeType)
            ExplorerView.EnumerationLevel = Value
        End Set
    End Property

    ''' <summary>
    ''' None is the default, so every selection enables OK until a narrower type is set.
    ''' </summary>
    Private _browseUptoEntity As Pelvera.SharePoint.Remoting.UI.SPTreeNodeType = SPTreeNodeType.None
    Public Property BrowseFor() As SPTreeNodeType
        Get
            Return _browseUptoEntity
        End Get
        Set(ByVal Value As SPTreeNodeType)

            ' Enum values are compared numerically, so BrowseFor can never be set above the
            ' enumeration depth; the OK state is re-checked at once for the current selection.
            If Value <= BrowseUpto Then
                _browseUptoEntity = Value
                UpdateOKButtonEnableStatus(GetCurrentSelectedTreeNode())
            Else
                Throw New System.ApplicationException("Could not set the value that is greater than BrowseUpto property")
            End If
        End Set
    End Property

    ''' <summary>
    ''' With nothing selected, or a selected node that is not an SPTreeNode, this returns an empty
    ''' string.
    ''' </summary>
    Public ReadOnly Property Url() As String
        Get
            Dim selectedNode As SPTreeNode = GetCurrentSelectedTreeNode()
            If selectedNode IsNot Nothing Then
                Return selectedNode.AbsoluteUrl

            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property Guid() As System.Guid
        Get
            Dim selectedNode As SPTreeNode = GetCurrentSelectedTreeNode()
            If selectedNode IsNot Nothing Then
                Return selectedNode.Guid

            Else
                ' Nothing on a Structure yields its default, so callers get Guid.Empty when no
                ' SPTreeNode is selected.
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property UrlType() As Pelvera.SharePoint.Remoting.UI.SPTreeNodeType
        Get
            Dim selectedNode As SPTreeNode = GetCurrentSelectedTreeNode()
            If selectedNode IsNot Nothing Then
                Return selectedNode.Type

            Else
                Return SPTreeNodeType.None
            End If
        End Get
    End Property

    Private Sub optShowByTitle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optShowByTitle.CheckedChanged
        ' The reload runs only when the flag actually changes; if it already matches, nothing is
        ' reloaded.
        If Not (ExplorerView.ShowByTitle) Then
            ExplorerView.ShowByTitle = True
            'Refresh the view with new setting
            ReloadTree()
        End If
    End Sub

    Private Sub optShowByName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optShowByName.CheckedChanged
        If ExplorerView.ShowByTitle Then
            ExplorerView.ShowByTitle = False
            'Refresh the view with new setting
            ReloadTree()
        End If
    End Sub

    Private Sub ExplorerView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ExplorerView.AfterSelect
        If Not (e.Node Is Nothing) AndAlso (TypeOf e.Node Is SPTreeNode) Then
            UpdateOKButtonEnableStatus(CType(e.Node, SPTreeNode))
        End If
    End Sub

    ''' <summary>
    ''' The Static flag keeps its value across calls, so the first node is expanded only on the
    ''' first activation, while Refresh runs on every activation.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        Static doneInitialExpand As Boolean = False
        MyBase.OnActivated(e)
        Refresh()
        If Not (doneInitialExpand) Then
            doneInitialExpand = True
            ExplorerView.Nodes(0).Expand()
        End If
    End Sub

    Private Sub ReloadTree()
        Try
            ' The tree is rebuilt from the current root node, so the selection must be judged
            ' again after this call.
            ExplorerView.Reload(RootNode)
        Catch ex As System.Exception
            Throw New System.ApplicationException("Could not set as Show By Title", ex)
        End Try
    End Sub

    Private Function GetCurrentSelectedTreeNode() As SPTreeNode
        Dim sNode As Object = Nothing
        Dim treeN As SPTreeNode = Nothing
        Try
            ' A failure while reading the selection is treated as no selection instead of being
            ' raised.
            sNode = ExplorerView.SelectedNode
        Catch ex As Exception
            sNode = Nothing
        Finally
            ' Nodes that are not SPTreeNode instances also give Nothing, so callers only need a
            ' Nothing check.
            If (Not (sNode Is Nothing)) AndAlso (TypeOf sNode Is SPTreeNode) Then
                treeN = CType(sNode, SPTreeNode)
            End If
        End Try
        Return treeN
    End Function

    Private Sub UpdateOKButtonEnableStatus(ByVal selectedNode As SPTreeNode)

        ' BrowseFor at None means no type filter, so OK is enabled even with nothing selected.
        If BrowseFor = SPTreeNodeType.None Then
            cmdOK.Enabled = True
            Exit Sub
        End If

        If selectedNode IsNot Nothing Then
            ' The type is tested with a bitwise And, so OK is enabled when the node's type shares
            ' any bit with BrowseFor; this also allows BrowseFor to combine several types.
            If (selectedNode.Type And BrowseFor) <> 0 Then
                cmdOK.Enabled = True
            Else
                cmdOK.Enabled = False
            End If
        Else
            cmdOK.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' No value is stored here; reads and writes go directly to ExplorerView, as they do for
    ''' RootUrl below.
    ''' </summary>
    Public Property RequestManager() As RequestManagement.HttpRequestManager
        Get
            Return ExplorerView.RequestManager
        End Get
        Set(ByVal value As RequestManagement.HttpRequestManager)
            ExplorerView.RequestManager = value
        End Set
    End Property

    Public Property RootUrl() As String
        Get
            Return ExplorerView.RootUrl
        End Get
        Set(ByVal value As String)
            ExplorerView.RootUrl = value
        End Set
    End Property

End Class
End Namespace
