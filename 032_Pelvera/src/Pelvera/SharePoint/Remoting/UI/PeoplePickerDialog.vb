Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.PeopleManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting.UI

    ''' <summary>
    ''' Represents the people picker dialog which allows the users to select principals
    ''' (Users/Groups) across the Active Directory.
    ''' </summary>
    Public Class PeoplePickerDialog

#Region " Windows Form Designer generated code "
        ''' <summary>
        ''' StartProcess raises ProcessStart, and onprocessstart dispatches on its name. Every
        ''' change to a list view made from that path goes through Invoke, so it runs on the
        ''' control's thread whichever thread raised the event.
        ''' </summary>
        Private WithEvents _processStatusUpdater As New ProcessStatusUpdater(False, ProcessStartThreadUsage.CreateNewThreadEverytime)
#End Region

        Private _AllowMultiSelect As Boolean = True
        Private _spWeb As SPWeb = Nothing
        Private Const bannerTextForSingleSelect As String = "Search for people and groups from the directory service. Type a name to find, select the name in the list."
        Private Const bannerTextForMultiSelect As String = "Search for people and groups from the directory service. Type a name to find, select the name or names in the list."
        Private _PickedPrincipals As List(Of Principal) = Nothing
        Private _maxSearchResult As Integer = 200

        ''' <summary>
        ''' Initialize the instance of <c>People Picker</c> dialog for the web specified by <paramref name="web" />. 
        ''' </summary>
        Public Sub New(ByVal web As SPWeb)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            _spWeb = web
        End Sub

        Public Sub New(ByVal web As SPWeb, ByVal simple As Boolean)
            Me.New(web)

            ' Simple mode allows a single pick: the picker panel is hidden and only one row can be
            ' selected.
            If simple Then
                _AllowMultiSelect = False
                Me.BottomPanel.Visible = False
                Me.BannerLabel.Text = bannerTextForSingleSelect
                Me.PeopleListView.MultiSelect = False
            End If

        End Sub

