Imports System.Collections.ArrayList
Imports System.Collections.Generic
Imports System.Collections
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.Service

Namespace Pelvera.SharePoint.Remoting.UI
    ''' <summary>
    ''' The SPListView displays the SharePoint Document Library contents.
    ''' </summary>
    Partial Public Class SPListView
        Inherits ListView

        Public Event Initialize As InitializeEventHandler

        Public Event BeforeFilesLoad As BeforeFilesLoadEventHandler

        Friend Sub OnBeforeFilesLoad(ByVal e As BeforeFilesLoadEventArgs)
            RaiseEvent BeforeFilesLoad(Me, e)
        End Sub
        Public Event BeforeFileAdd As BeforeFileAddEventHandler

        Friend Sub OnBeforeFileAdd(ByVal e As BeforeFileAddEventArgs)
            RaiseEvent BeforeFileAdd(Me, e)
        End Sub

        Private m_showFolders As Boolean = True
        ''' <summary>
        ''' Gets or sets the value that indicates whether folder items has to be hided or not.
        ''' </summary>
        Public Property ShowFolders() As Boolean
            Get
                Return m_showFolders
            End Get
            Set(ByVal value As Boolean)
                m_showFolders = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the treeview object.
        ''' </summary>
        Friend Property SPTreeView() As SPTreeView

        ''' <summary>
        ''' Adds the specified node to list view
        ''' </summary>
        ''' <param name="node">Specified SPTreeNode object</param>
        Friend Sub AddNode(ByVal node As SPTreeNode)
            ' Changing ShowFolders affects only later AddNode calls; folder items already in the
            ' list stay. Files are always added.
            If m_showFolders = False AndAlso node.Type = SPTreeNodeType.Folder Then Return
            ' Invoke runs Items.Add on the control's thread and blocks the caller until it is
            ' done. Because it is always used, the control's handle must already exist when
            ' AddNode is called.
            Invoke(New AddListViewItem(AddressOf Items.Add), New SPListViewItem(node))
        End Sub

        ''' <summary>
        ''' Adds the specified node to list view
        ''' </summary>
        ''' <param name="node">Specified SPTreeNode object</param>
        ''' <param name="text">Text to be specified for second column</param>
        Friend Sub AddNode(ByVal node As SPTreeNode, ByVal text As String)
            If m_showFolders = False AndAlso node.Type = SPTreeNodeType.Folder Then Return
            Dim i As New SPListViewItem(node)
            i.SubItems.Add(text)
            Invoke(New AddListViewItem(AddressOf Items.Add), i)
        End Sub

        ''' <summary>
        ''' Adds the specified node to list view
        ''' </summary>
        ''' <param name="node">Specified TreeNode object</param>
        ''' <param name="columns">Text to be specified for second or other remaining columns</param>
        Friend Sub AddNode(ByVal node As SPTreeNode, ByVal columns As String())
            If m_showFolders = False AndAlso node.Type = SPTreeNodeType.Folder Then Return
            Dim ai As New SPListViewItem(node)
            ' Values fill the columns after Name, in array order; extra values beyond the defined
            ' columns are kept but not shown.
            For Each s As String In columns
                ai.SubItems.Add(s)
            Next
            Invoke(New AddListViewItem(AddressOf Items.Add), ai)
        End Sub

        ''' <summary>
        ''' Adds the specified node to list view
        ''' </summary>
        ''' <param name="node">Specified SPTreeNode object</param>
        ''' <param name="columns">Text to be specified for second or other remaining columns</param>
        Friend Sub AddNode(ByVal node As SPTreeNode, ByVal columns As Object())
            If m_showFolders = False AndAlso node.Type = SPTreeNodeType.Folder Then Return
            Dim ai As New SPListViewItem(node)
            For Each o As Object In columns
                ' Each element must be convertible to String with CType, or the cast throws before
                ' the item is added.
                Dim s As String = CType(o, String)
                ai.SubItems.Add(s)
            Next
            Invoke(New AddListViewItem(AddressOf Items.Add), ai)
        End Sub

        ''' <summary>
        ''' Adds the specified node to list view
        ''' </summary>
        ''' <param name="node">Specified SPTreeNode object</param>
        ''' <param name="columns">Text to be specified for second or other remaining columns</param>
        Friend Sub AddNode(ByVal node As SPTreeNode, ByVal columns As ArrayList)
            If m_showFolders = False AndAlso node.Type = SPTreeNodeType.Folder Then Return
            Dim ai As New SPListViewItem(node)
            For Each o As Object In columns
                Dim s As String = CType(o, String)
                ai.SubItems.Add(s)
            Next
            Invoke(New AddListViewItem(AddressOf Items.Add), ai)
        End Sub

        ''' <summary>
        ''' Adds the specified column in the ListView
        ''' </summary>
        ''' <param name="header">SPColumnHeader object</param>
        Friend Sub AddColumn(ByVal header As SPColumnHeader)
            If InvokeRequired Then
                ' Unlike AddNode, this calls Columns.Add directly when already on the UI thread.
                Invoke(New AddColumnHeader(AddressOf Columns.Add), header)
            Else
                Columns.Add(header)
            End If
        End Sub

        ''' <summary>
        ''' Clear ListView contents
        ''' </summary>
        Friend Sub LoadDefault()
            ' Invoke is synchronous, so the list is cleared before Initialize is raised. Handlers
            ' run on the caller's thread, which may not be the UI thread.
            If InvokeRequired Then Invoke(New LoadDefaultDelegate(AddressOf ClearAndLoadDefault)) Else ClearAndLoadDefault()
            RaiseEvent Initialize(Me, New EventArgs)
        End Sub

        Friend Sub ClearAndLoadDefault()
            ' Clear removes columns as well as items, so the Name column has to be added again. It
            ' becomes column 0, which shows node.Text.
            Clear()
            View = View.Details
            AddColumn(New SPColumnHeader("Name", 250, SPFieldType.Text))
        End Sub

        ''' <summary>
        ''' Raises the DoubleClick event.
        ''' </summary>
        ''' <param name="e">The event arguments.</param>
        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            Try
                OpenItem()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListView", "OnDoubleClick", ex.Message)
            Finally
                MyBase.OnDoubleClick(e)
            End Try
        End Sub

        ''' <summary>
        ''' Raises the KeyDown event.
        ''' </summary>
        ''' <param name="e">The event arguments.</param>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Try
                ' The selection is made before the base call, so KeyDown handlers already see
                ' every item selected.
                If e.Control And e.KeyCode = Keys.A Then
                    For Each item As ListViewItem In Items
                        item.Selected = True
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListView", "OnKeyDown", ex.Message)
            Finally
                MyBase.OnKeyDown(e)
            End Try
        End Sub

        ''' <summary>
        ''' Raises the KeyUp event.
        ''' </summary>
        ''' <param name="e">The event arguments.</param>
        Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
            Try
                Select Case e.KeyCode
                    ' Back and F5 need SPTreeView to be assigned. Otherwise the exception is only
                    ' logged and the key does nothing.
                    Case Keys.Enter
                        OpenItem()
                    Case Keys.Back
                        SPTreeView.GoBack()
                    Case Keys.F5
                        SPTreeView.Reload(CType(SPTreeView.SelectedNode, SPTreeNode))
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListView", "OnKeyUp", ex.Message)
            Finally
                MyBase.OnKeyUp(e)
            End Try
        End Sub

        ''' <summary>
        ''' Raises the ColumnClick event.
        ''' </summary>
        ''' <param name="e">The event arguments.</param>
        Protected Overrides Sub OnColumnClick(ByVal e As ColumnClickEventArgs)
            Try
                ' Every column must be an SPColumnHeader, or the cast fails and no sort happens.
                ' Assigning the sorter sorts at once. A new sorter per click is what drives the
                ' shared ascending/descending toggle.
                ListViewItemSorter = New ListViewColumnSorter(e.Column, CType(Columns(e.Column), SPColumnHeader).ColumnType)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListView", "OnColumnClick", ex.Message)
            Finally
                MyBase.OnColumnClick(e)
            End Try

        End Sub
        ''' <summary>
        ''' Opens the selected item.
        ''' </summary>
        Private Sub OpenItem()
            If Not Items.Count > 0 Then Return
            ' Only the focused item is opened, even when several are selected.
            Dim ViewItem As ListViewItem = FocusedItem
            If ViewItem Is Nothing Then Return
            ' Tag holds the SPTreeNode set by SPListViewItem. Items with any other Tag are
            ' ignored.
            If ViewItem.Tag IsNot Nothing AndAlso TypeOf ViewItem.Tag Is SPTreeNode Then
                Dim node As SPTreeNode = CType(ViewItem.Tag, SPTreeNode)
                ' Only non-file nodes are opened, by selecting them in the tree. Files do nothing
                ' here.
                If (node.Type <> SPTreeNodeType.File) Then
                    node.EnsureVisible()
                    SPTreeView.SelectedNode = node
                End If
            End If
        End Sub


        ''' <summary>
        ''' Implements the manual sorting of ListView items by columns.
        ''' </summary>
        Friend Class ListViewColumnSorter
            Implements System.Collections.IComparer

            Private ColumnToSort As Integer
            Private ColumnType As SPFieldType

            ' Specifies the order in which to sort (i.e. 'Ascending').
            Private Shared lastColumn As Integer = -1
            ''' <summary>
            ''' Shared across every sorter and every SPListView. The first click on a column sorts
            ''' ascending, a second click on the same column sorts descending, and a click on
            ''' another column resets to ascending.
            ''' </summary>
            Private Shared orderOfSort As Boolean = True

            ''' <summary>
            ''' Leaves the shared order untouched, so it sorts column 0 in whatever direction the
            ''' last click left.
            ''' </summary>
            Public Sub New()
                ' Initialize the column to '0'.
                ColumnToSort = 0
                ColumnType = SPFieldType.Text
            End Sub

            Public Sub New(ByVal col As Integer, ByVal colType As SPFieldType)
                ColumnToSort = col
                ColumnType = colType

                If lastColumn = ColumnToSort Then
                    orderOfSort = Not orderOfSort
                Else
                    orderOfSort = True

                End If
                lastColumn = ColumnToSort

            End Sub
            ''' <summary>
            ''' This method is inherited from the IComparer interface.  It compares the two objects passed.
            ''' </summary>
            ''' <param name="x">First object to be compared</param>
            ''' <param name="y">Second object to be compared</param>
            ''' <returns>The result of the comparison. "0" if equal, negative if 'x' is less than 'y' and positive if 'x' is greater than 'y'</returns>
            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

                Dim SubItemX As String = String.Empty
                Dim SubItemY As String = String.Empty
                Dim Temp1 As ListViewItem.ListViewSubItem = Nothing
                Dim Temp2 As ListViewItem.ListViewSubItem = Nothing
                Dim returnVal As Integer = 0
                Dim ListX As SPListViewItem = CType(x, SPListViewItem)
                Dim ListY As SPListViewItem = CType(y, SPListViewItem)

                ' An item with fewer sub-items than the sorted column compares as empty text.
                If ColumnToSort < ListX.SubItems.Count Then
                    Temp1 = ListX.SubItems(ColumnToSort)
                End If

                If ColumnToSort < ListY.SubItems.Count Then
                    Temp2 = ListY.SubItems(ColumnToSort)
                End If


                If Temp1 IsNot Nothing Then
                    SubItemX = Temp1.Text
                End If

                If Temp2 IsNot Nothing Then
                    SubItemY = Temp2.Text
                End If

                ' Dates are parsed with the current culture. If either value fails to parse, the
                ' two count as equal, so a blank date ties with every date.
                Select Case ColumnType
                    Case SPFieldType.DateTime
                        Try
                            Dim X1 As DateTime = DateTime.Parse(SubItemX)
                            Dim Y1 As DateTime = DateTime.Parse(SubItemY)
                            returnVal = DateTime.Compare(X1, Y1)
                        Catch ex As ArgumentNullException
                            returnVal = 0
                        Catch ex As FormatException
                            returnVal = 0
                        End Try
                    Case Else
                        Dim x1 As Double = 0
                        Dim y1 As Double = 0
                        ' Both values must parse as numbers, including currency and thousands
                        ' forms, for a numeric comparison. Then "9" sorts before "10", where text
                        ' order would put "10" first. Text-typed columns take this path too.
                        If (Double.TryParse(SubItemX, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, x1) And (Double.TryParse(SubItemY, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, y1))) Then
                            returnVal = x1.CompareTo(y1)
                        Else
                            ' If either value is not a number, a culture-sensitive text comparison
                            ' is used.
                            returnVal = [String].Compare(SubItemX, SubItemY)
                        End If
                End Select

                ' Determine whether the sort order is descending.
                If (orderOfSort = True) Then
                    ' Return the result of the comparison.
                    Return returnVal
                Else
                    ' Return the result of the comparison.
                    Return (0 - returnVal)
                End If
            End Function

        End Class

    End Class
End Namespace
