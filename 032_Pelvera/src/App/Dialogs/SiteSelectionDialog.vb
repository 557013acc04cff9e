' Implements a Windows Forms dialog for picking a site node from a tree held by the Explorer
' control. The dialog keeps almost no state of its own: SiteUrl, Callback and TreeNodeFilter all
' forward to Explorer. The OK button depends on SelectedNodeType, and ApplyOKButtonGating
' re-evaluates it when that value is set or a SiteTreeNode is selected. The title/name radios
' rebuild the tree from the first root node. The Selected* read-only properties read the current
' tree selection and fall back to empty or default values when no SiteTreeNode is selected.
Imports Pelvera.SharePoint.Remoting.UI

Namespace App.Dialogs

    Public Class SiteSelectionDialog

#Region "Declaration"
        ''' <summary>
        ''' Backs SelectedNodeType. While it stays None, ApplyOKButtonGating enables OK for any
        ''' selection or none.
        ''' </summary>
        Private filterType_ As SPTreeNodeType = SPTreeNodeType.None
#End Region

#Region "Constructor"
        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' SiteUrl and Callback forward to Explorer, so these assignments configure the tree before
        ''' PopulateRoot is called.
        ''' </summary>
        Public Sub New(ByVal siteUrl_ As String, ByVal callback_ As i.SelectionHandler)
            MyBase.New()
            InitializeComponent()
            Me.SiteUrl = siteUrl_
            Me.Callback = callback_
            Me.Explorer.PopulateRoot()
        End Sub

#End Region

#Region "Properties"

        Public Property Banner() As String
            Get
                Return Me.lblBanner.Text
            End Get
            Set(ByVal banner_ As String)
                Me.lblBanner.Text = banner_
            End Set
        End Property

        ''' <summary>
        ''' Despite the name, the getter returns the tree's first root node, not the user's
        ''' selection. An empty tree or a root that is not a SiteTreeNode surfaces as an
        ''' ApplicationException that wraps the original error. The setter adds a root through
        ''' AddRoot rather than selecting anything.
        ''' </summary>
        Public Property SelectedSite() As SiteTreeNode
            Get
                Dim root_ As SiteTreeNode = Nothing
                Try
                    root_ = CType(Me.Explorer.Nodes(0), SiteTreeNode)
                Catch ex_ As Exception
                    Throw New System.ApplicationException(Resources.RootFetchFailure, ex_)
                End Try
                Return root_
            End Get
            Set(ByVal value As SiteTreeNode)
                Try
                    Me.Explorer.AddRoot(value)
                Catch ex_ As Exception
                    Throw New System.ApplicationException(Resources.RootSetFailure, ex_)
                End Try
            End Set
        End Property

        Public Property TreeNodeFilter() As SPTreeNodeType
            Get
                Return Me.Explorer.Filter
            End Get
            Set(ByVal value As SPTreeNodeType)
                Me.Explorer.Filter = value
            End Set
        End Property

        Public Property SelectedNodeType() As SPTreeNodeType
            Get
                Return Me.filterType_
            End Get
            Set(ByVal value As SPTreeNodeType)
                ' This is a plain numeric comparison, not a flag test. If the filter's value were
                ' 4, a value of 2 would be stored and OK re-gated, while 8 would throw.
                If value <= Me.TreeNodeFilter Then
                    Me.filterType_ = value
                    Me.ApplyOKButtonGating(Me.GetSelectedNode)
                Else
                    Throw New System.ApplicationException(Resources.FilterTypeExceptionMessage)
                End If
            End Set
        End Property

        Public ReadOnly Property SelectedSiteName() As String
            Get
                Dim node_ As SiteTreeNode = Me.GetSelectedNode()
                If (node_ Is Nothing) Then
                    Return String.Empty
                Else
                    Return node_.NodeText
                End If
            End Get
        End Property

        Public ReadOnly Property SelectedSiteId() As Guid
            Get
                Dim node_ As SiteTreeNode = Me.GetSelectedNode()
                If (node_ Is Nothing) Then
                    ' For the Guid return type, Nothing yields Guid.Empty.
                    Return Nothing
                Else
                    Return node_.NodeKey
                End If
            End Get
        End Property

        Public ReadOnly Property SelectedNodeKind() As SPTreeNodeType
            Get
                Dim node_ As SiteTreeNode = Me.GetSelectedNode()
                If (node_ Is Nothing) Then
                    Return SPTreeNodeType.None
                Else
                    Return node_.NodeType
                End If
            End Get
        End Property