#Region " Local Methods and Functions "

        Private Sub UpdateRowCountLabel()
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(AddressOf UpdateRowCountLabel))
                Return
            End If
            If _AllowMultiSelect Then
                Me.RowCountLabel1.Text = Me.PeopleListView.Items.Count & " objects found"
            Else
                Me.RowCountLabel2.Text = Me.PeopleListView.Items.Count & " objects found"
            End If
        End Sub

        Private Sub ClearPeopleListViewSorter()
            Me.PeopleListView.ListViewItemSorter = Nothing
        End Sub

        Private Sub PreparePickedPeopleList()
            ' The list is built on the first read of People and then kept. Later changes to the
            ' picker list are not reflected. If building fails part way, the partial list is the
            ' one returned.
            If _PickedPrincipals Is Nothing Then
                Try
                    _PickedPrincipals = New List(Of Principal)
                    For Each pickerItem As ListViewItem In Me.PickerListView.Items
                        _PickedPrincipals.Add(New Principal(CType(pickerItem.Tag, String), pickerItem.Text))
                    Next
                Catch exp As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("PeoplePickerDialog", "PreparePickedPeopleList", exp.Message)
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Find the item.
        ''' </summary>
        Private Sub FindItem()
            Try
                ' Text made only of whitespace counts as empty, and no search starts.
                If Not String.IsNullOrEmpty(Me.FindPeopleTextBox.Text.Trim) Then
                    Me.PeopleListView.Items.Clear()
                    Me.PeopleListView.BeginUpdate()

                    _processStatusUpdater.StartProcess(Me, "Search", Nothing)
                Else
                    MessageBox.Show("Please specify the search text to list out the available matches.", "Search text", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PeoplePickerDialog", "FindItem", exp.Message)
            Finally
                Me.PeopleListView.EndUpdate()
                ' The single-select layout shows the count in RowCountLabel2, which lies outside
                ' the panels.
                If _AllowMultiSelect Then
                    Me.RowCountLabel1.Text = Me.PeopleListView.Items.Count & " objects found"
                Else
                    Me.RowCountLabel2.Text = Me.PeopleListView.Items.Count & " objects found"
                End If
            End Try
        End Sub


        ''' <summary>
        ''' Add item to pick
        ''' </summary>
        Private Sub AddItems()
            Dim totalCount As Integer = 0
            Dim currentCount As Integer = 0

            Try
                _processStatusUpdater.MarqueeStyle = False
                totalCount = Me.PeopleListView.SelectedItems.Count
                Me.PickerListView.Invoke(New MethodInvoker(AddressOf Me.PickerListView.BeginUpdate))

                ' In single-select mode the picker holds at most one entry, so the previous pick
                ' is dropped first.
                If Not _AllowMultiSelect Then Me.PickerListView.Invoke(New MethodInvoker(AddressOf Me.PickerListView.Items.Clear))

                For Each item As ListViewItem In Me.PeopleListView.SelectedItems
                    ' The picker item key is the account name, so the same account is never added
                    ' twice.
                    If Not Me.PickerListView.Items.ContainsKey(item.SubItems(0).Text) Then
                        Dim pickerItem As ListViewItem

                        ' This calls Items.Add(key, text, imageKey). The key is the account name
                        ' and the text is the display name. PreparePickedPeopleList reads the Tag
                        ' and the Text back in that order.
                        pickerItem = Me.PickerListView.Invoke(New AddPickerItem(AddressOf Me.PickerListView.Items.Add), item.SubItems(0).Text, item.SubItems(1).Text, "")
                        pickerItem.Tag = item.SubItems(0).Text

                    End If

                    currentCount = currentCount + 1
                    ' "/" is floating division and CInt rounds. With 3 selected, the steps report
                    ' 33, 67 and 100. When nothing is selected the loop does not run, so there is
                    ' no division by zero.
                    _processStatusUpdater.OnProcessStatusUpdate("Adding selected people...", CInt(currentCount / totalCount * 100))
                Next

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PeoplePickerDialog", "AddItems", exp.Message)
            Finally
                Me.PickerListView.Invoke(New MethodInvoker(AddressOf Me.PickerListView.EndUpdate))
            End Try
        End Sub


        ''' <summary>
        ''' Search items across the active directory.
        ''' </summary>
        Private Sub SearchItems()
            Dim request As HttpRequestManager = Nothing
            Dim handler As PeopleSearchHandler = Nothing

            Try
                _processStatusUpdater.OnProcessStatusUpdate("Please wait while your query is processed...")
                _processStatusUpdater.MarqueeStyle = True

                ' With no sorter set, results stay in arrival order and each Add avoids a re-sort.
                ' The user reapplies a sort by clicking a column header.
                Me.PeopleListView.Invoke(New MethodInvoker(AddressOf ClearPeopleListViewSorter))

                request = _spWeb.RequestManager
                ' A new handler is made for each search, so its result counter starts at zero
                ' every time.
                handler = New PeopleSearchHandler(Me)
                request.SendRequest(RequestType.CollectPrincipal, handler, False, "")

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PeoplePickerDialog", "SearchItems", exp.Message)
            Finally
                handler = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Remove items from the list.
        ''' </summary>
        Private Sub RemoveItems()
            Dim totalCount As Integer = 0
            Dim currentCount As Integer = 0

            Try
                _processStatusUpdater.MarqueeStyle = False

                totalCount = Me.PickerListView.SelectedItems.Count
                Me.PickerListView.Invoke(New MethodInvoker(AddressOf Me.PickerListView.BeginUpdate))

                For Each item As ListViewItem In Me.PickerListView.SelectedItems
                    Me.PickerListView.Invoke(New RemovePickerItem(AddressOf Me.PickerListView.Items.Remove), item)

                    currentCount = currentCount + 1
                    _processStatusUpdater.OnProcessStatusUpdate("Removing selected people...", CInt(currentCount / totalCount * 100))
                Next

            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PeoplePickerDialog", "RemoveItems", exp.Message)
            Finally
                Me.PickerListView.Invoke(New MethodInvoker(AddressOf Me.PickerListView.EndUpdate))
            End Try
        End Sub

#End Region

