' Shows tree items as rows in a detail list, optionally filtering them and hiding folders, and
' keeps the list linked to a SharePointTreeView. Loader code feeds rows through the Add methods,
' which use Invoke to run Items.Add on the UI thread. AddItemWithValues first tests one field
' against FilterText before adding. ApplyLanguage or Refresh must run before data is added: they
' load the resource manager that LoadColumns reads to rebuild the single header column, then raise
' Loaded. Keyboard and double-click handlers move the tree selection, and column clicks install a
' ColumnSorter whose direction state is shared by every instance.
Imports System.Globalization
Imports System.Resources
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.UI
Imports SharePointDefinition

Namespace App.Lists
Public Class FilterListView

    ''' <summary>
    ''' Stays Nothing until ApplyLanguage or Refresh picks a resource set by product language.
    ''' LoadColumns reads it, so calling LoadColumns earlier would throw a null reference.
    ''' </summary>
    Dim rm As ResourceManager = Nothing

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Raised after the columns are rebuilt, on whichever thread called ApplyLanguage or Refresh,
    ''' which need not be the UI thread.
    ''' </summary>
    Public Event Loaded As SimpleEventHandler
    Public Event ItemSelected As ItemEventHandler
    ''' <summary>
    ''' An event can only be raised inside its declaring class, so other code in the assembly fires
    ''' ItemSelected through this wrapper, with this list as sender.
    ''' </summary>
    Friend Sub RaiseItemSelected(ByVal args As SelectionChangedArgs)
        RaiseEvent ItemSelected(Me, args)
    End Sub

    Public Event DataRequested As DataEventHandler
    ''' <summary>
    ''' Same wrapper pattern, letting assembly code fire DataRequested with this list as sender.
    ''' </summary>
    Friend Sub RaiseDataRequested(ByVal args As NodeEventArgs)
        RaiseEvent DataRequested(Me, args)
    End Sub

    ''' <summary>
    ''' When False, every Add method silently skips items whose NodeKind is Folder. A change affects
    ''' only items added afterwards.
    ''' </summary>
    Private _showFolders As Boolean = True
    Public Property ShowFolders() As Boolean
        Get
            Return _showFolders
        End Get
        Set(ByVal value As Boolean)
            _showFolders = value
        End Set
    End Property

    ''' <summary>
    ''' -1 turns filtering off in AddItemWithValues. 0 tests the node text, and 1 to 4 test the
    ''' value at that index. Any other value matches no case, so every item is dropped.
    ''' </summary>
    Private _filterMode As Integer = -1
    Public Property FilterMode() As Integer
        Get
            Return _filterMode
        End Get
        Set(ByVal value As Integer)
            _filterMode = value
        End Set
    End Property

    ''' <summary>
    ''' Read only by AddItemWithValues when FilterMode is not -1. Its leading and trailing markers
    ''' choose the kind of comparison.
    ''' </summary>
    Private _filterText As String = String.Empty
    Public Property FilterText() As String
        Get
            Return _filterText
        End Get
        Set(ByVal value As String)
            _filterText = value
        End Set
    End Property

    ''' <summary>
    ''' Target of double-click, Enter, Backspace and F5 navigation. If it is unset, those handlers
    ''' fail and the failure is logged.
    ''' </summary>
    Private _tree As SharePointTreeView
    Friend Property Tree() As SharePointTreeView
        Get
            Return _tree
        End Get
        Set(ByVal value As SharePointTreeView)
            _tree = value
        End Set
    End Property

    Friend Sub AddItem(ByVal node As ItemKey)
        ' Folders pass only when ShowFolders is True; every other kind always passes. Invoke runs
        ' Items.Add on the control's UI thread and blocks the caller until it finishes, so loaders
        ' on other threads can call this directly.
        If _showFolders OrElse node.NodeKind <> SPTreeNodeType.Folder Then
            Me.Invoke(New ItemAddHandler(AddressOf Items.Add), New ListItem2(node))
        End If
    End Sub

    Friend Sub AddItemWithText(ByVal node As ItemKey, ByVal text As String)
        If _showFolders OrElse node.NodeKind <> SPTreeNodeType.Folder Then
            Dim item As ListItem2 = New ListItem2(node)
            ' The text becomes the second column, after the item's own text in column 0.
            item.SubItems.Add(text)
            Me.Invoke(New ItemAddHandler(AddressOf Items.Add), item)
        End If
    End Sub

    Friend Sub AddItemWithSubItems(ByVal node As ItemKey, ByVal subItems As String())
        If _showFolders OrElse node.NodeKind <> SPTreeNodeType.Folder Then
            Dim item As ListItem2 = New ListItem2(node)
            ' Strings fill columns 1, 2 and so on in array order.
            For Each s As String In subItems
                item.SubItems.Add(s)
            Next
            Me.Invoke(New ItemAddHandler(AddressOf Items.Add), item)
        End If
    End Sub

    Friend Sub AddItemWithValues(ByVal node As ItemKey, ByVal values As Object())
        If _showFolders OrElse node.NodeKind <> SPTreeNodeType.Folder Then
            ' This is the unfiltered path: every value is added, and only here is the tooltip set
            ' from the node.
            If (_filterMode = -1) Then
                Dim item As ListItem2 = New ListItem2(node)
                item.ToolTipText = node.jtp
                For Each s As String In values
                    item.SubItems.Add(s)
                Next
                Me.Invoke(New ItemAddHandler(AddressOf Items.Add), item)
            Else
                Dim matched As Boolean = False
                ' Branch order matters: text with the fta() marker at both ends must be caught
                ' before the one-ended checks, or the start-only branch would take it. In every
                ' branch, mode 0 tests node.Text and modes 1 to 4 index into values, so values
                ' needs at least FilterMode + 1 entries.
                If _filterText.StartsWith(ResourceStrings.fta()) AndAlso _filterText.EndsWith(ResourceStrings.fta()) Then
                    Select Case _filterMode
                        Case 0
                            ' Trim removes asterisks from both ends only, so "*abc*" searches for
                            ' "abc". A match anywhere in the node text, ignoring case, counts.
                            If node.Text.IndexOf(_filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                matched = True
                            End If
                        Case 1
                            ' Late binding invokes the member named by ResourceStrings.ftb() on
                            ' the value, passing the trimmed text and a case-insensitive
                            ' comparison. A result of zero or more counts as a match.
                            If CallByName(values(1), ResourceStrings.ftb(), CallType.Get, _filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                matched = True
                            End If
                        Case 2
                            If CallByName(values(2), ResourceStrings.ftb(), CallType.Get, _filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                matched = True
                            End If
                        Case 3
                            If CallByName(values(3), ResourceStrings.ftb(), CallType.Get, _filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                matched = True
                            End If
                        Case 4
                            If CallByName(values(4), ResourceStrings.ftb(), CallType.Get, _filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                                matched = True
                            End If
                    End Select
                ElseIf _filterText.StartsWith(ResourceStrings.fta()) Then
                    ' Marker only at the start: mode 0 requires the node text to end with the
                    ' trimmed filter, so "abc" matches "xyzABC" but not "abcx".
                    Select Case _filterMode
                        Case 0
                            If node.Text.EndsWith(_filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 1
                            ' Here the result of the member named by ResourceStrings.ftc() is used
                            ' directly as the condition, so it must convert to Boolean.
                            If CallByName(values(1), ResourceStrings.ftc(), CallType.Get, _filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 2
                            If CallByName(values(2), ResourceStrings.ftc(), CallType.Get, _filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 3
                            If CallByName(values(3), ResourceStrings.ftc(), CallType.Get, _filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 4
                            If CallByName(values(4), ResourceStrings.ftc(), CallType.Get, _filterText.Trim("*"c), StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                    End Select
                ElseIf _filterText.EndsWith(ResourceStrings.fta()) Then
                    ' Marker only at the end: mode 0 requires the node text to start with the
                    ' trimmed filter, so "abc" matches "ABCdef" but not "xabc".
                    Select Case _filterMode
                        Case 0
                            If node.Text.StartsWith(_filterText.Trim("*"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 1
                            ' ResourceStrings.ftd() names the late-bound member for this branch
                            ' and the next.
                            If CallByName(values(1), ResourceStrings.ftd(), CallType.Get, _filterText.Trim("*"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 2
                            If CallByName(values(2), ResourceStrings.ftd(), CallType.Get, _filterText.Trim("*"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 3
                            If CallByName(values(3), ResourceStrings.ftd(), CallType.Get, _filterText.Trim("*"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 4
                            If CallByName(values(4), ResourceStrings.ftd(), CallType.Get, _filterText.Trim("*"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                    End Select
                ElseIf _filterText.StartsWith(ResourceStrings.fte()) Then
                    ' For text starting with the fte() marker, exclamation marks rather than
                    ' asterisks are trimmed from both ends before the prefix test.
                    Select Case _filterMode
                        Case 0
                            If node.Text.StartsWith(_filterText.Trim("!"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 1
                            If CallByName(values(1), ResourceStrings.ftd(), CallType.Get, _filterText.Trim("!"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 2
                            If CallByName(values(2), ResourceStrings.ftd(), CallType.Get, _filterText.Trim("!"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 3
                            If CallByName(values(3), ResourceStrings.ftd(), CallType.Get, _filterText.Trim("!"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 4
                            If CallByName(values(4), ResourceStrings.ftd(), CallType.Get, _filterText.Trim("!"c), System.StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                    End Select
                Else
                    ' No marker: an exact, case-insensitive equality test, with CStr converting
                    ' each value first.
                    Select Case _filterMode
                        Case 0
                            If node.Text.Equals(_filterText, StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 1
                            If String.Equals(CStr(values(1)), _filterText, StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 2
                            If String.Equals(CStr(values(2)), _filterText, StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 3
                            If String.Equals(CStr(values(3)), _filterText, StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If
                        Case 4
                            If String.Equals(CStr(values(4)), _filterText, StringComparison.InvariantCultureIgnoreCase) Then
                                matched = True
                            End If

                    End Select
                End If

                ' Unmatched items are discarded; changing FilterText later brings them back only
                ' if the caller adds them again.
                If matched Then

                    ' No tooltip is set on rows that pass the filter.
                    Dim item As ListViewItem = New ListItem2(node)
                    Dim s As String
                    For Each s In values
                        item.SubItems.Add(s)
                    Next
                    Me.Invoke(New ItemAddHandler(AddressOf Items.Add), item)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like AddItemWithSubItems, but the values come from an ArrayList and each element is
    ''' converted to String as it is added.
    ''' </summary>
    Friend Sub AddItemFromList(ByVal node As ItemKey, ByVal values As System.Collections.ArrayList)
        If _showFolders OrElse node.NodeKind <> SPTreeNodeType.Folder Then
            Dim item As ListItem2 = New ListItem2(node)
            For Each s As String In values
                item.SubItems.Add(s)
            Next
            Me.Invoke(New ItemAddHandler(AddressOf Items.Add), item)
        End If
    End Sub

    Friend Sub AddColumn(ByVal column As FieldColumnHeader)
        ' Calls directly when already on the UI thread, as LoadColumns does, and uses Invoke
        ' otherwise.
        If (Me.InvokeRequired) Then
            Me.Invoke(New ColumnAddHandler(AddressOf Columns.Add), column)
        Else
            Columns.Add(column)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the resource set by product language, fga() for Japanese and fdq() otherwise. It
    ''' then rebuilds the columns on the UI thread and raises Loaded. Unlike Refresh, it lets
    ''' exceptions reach the caller.
    ''' </summary>
    Friend Sub ApplyLanguage()
        If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = Pelvera.Windows.Application.Schedule.LanguageID.JAPANESE Then
            rm = New ResourceManager(ResourceStrings.fga(), System.Reflection.Assembly.GetExecutingAssembly)
        Else
            rm = New ResourceManager(ResourceStrings.fdq(), System.Reflection.Assembly.GetExecutingAssembly)
        End If

        If (Me.InvokeRequired) Then
            Me.Invoke(New LoadColumnsHandler(AddressOf LoadColumns))
        Else
            LoadColumns()
        End If

        RaiseEvent Loaded(Me, New EventArgs())
    End Sub

    Private Sub LoadColumns()
        ' Clear removes all items and columns, so rows added before this call are lost. Column
        ' loading must therefore come before data loading.
        MyBase.Clear()
        MyBase.View = View.Details
        ' The single header is 250 pixels wide and typed Text, so ColumnSorter uses numeric order
        ' only when both cells parse as numbers.
        Dim column As FieldColumnHeader = New FieldColumnHeader(rm.GetString(ResourceStrings.ekt()), 250, SPFieldType.Text)
        Me.AddColumn(column)
    End Sub

    ''' <summary>
    ''' Exceptions are logged and swallowed, and the base handler always runs, so DoubleClick
    ''' subscribers still fire.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        Try
            NavigateToFocusedItem()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fsw(), ResourceStrings.fsz(), ex.Message)
        Finally
            MyBase.OnDoubleClick(e)
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' Ctrl+A selects every row; the base handler still runs afterwards in Finally.
            If e.Control And e.KeyCode = Keys.A Then
                Dim listItem As ListViewItem
                For Each listItem In Me.Items
                    listItem.Selected = True
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fsw(), ResourceStrings.fsy(), ex.Message)
        Finally
            MyBase.OnKeyDown(e)
        End Try
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' Backspace moves the tree to the parent node and F5 reloads the tree's selected node,
            ' so the list follows tree navigation.
            Select Case e.KeyCode
                Case Keys.Enter
                    NavigateToFocusedItem()
                Case Keys.Back
                    Tree.SelectParentNode()
                Case Keys.F5
                    Tree.ReloadNode(Tree.SelectedNode)
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fsw(), ResourceStrings.fmx(), ex.Message)
        Finally
            MyBase.OnKeyUp(e)
        End Try
    End Sub

    Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Try
            ' The cast assumes the clicked column is a FieldColumnHeader. If it is not, the
            ' failure is logged and the previous sorter stays. Assigning ListViewItemSorter sorts
            ' the list at once.
            Me.ListViewItemSorter = New ColumnSorter(e.Column, CType(Me.Columns(e.Column), FieldColumnHeader).FieldType)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fsw(), ResourceStrings.fsx(), ex.Message)
        Finally
            MyBase.OnColumnClick(e)
        End Try
    End Sub

    ''' <summary>
    ''' Shadows hides Control.Refresh only for calls made through a FilterListView reference; a call
    ''' through a Control reference runs the base repaint instead. It does the same work as
    ''' ApplyLanguage, but logs errors instead of throwing them.
    ''' </summary>
    Public Shadows Sub Refresh()
        Try
            If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = Pelvera.Windows.Application.Schedule.LanguageID.JAPANESE Then
                rm = New ResourceManager(ResourceStrings.fga(), System.Reflection.Assembly.GetExecutingAssembly)
            Else
                rm = New ResourceManager(ResourceStrings.fdq(), System.Reflection.Assembly.GetExecutingAssembly)
            End If


            If (Me.InvokeRequired) Then
                Me.Invoke(New LoadColumnsHandler(AddressOf LoadColumns))
            Else
                LoadColumns()
            End If

            RaiseEvent Loaded(Me, New EventArgs())
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fsw(), ResourceStrings.eeo(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only non-file nodes are followed: the tree scrolls to the node and selects it. File rows,
    ''' rows without an ItemKey tag, and an empty or unfocused list do nothing.
    ''' </summary>
    Private Sub NavigateToFocusedItem()
        If Items.Count > 0 Then
            Dim li As ListViewItem = FocusedItem
            If Not li Is Nothing Then
                If Not li.Tag Is Nothing AndAlso TypeOf li.Tag Is ItemKey Then
                    Dim fs As ItemKey = li.Tag
                    If (fs.NodeKind <> SPTreeNodeType.File) Then
                        fs.EnsureVisible()
                        Tree.SelectedNode = fs
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Orders rows by one column, as dates, numbers or text, and reverses direction when the same
    ''' column is clicked again.
    ''' </summary>
    Friend Class ColumnSorter
        Implements IComparer

        Private _column As Integer = 0
        Private _fieldType As SPFieldType = SPFieldType.Text

        ''' <summary>
        ''' These fields are Shared, so direction state spans all sorters in all lists. Example:
        ''' clicking column 2 sorts ascending, clicking it again sorts descending, and then clicking
        ''' column 0 sorts ascending.
        ''' </summary>
        Private Shared lastColumn As Integer = -1
        Private Shared sortAscending As Boolean = True

        ''' <summary>
        ''' Leaves column 0, Text type and the shared direction state untouched.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(ByVal column As Integer, ByVal fieldType As SPFieldType)
            _column = column
            _fieldType = fieldType
            If (lastColumn = _column) Then
                sortAscending = Not sortAscending
            Else
                sortAscending = True
            End If
            lastColumn = _column

        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim xText As String = String.Empty
            Dim yText As String = String.Empty

            Dim xItem As ListViewItem.ListViewSubItem = Nothing
            Dim yItem As ListViewItem.ListViewSubItem = Nothing
            Dim r As Integer = 0

            ' Both rows must be ListItem2; any other row type makes the implicit conversion throw.
            Dim myX As ListItem2 = x
            Dim myY As ListItem2 = y


            ' A row with fewer subitems than the column index compares as empty text.
            If _column < myX.SubItems.Count Then
                xItem = myX.SubItems(_column)
            End If

            If _column < myY.SubItems.Count Then
                yItem = myY.SubItems(_column)
            End If


            If Not xItem Is Nothing Then
                xText = xItem.Text
            End If

            If Not yItem Is Nothing Then
                yText = yItem.Text
            End If

            Select Case _fieldType
                ' If either cell fails to parse as a date, the pair compares as equal.
                Case SPFieldType.DateTime
                    Try
                        Dim x2 As DateTime = DateTime.Parse(xText)
                        Dim y2 As DateTime = DateTime.Parse(yText)
                        r = DateTime.Compare(x2, y2)

                    Catch ex As System.ArgumentNullException
                        r = 0
                    Catch ex2 As System.FormatException
                        r = 0
                    End Try
                Case Else
                    Dim n1 As Double
                    Dim n2 As Double
                    ' And evaluates both parses even when the first fails. Numeric order applies
                    ' only when both cells parse: "10" versus "9" gives 10 > 9, whereas text order
                    ' would put "10" first.
                    If (Double.TryParse(xText, NumberStyles.Any, CultureInfo.CurrentCulture, n1) And Double.TryParse(yText, NumberStyles.Any, CultureInfo.CurrentCulture, n2)) Then
                        r = n1.CompareTo(n2)
                    Else
                        ' Falls back to String.Compare, which is culture-sensitive and
                        ' case-sensitive.
                        r = String.Compare(xText, yText)
                    End If

            End Select

            ' Descending order negates the result; equal pairs stay 0 either way.
            If (sortAscending) Then
                Return r
            Else
                Return -r
            End If

        End Function
    End Class

    Public Delegate Sub DataEventHandler(ByVal sender As Object, ByVal e As NodeEventArgs)
    Public Delegate Sub SimpleEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Signatures match Columns.Add and Items.Add, so those methods can be bound to delegates and
    ''' passed to Control.Invoke.
    ''' </summary>
    Private Delegate Function ColumnAddHandler(ByVal header As ColumnHeader) As Integer
    Private Delegate Function ItemAddHandler(ByVal item As ListViewItem) As ListViewItem
    Private Delegate Sub LoadColumnsHandler()
    Public Delegate Sub ItemEventHandler(ByVal sender As Object, ByVal e As SelectionChangedArgs)

End Class
End Namespace