#End Region


#Region "Control Event Handlers"
        Private Sub OptShowByTitle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowByTitleRadio.CheckedChanged
            If Me.Explorer.ShowByTitle = False Then
                Me.Explorer.ShowByTitle = True
                ' PopulateTree rebuilds from SelectedSite, so the tree is refilled from its first
                ' root node under the new display mode.
                Me.PopulateTree()
            End If
        End Sub

        Private Sub OptShowByName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowByNameRadio.CheckedChanged
            If Me.Explorer.ShowByTitle = True Then
                Me.Explorer.ShowByTitle = False
                Me.PopulateTree()
            End If
        End Sub

        Private Sub ExplorerView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles Explorer.AfterSelect
            If e.Node Is Nothing = False AndAlso TypeOf e.Node Is SiteTreeNode Then
                Me.ApplyOKButtonGating(CType(e.Node, SiteTreeNode))
            End If
        End Sub

        Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
            ' A Static local in an instance method lives per dialog instance. Refresh runs on
            ' every activation, but the root is expanded only the first time, and Nodes(0) throws
            ' if the tree has no root.
            Static formLoaded_ As Boolean = False
            MyBase.OnActivated(e)
            Me.Refresh()
            If formLoaded_ = False Then
                formLoaded_ = True
                Me.Explorer.Nodes(0).Expand()
            End If
        End Sub

#End Region

#Region "Private Methods"
        Private Sub PopulateTree()
            Try
                Me.Explorer.Populate(Me.SelectedSite)
            Catch ex_ As Exception
                Throw New System.ApplicationException(Resources.PopulateSiteTreeFailure, ex_)
            End Try
        End Sub

        ''' <summary>
        ''' Any exception from reading SelectedNode, and any selection that is not a SiteTreeNode,
        ''' both become Nothing. Callers therefore only need a Nothing check.
        ''' </summary>
        Private Function GetSelectedNode() As SiteTreeNode
            Dim obj_ As Object = Nothing
            Dim node_ As SiteTreeNode = Nothing
            Try
                obj_ = Me.Explorer.SelectedNode
            Catch ex_ As Exception
                obj_ = Nothing
            Finally
                If obj_ IsNot Nothing AndAlso TypeOf obj_ Is SiteTreeNode Then
                    node_ = CType(obj_, SiteTreeNode)
                End If
            End Try
            Return node_
        End Function

        ''' <summary>
        ''' Flags are tested with a bitwise And. For example, a node of type 5 (bits 1 and 4) passes
        ''' a required type of 4 because 5 And 4 = 4, but fails a required type of 2 because 5 And 2
        ''' = 0. With a required type other than None and no node selected, OK is disabled.
        ''' </summary>
        Private Sub ApplyOKButtonGating(ByVal node_ As SiteTreeNode)
            If Me.SelectedNodeType = SPTreeNodeType.None Then
                Me.OkButton.Enabled = True
            ElseIf node_ Is Nothing = False Then
                If (node_.NodeType And Me.SelectedNodeType) <> 0 Then
                    Me.OkButton.Enabled = True
                Else
                    Me.OkButton.Enabled = False
                End If
            Else
                Me.OkButton.Enabled = False
            End If
        End Sub
#End Region

        Public Property Callback() As i.SelectionHandler
            Get
                Return Me.Explorer.Callback
            End Get
            Set(ByVal value As i.SelectionHandler)
                Me.Explorer.Callback = value
            End Set
        End Property

        Public Property SiteUrl() As String
            Get
                Return Me.Explorer.SiteUrl
            End Get
            Set(ByVal value As String)
                Me.Explorer.SiteUrl = value
            End Set
        End Property

    End Class
End Namespace