#Region " Public Control Event Handlers "

        ''' <summary>
        ''' Handle the <c>Search</c> button click event.
        ''' </summary>
        ''' <param name="sender">Search button of the picker dialog.</param>
        ''' <param name="e">Argument list for this event.</param>
        Private Sub SearchBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchButton.Click
            FindItem()
        End Sub

        ''' <summary>
        ''' Handle the <c>Add</c> button click event.
        ''' </summary>
        ''' <param name="sender">Add button of the picker dialog.</param>
        ''' <param name="e">Argument list for this event.</param>
        Private Sub AddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
            _processStatusUpdater.StartProcess(Me, "Add", Nothing)
        End Sub

        ''' <summary>
        ''' Handle the drag enter event when user drag the selected element from
        ''' people list view and hover over the picker list view.
        ''' </summary>
        ''' <param name="sender">Potential recipient of the drop operation.</param>
        ''' <param name="e">A Drag event.</param>
        Private Sub PickerListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PickerListView.DragEnter
            ' Only a drag carrying an Int32 is accepted. That is the selection count set by
            ' PeopleListView_ItemDrag.
            If e.Data.GetDataPresent(GetType(Int32)) Then
                e.Effect = DragDropEffects.Copy
            End If
        End Sub

        ''' <summary>
        ''' Handle the <c>Delete</c> key up event on the picker list view to remove the selected
        ''' item(s) from the view.
        ''' </summary>
        ''' <param name="sender">picker list view.</param>
        ''' <param name="e">The key events.</param>
        Private Sub PickerListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PickerListView.KeyUp
            If e.KeyCode = Keys.Delete Then
                _processStatusUpdater.StartProcess(Me, "Remove", Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Handle the drop event when people search the element and drop on the picker list view to
        ''' add the searched item to picker list view.
        ''' </summary>
        ''' <param name="sender">Potential recipient of the drop operation.</param>
        ''' <param name="e">A Drag drop event.</param>
        Private Sub PickerListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PickerListView.DragDrop
            Dim draggedItemCount As Integer = Me.PeopleListView.SelectedItems.Count
            ' Only a count travels with the drag, not the items. The drop adds only when that
            ' count still equals the current selection, and Add then uses the current selection.
            Dim droppedItemCount As Int32 = CInt(e.Data.GetData(GetType(System.Int32)))

            If draggedItemCount = droppedItemCount Then
                _processStatusUpdater.StartProcess(Me, "Add", Nothing)
            End If

        End Sub

        ''' <summary>
        ''' Handle the <c>removing all items</c> from the picker list view.
        ''' </summary>
        ''' <param name="sender">The cancel button of the dialog.</param>
        ''' <param name="e">Argument for this click event.</param>
        Private Sub RemoveAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiscardButton.Click
            ' Cancel clears the picks before the dialog closes. People then returns an empty list,
            ' unless it was already read earlier.
            Me.PickerListView.Items.Clear()
        End Sub

        ''' <summary>
        ''' Handle the column click event. This is used for sort purpose.
        ''' </summary>
        ''' <param name="sender">[Not required]</param>
        ''' <param name="e">Column click event arguments.</param>
        Private Sub PeopleListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles PeopleListView.ColumnClick
            Try
                Me.PeopleListView.ListViewItemSorter = New ListViewItemComparer(e.Column)
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("PeopleListView", "OnColumnClick", exp.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Handle a mouse click event from user; in single selection mode the
        ''' selected item is picked at once.
        ''' </summary>
        ''' <param name="sender">[Not required]</param>
        ''' <param name="e">[Not required]</param>
        Private Sub PeopleListView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeopleListView.Click
            ' In single-select mode one click picks the row at once. Here AddItems runs directly
            ' rather than through StartProcess.
            If Not _AllowMultiSelect Then
                AddItems()
            End If
        End Sub

        ''' <summary>
        ''' Handle a mouse double click event, add the selected item(s) of the
        ''' <c>PeopleListView</c> to the picker list view.
        ''' </summary>
        ''' <param name="sender">[Not required]</param>
        ''' <param name="e">[Not required]</param>
        Private Sub PeopleListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeopleListView.DoubleClick
            AddItems()
        End Sub

        ''' <summary>
        ''' Handle the <c>Remove</c> click event from context menu of the picker list view.
        ''' </summary>
        ''' <param name="sender">[Not required]</param>
        ''' <param name="e">[Not required]</param>
        Private Sub RemoveContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
            _processStatusUpdater.StartProcess(Me, "Remove", Nothing)
        End Sub

        ''' <summary>
        ''' Handle the key down events on the list views. This method will
        ''' select the available item(s) in the list view on key press of
        ''' <c>CTRL + A</c>.
        ''' </summary>
        ''' <param name="sender">The list view.</param>
        ''' <param name="e">argument for this key event.</param>
        Private Sub PeopleListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PickerListView.KeyDown, PeopleListView.KeyDown
            Dim currentListView As ListView = Nothing

            Try
                currentListView = CType(sender, ListView)

                If e.Control = True And e.KeyCode = Keys.A Then
                    For Each currentItem As ListViewItem In currentListView.Items
                        currentItem.Selected = True
                    Next
                End If
            Catch exp As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListView", "ListView_KeyDown", exp.Message)
            End Try
        End Sub


        ''' <summary>
        ''' This will be used to handle the drag of ListView item(s).
        ''' </summary>
        ''' <param name="sender">[Not required]</param>
        ''' <param name="e">Arguments for the item drag.</param>
        Private Sub PeopleListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles PeopleListView.ItemDrag
            ' The data is the selected count boxed as Int32, which DragEnter and DragDrop test
            ' for.
            PeopleListView.DoDragDrop(PeopleListView.SelectedItems.Count, DragDropEffects.Copy)
        End Sub

#End Region

#Region " Process Status Updater Event Handler "

        ''' <summary>
        ''' Handle the process start phase based on the process name.
        ''' </summary>
        ''' <param name="sender">[Not required].</param>
        ''' <param name="e">It helps to identify the process to start.</param>
        Private Sub onprocessstart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles _processStatusUpdater.ProcessStart
            ' These names must match the strings passed to StartProcess. Any other name is
            ' ignored.
            Select Case e.ProcessName
                Case "Search"
                    SearchItems()
                Case "Add"
                    AddItems()
                Case "Remove"
                    RemoveItems()
            End Select
        End Sub

#End Region

        ''' <summary>
        ''' Gets or sets the banner text.
        ''' </summary>
        Public Property BannerText() As String
            Get
                Return CType(Me.BannerLabel.Text, String)
            End Get
            Set(ByVal Value As String)
                Me.BannerLabel.Text = Value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the people picker dialog title.<br />
        ''' This is the title of the people picker dialog.
        ''' </summary>
        Public Property DialogTitle() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                MyBase.Text = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the accounts and display names in the picker at the time of the first read.
        ''' </summary>
        Public ReadOnly Property People() As List(Of Principal)
            Get
                PreparePickedPeopleList()
                Return _PickedPrincipals
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets the maximum number of principal to search in the active directory.
        ''' </summary>
        Public Property MaxSearchResult() As Integer
            Get
                Return _maxSearchResult
            End Get
            Set(ByVal Value As Integer)
                _maxSearchResult = Value
            End Set
        End Property

#Region " Search Handler "

        ''' <summary>
        ''' Receives search results one principal per OnCollect call and adds each as a row in
        ''' PeopleListView.
        ''' </summary>
        Private Class PeopleSearchHandler
            Implements IPrincipalCollectRequest

            Private _spWeb As SPWeb = Nothing
            Private _picklist As ListView = Nothing

            Private _MainDialog As PeoplePickerDialog = Nothing
            Private _ItemsSearched As Integer = 0

            Friend Sub New(ByVal dialog As PeoplePickerDialog)
                _MainDialog = dialog
                _spWeb = _MainDialog._spWeb
                _picklist = _MainDialog.PeopleListView
            End Sub

            Public Sub OnCollect(ByVal result As RequestResult) Implements IPrincipalCollectRequest.OnCollect

                Dim pickItem As ListViewItem = Nothing
                Dim foundPrincipal As PrincipalInfo = Nothing

                Dim itemPrincipalType As SPPrincipalType = SPPrincipalType.None
                Dim totalItems As Integer = result.Count

                ' The marquee is switched off on the first result so that the percentage progress
                ' can show.
                If _ItemsSearched = 0 Then
                    _MainDialog._processStatusUpdater.MarqueeStyle = False
                End If

                If result IsNot Nothing Then
                    Try
                        foundPrincipal = CType(result, PrincipalRequestResult).PrincipalInfo

                        If foundPrincipal IsNot Nothing Then

                            itemPrincipalType = foundPrincipal.PrincipalType

                            ''
                            '' change the icon based on the principal type
                            ''

                            Select Case itemPrincipalType
                                ' These image indices follow the order of the keys set on
                                ' PeopleImageList in the designer. Reordering those images changes
                                ' the icons shown here.
                                Case SPPrincipalType.User
                                    pickItem = New ListViewItem(foundPrincipal.AccountName, 2)

                                Case SPPrincipalType.DistributionGroup
                                    pickItem = New ListViewItem(foundPrincipal.AccountName, 1)

                                Case SPPrincipalType.SecurityGroup
                                    pickItem = New ListViewItem(foundPrincipal.AccountName, 0)

                                Case SPPrincipalType.FromActiveDirectory
                                    pickItem = New ListViewItem(foundPrincipal.AccountName, 5)

                                Case Else
                                    pickItem = New ListViewItem(foundPrincipal.AccountName)

                            End Select

                            ''
                            '' Add the rest of the values to the sub item.
                            ''
                            pickItem.SubItems.Add(foundPrincipal.DisplayName)
                            pickItem.SubItems.Add(foundPrincipal.Email)
                            pickItem.SubItems.Add(foundPrincipal.Title)
                            pickItem.SubItems.Add(foundPrincipal.Department)

                            ' The counter is read before it is advanced, so the first result
                            ' reports 0. With a count of 200, the 50th call reports 49 / 200 * 100
                            ' = 24.5, which CInt rounds to 24.
                            _MainDialog._processStatusUpdater.OnProcessStatusUpdate("Loading objects...", CInt(_ItemsSearched / totalItems * 100))
                            _picklist.Invoke(New AddListViewItem(AddressOf _picklist.Items.Add), pickItem)
                            _MainDialog.UpdateRowCountLabel()

                        End If
                    Catch exp As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("PeopleSearchHandler", "OnCollect", exp.Message)
                    Finally
                        ' The counter is advanced in Finally, so the progress still moves when a
                        ' result fails or carries no principal.
                        _ItemsSearched = _ItemsSearched + 1
                    End Try
                End If
            End Sub

            Public ReadOnly Property MaxSearchResult() As Int32 Implements IPrincipalCollectRequest.MaxSearchResult
                Get
                    ' The limit is read from the dialog when the request asks for it, so
                    ' MaxSearchResult must be set before the search starts.
                    Return _MainDialog._maxSearchResult
                End Get
            End Property

            Public ReadOnly Property PrincipalType() As SPPrincipalType Implements IPrincipalCollectRequest.PrincipalType
                Get
                    Return SPPrincipalType.All
                End Get
            End Property

            Public ReadOnly Property SearchText() As String Implements IPrincipalCollectRequest.SearchText
                Get
                    ' The request gets the trimmed text, the same text FindItem tested for
                    ' emptiness.
                    Return _MainDialog.FindPeopleTextBox.Text.Trim
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements IPrincipalCollectRequest.Url
                Get
                    Return _spWeb.Url
                End Get
            End Property

            Friend Delegate Function AddListViewItem(ByVal item As ListViewItem) As ListViewItem
        End Class

#End Region

        ''' <summary>
        ''' Sorts PeopleListView rows by the text of one column. Each header click creates a new
        ''' comparer.
        ''' </summary>
        Private Class ListViewItemComparer
            Implements IComparer

            Private _column As Integer
            ''' <summary>
            ''' These fields are Shared, so the sort column and direction last used outlive each
            ''' comparer and each dialog. Clicking column 2 sorts ascending, clicking it again sorts
            ''' descending, and clicking column 0 then starts ascending again. Reopening the dialog
            ''' and clicking the column used last time flips the direction rather than starting
            ''' ascending.
            ''' </summary>
            Private Shared _lastColumn As Integer = -1
            Private Shared _ascending As Boolean = True

            Public Sub New(ByVal col As Integer)
                _column = col
                If _lastColumn = _column Then
                    _ascending = Not _ascending
                Else
                    _ascending = True
                End If
                _lastColumn = _column
            End Sub

            Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
                Dim firstItem As ListViewItem
                Dim secondItem As ListViewItem
                Dim result As Integer
                Dim firstText As String = String.Empty
                Dim secondText As String = String.Empty
                Dim firstSubItem As ListViewItem.ListViewSubItem = Nothing
                Dim secondSubItem As ListViewItem.ListViewSubItem = Nothing

                result = 0
                firstItem = CType(x, ListViewItem)
                secondItem = CType(y, ListViewItem)

                ' A row without a subitem at this column compares as an empty string, so in
                ' ascending order it sorts before rows that have text there.
                If _column < firstItem.SubItems.Count Then firstSubItem = firstItem.SubItems(_column)
                If _column < secondItem.SubItems.Count Then secondSubItem = secondItem.SubItems(_column)
                If firstSubItem IsNot Nothing Then firstText = firstSubItem.Text
                If secondSubItem IsNot Nothing Then secondText = secondSubItem.Text

                ' String.Compare with two arguments is culture-sensitive.
                result = String.Compare(firstText, secondText)
                If _ascending Then
                    Return result
                Else
                    Return -result
                End If
            End Function
        End Class

        ''' <summary>
        ''' These signatures match ListViewItemCollection.Remove(ListViewItem) and Add(key, text,
        ''' imageKey), the targets bound through Invoke.
        ''' </summary>
        Private Delegate Sub RemovePickerItem(ByVal item As ListViewItem)
        Private Delegate Function AddPickerItem(ByVal key As String, ByVal value As String, ByVal imageKey As String) As ListViewItem

    End Class
End Namespace
