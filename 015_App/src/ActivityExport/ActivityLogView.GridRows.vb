' Adds rows to flat grids and nodes to tree grids, and fills a tree with the details of one
' object. The two row helpers build and style a DataGridViewRow off the grid, then add it through
' dataGrid.Invoke so Rows.Add runs on the grid's own thread. The two permission-node helpers share
' currentParentUrl and nodeCount with the rest of the class. The first call only records the
' parent URL, and later calls add only items whose parent path equals it.
Imports AdvancedSearchRuleWizard
Imports Logging
Imports TreeGrid

Namespace ActivityExport
Partial Public Class ActivityLogView

#Region "UI Utility Methods"

    ''' <summary>
    ''' The last argument is applied to cell 0 only, overriding the row-wide alignment given by the
    ''' one before it. Comment-type rows are drawn in red.
    ''' </summary>
    Private Sub AddDataRow(ByVal dataGrid As DataGridView, ByVal itemArray As Object(), Optional ByVal isBold As Boolean = False, Optional ByVal isCommentType As Boolean = False, Optional ByVal horizontalAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal verticalAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)

        Dim row As New DataGridViewRow()
        row.CreateCells(dataGrid, itemArray)

        If (isBold) Then
            row.DefaultCellStyle.Font = New System.Drawing.Font(dataGrid.DefaultCellStyle.Font, FontStyle.Bold)
        End If

        row.DefaultCellStyle.Alignment = horizontalAlignment
        row.Cells(0).Style.Alignment = verticalAlignment

        If isCommentType Then
            row.DefaultCellStyle.ForeColor = Color.Red
        End If


        ' Control.Invoke waits until the grid's owning thread has added the row, so this can be
        ' called from a worker thread.
        dataGrid.Invoke(New AddRowDelegate(AddressOf dataGrid.Rows.Add), New Object() {row})
    End Sub

    ''' <summary>
    ''' The row's Tag records which column holds the link. A bold, non-comment row keeps that cell
    ''' as created and styles it underlined blue. Otherwise the cell is replaced by a plain text
    ''' cell with the same value, so it no longer uses the column's own cell type.
    ''' </summary>
    Private Sub AddLinkRow(ByVal dataGrid As DataGridView, ByVal itemArray As Object(), ByVal isBold As Boolean, ByVal columnIndex As Integer, ByVal isCommentType As Boolean)

        Dim row As New DataGridViewRow()
        row.CreateCells(dataGrid, itemArray)

        row.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        row.Tag = columnIndex

        If isBold And Not isCommentType Then
            row.Cells(columnIndex).Style.Font = New System.Drawing.Font(dataGrid.DefaultCellStyle.Font, FontStyle.Underline)
            row.Cells(columnIndex).Style.ForeColor = System.Drawing.Color.Blue
        Else
            row.Cells(columnIndex) = New DataGridViewTextBoxCell()
            row.Cells(columnIndex).Value = itemArray(columnIndex)
        End If

        dataGrid.Invoke(New AddRowDelegate(AddressOf dataGrid.Rows.Add), New Object() {row})
    End Sub

    Private Sub AddPermissionNode(ByVal csi As TreeGridNode, ByVal itemArray As Object(), ByVal isBold As Boolean, ByVal columnIndex As Integer, ByVal isCommentType As Boolean, ByVal permissionLevel As Short)
        ' Changes the caller's array in place: the subsite marker and trailing spaces are removed
        ' from the first value.
        itemArray(0) = itemArray(0).ToString().Replace(StringResources.SubsiteMarker(), "").TrimEnd()
        Dim parentUrl As String
        Dim separatorIndex As Integer

        ' While no parent is recorded, the item is not added. Instead its URL, minus trailing
        ' slashes, becomes the parent for the items that follow.
        If (Not String.IsNullOrEmpty(currentParentUrl)) Then

            ' The parent is the URL up to its last slash, so a/b/c gives a/b. A URL with no slash
            ' makes Substring throw, and that is not caught here.
            parentUrl = CStr(itemArray(0))
            separatorIndex = parentUrl.LastIndexOf("/"c)
            parentUrl = parentUrl.Substring(0, separatorIndex)

            ' For the contents type, a parent ending in the list or item panel suffix drops one
            ' more trailing segment before the comparison.
            If String.Equals(selectedCommentType _
            , StringResources.ContentsType()) AndAlso (parentUrl.EndsWith(StringResources.ListPanelSuffix()) _
            Or parentUrl.EndsWith(StringResources.ItemPanelSuffix())) Then
                separatorIndex = parentUrl.LastIndexOf("/"c)
                parentUrl = parentUrl.Substring(0, separatorIndex)
            End If

            ' Items under any other parent are dropped without notice.
            If String.Equals(currentParentUrl, parentUrl) Then
                ' Level 0 adds one leaf with image 6 and counts it in nodeCount. Any other level
                ' adds a bold node whose only child is a second copy of the same values, and that
                ' node is not counted.
                If permissionLevel = 0 Then
                    Dim node As TreeGridNode = csi.Nodes().Add(itemArray)
                    node.TreeImageIndex = 6
                    nodeCount += 1
                Else

                    Dim f As TreeGridNode

                    f = csi.Nodes().Add(itemArray)


                    Dim boldF As New Font(CType(csi, DataGridViewRow).DefaultCellStyle.Font, FontStyle.Bold)
                    CType(f, DataGridViewRow).DefaultCellStyle.Font = boldF
                    f.TreeImageIndex = 6

                    f.Nodes().Add(itemArray)

                End If
            End If
        Else
            currentParentUrl = itemArray(0).ToString().TrimEnd("/"c)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same parent matching and node layout as AddPermissionNode, but the nodes get no
    ''' tree image.
    ''' </summary>
    Private Sub AddPermissionNodeWithoutImage(ByVal csi As TreeGridNode, ByVal itemArray As Object(), ByVal isBold As Boolean, ByVal columnIndex As Integer, ByVal isCommentType As Boolean, ByVal permissionLevel As Short)
        itemArray(0) = itemArray(0).ToString().Replace(StringResources.SubsiteMarker(), "").TrimEnd()
        Dim parentUrl As String
        Dim separatorIndex As Integer

        If (Not String.IsNullOrEmpty(currentParentUrl)) Then

            parentUrl = CStr(itemArray(0))
            separatorIndex = parentUrl.LastIndexOf("/"c)
            parentUrl = parentUrl.Substring(0, separatorIndex)

            If String.Equals(selectedCommentType _
            , StringResources.ContentsType()) AndAlso (parentUrl.EndsWith(StringResources.ListPanelSuffix()) Or parentUrl.EndsWith(StringResources.ItemPanelSuffix())) Then
                separatorIndex = parentUrl.LastIndexOf("/"c)
                parentUrl = parentUrl.Substring(0, separatorIndex)
            End If

            If String.Equals(currentParentUrl, parentUrl) Then
                If permissionLevel = 0 Then
                    csi.Nodes().Add(itemArray)
                    nodeCount += 1
                Else

                    Dim f As TreeGridNode

                    f = csi.Nodes().Add(itemArray)
                    Dim boldF As New Font(CType(csi, DataGridViewRow).DefaultCellStyle.Font, FontStyle.Bold)
                    CType(f, DataGridViewRow).DefaultCellStyle.Font = boldF

                    f.Nodes().Add(itemArray)

                End If
            End If
        Else
            currentParentUrl = itemArray(0).ToString().TrimEnd("/"c)
        End If
    End Sub

    Private Sub LoadObjectDetails(ByVal csi As TreeGridView, ByVal objectType As String, ByVal objectUrl As String)
        ' The result is stored in the objectDetails field. It is created outside the Try, so a
        ' constructor failure reaches the caller.
        objectDetails = New ObjectPermissionDetails(objectType, objectUrl)


        Try

            If objectDetails IsNot Nothing Then
                ' Thumbnails go through AddObjectNodes and the other three lists through
                ' AddChildNodes, each gated by its checkbox. An exception from any of them stops
                ' the remaining ones and is logged.
                AddObjectNodes(csi, objectDetails.GetThumbnails(), chkShowThumbnails.Checked)
                AddChildNodes(csi, objectDetails.GetSystemFolders(), chkShowSystemFolders.Checked)
                AddChildNodes(csi, objectDetails.GetViewPermissions(), chkShowViewPermissions.Checked)
                AddChildNodes(csi, objectDetails.GetObjects(), chkShowObjects.Checked)
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.ObjectDetailsSource(), ex.Message)
        End Try

    End Sub


#End Region

End Class
End Namespace
