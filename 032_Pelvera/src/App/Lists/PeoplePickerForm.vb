' Implements a people picker dialog that searches the directory of a SharePoint web and moves
' chosen principals into a picked list. Search, add and remove requests all go through the shared
' process status updater, whose ProcessStart event dispatches by process name to CollectPeople,
' AddSelectedPeople or RemoveSelectedPeople. The updater is built to start work on a new thread,
' so those workers change the list views only through Invoke. Search results come back one
' principal at a time through the nested PeopleCollector callback, which fills the results list
' and reports progress. Callers read the final choice through People as (login, display name)
' pairs.
Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports App.SharePointSync
Imports SharePointDefinition
Imports SiteManagement
Imports Pelvera.SharePoint.Remoting.PeopleManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace App.Lists
Partial Public Class PeoplePickerForm

    ''' <summary>
    ''' Drives the progress display and raises ProcessStart for every StartProcess call in this
    ''' form; the process name passed to StartProcess must match a Case in
    ''' ProcessStatusUpdater_ProcessStart or nothing runs.
    ''' </summary>
    Private WithEvents _processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(False, ProcessStartThreadUsage.NewThread)
    ''' <summary>
    ''' True unless the single-select constructor turned it off; it picks which row count label is
    ''' updated and whether adding replaces the picked list.
    ''' </summary>
    Private _multiSelect As Boolean = True

    Private _context As SharePointWeb = Nothing

    Private Const SHOW_ONLY_USER As String = "Search for people and groups from the directory service. Type a name to find, select the name in the list."
    Private Const SHOW_MULTIPLE_USERS As String = "Search for people and groups from the directory service. Type a name to find, select the name or names in the list."

    'Internal list of (LoginName, DisplayName) pairs taken from PickerListView.
    Private _selectedItems As List(Of TextPair) = Nothing
    ''' <summary>
    ''' Passed to the directory search as its result limit through PeopleCollector.MaxSearchResult;
    ''' callers can change it through the MaxSearchResult property before searching.
    ''' </summary>
    Private _maxSearchResult As Integer = 200

    Public Sub New(ByVal context As SharePointWeb)
        MyBase.New()
        InitializeComponent()
        Me._context = context
    End Sub

    ''' <summary>
    ''' This constructor can be used to restrict the multiselection of peoplepicker.
    ''' </summary>
    Public Sub New(ByVal context As SharePointWeb, ByVal singleSelect As Boolean)
        Me.New(context)
        If singleSelect Then
            Me._multiSelect = False
            Me.BottomPanel.Visible = False
            ' In single-select mode the bottom panel is hidden and the banner text is replaced, so
            ' row counts go to RowCountLabel2 instead of RowCountLabel1.
            Me.BannerLabel.Text = ResourceStrings.BannerMessage()
            Me.PeopleListView.MultiSelect = False
        End If
    End Sub

    ''' <summary>
    ''' Called from PeopleCollector on each result, which may arrive off the UI thread, so it
    ''' re-enters itself through Invoke before touching the labels.
    ''' </summary>
    Private Sub UpdateRowCountLabel()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf UpdateRowCountLabel))
            Return
        End If
        If Me._multiSelect Then
            RowCountLabel1.Text = PeopleListView.Items.Count & ResourceStrings.ItemsFoundSuffix()
        Else
            RowCountLabel2.Text = PeopleListView.Items.Count & ResourceStrings.ItemsFoundSuffix()
        End If
    End Sub

    Private Sub ClearPeopleListViewSorter()
        Me.PeopleListView.ListViewItemSorter = Nothing
    End Sub

    ''' <summary>
    ''' Builds the result list once and caches it; changes made to PickerListView after People was
    ''' first read are not reflected in later reads. Each picked item stores the login name in Tag
    ''' and the display name in Text, as set by AddSelectedPeople.
    ''' </summary>
    Private Sub LoadSelectedItems()
        Dim x As ListViewItem
        If Me._selectedItems Is Nothing Then
            Try
                Me._selectedItems = New List(Of TextPair)()
                For Each x In Me.PickerListView.Items
                    Me._selectedItems.Add(New TextPair(CStr(x.Tag), x.Text))
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.PeoplePickerFormName(), ResourceStrings.LoadSelectedItems(), ex.Message)
            End Try
        End If
    End Sub

    Private Sub SearchPeople()
        Try
            ' An empty or all-blank search text shows a message instead of starting a search, so
            ' PeopleCollector never sends an empty query.
            If Not String.IsNullOrEmpty(FindPeopleTextBox.Text.Trim()) Then
                PeopleListView.Items.Clear()
                PeopleListView.BeginUpdate()
                ' The actual directory search runs in CollectPeople once the updater raises
                ' ProcessStart with this process name.
                _processStatusUpdater.StartProcess(Me, ResourceStrings.SearchPeopleProcess(), Nothing)
            Else
                MessageBox.Show(ResourceStrings.EnterSearchTextMessage(), ResourceStrings.PeoplePickerCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.PeoplePickerFormName(), ResourceStrings.SearchPeople(), ex.Message)
        Finally
            PeopleListView.EndUpdate()
            ' This count reflects the list as it stands when SearchPeople returns; results that
            ' PeopleCollector adds afterwards keep the label current through UpdateRowCountLabel.
            If Me._multiSelect Then
                RowCountLabel1.Text = PeopleListView.Items.Count & ResourceStrings.ItemsFoundSuffix()
            Else
                RowCountLabel2.Text = PeopleListView.Items.Count & ResourceStrings.ItemsFoundSuffix()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies the selected search results into PickerListView, marshalling each change through
    ''' Invoke because it normally runs from ProcessStart. It is also called directly from click
    ''' handlers, where Invoke simply runs on the same thread.
    ''' </summary>
    Private Sub AddSelectedPeople()

        Dim selectionCount As Integer = 0
        Dim processedCounter As Integer = 0
        Dim x As ListViewItem
        Try
            Me._processStatusUpdater.MarqueeStyle = False
            selectionCount = Me.PeopleListView.SelectedItems.Count
            PickerListView.Invoke(New MethodInvoker(AddressOf PickerListView.BeginUpdate))

            'Single implementation
            If Not Me._multiSelect Then
                PickerListView.Invoke(New MethodInvoker(AddressOf PickerListView.Items.Clear))
            End If

            For Each pickerItem As ListViewItem In Me.PeopleListView.SelectedItems
                ' The account name is the item key, so a principal already picked is skipped
                ' rather than added twice; it still counts toward progress.
                If Not PickerListView.Items.ContainsKey(pickerItem.SubItems(0).Text) Then
                    ' Uses the ListView Items.Add(key, text, imageKey) overload: key and Tag get
                    ' the account name from column 0, the visible text gets the display name from
                    ' column 1, and no image key is set.
                    x = CType(PickerListView.Invoke(New AddItemWithKeyDelegate(AddressOf PickerListView.Items.Add), New Object() {(pickerItem.SubItems(0).Text), pickerItem.SubItems(1).Text, ""}), ListViewItem)
                    x.Tag = pickerItem.SubItems(0).Text
                End If
                processedCounter += 1
                ' Percent done, e.g. with 3 selected items the first pass reports CInt(1 / 3 *
                ' 100) = 33 and the last reports 100.
                Me._processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.AddingPeopleStatus(), CInt((CDbl(processedCounter) / CDbl(selectionCount)) * 100))
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.PeoplePickerFormName(), ResourceStrings.AddSelectedPeople(), ex.Message)
        Finally
            PickerListView.Invoke(New MethodInvoker(AddressOf PickerListView.EndUpdate))
        End Try
    End Sub

    ''' <summary>
    ''' Starts the directory search for the current text; results are delivered to a new
    ''' PeopleCollector rather than returned here. The sorter is removed first so that a previous
    ''' column sort does not reorder the incoming rows.
    ''' </summary>
    Private Sub CollectPeople()
        Dim siteClient As SharePointConnection = Nothing
        Dim collectEvent As PeopleCollector = Nothing
        Try
            Me._processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.SearchingPeopleStatus())
            Me._processStatusUpdater.MarqueeStyle = True
            Me.PeopleListView.Invoke(New MethodInvoker(AddressOf ClearPeopleListViewSorter))
            siteClient = Me._context.Connection
            collectEvent = New PeopleCollector(Me)
            siteClient.DispatchCollectRequest(RequestType.CollectPrincipal, collectEvent, False, "")
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.PeoplePickerFormName(), ResourceStrings.CollectPeople(), ex.Message)
        Finally
            collectEvent = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Removes every selected picked item through Invoke, reporting progress in the same way as
    ''' AddSelectedPeople; it runs from ProcessStart, reached by the Delete key or the context menu
    ''' entry.
    ''' </summary>
    Private Sub RemoveSelectedPeople()
        Dim selectionCount As Integer = 0
        Dim processedCounter As Integer = 0
        Try
            Me._processStatusUpdater.MarqueeStyle = False
            selectionCount = Me.PickerListView.SelectedItems.Count
            PickerListView.Invoke(New MethodInvoker(AddressOf PickerListView.BeginUpdate))
            For Each y As ListViewItem In PickerListView.SelectedItems
                PickerListView.Invoke(New RemoveItemDelegate(AddressOf PickerListView.Items.Remove), New Object() {y})
                processedCounter += 1
                Me._processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.RemovingPeopleStatus(), CInt((CDbl(processedCounter) / CDbl(selectionCount)) * 100))
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.PeoplePickerFormName(), ResourceStrings.RemoveSelectedPeople(), ex.Message)
        Finally
            PickerListView.Invoke(New MethodInvoker(AddressOf PickerListView.EndUpdate))
        End Try
    End Sub

    Private Sub SearchButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchButton.Click
        Me.SearchPeople()
    End Sub

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Me._processStatusUpdater.StartProcess(Me, ResourceStrings.AddPeopleProcess(), Nothing)
    End Sub

    ''' <summary>
    ''' Only drags carrying an Integer, the selection count supplied by PeopleListView_ItemDrag, are
    ''' accepted as a copy.
    ''' </summary>
    Private Sub PickerListView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PickerListView.DragEnter
        If e.Data.GetDataPresent(GetType(Integer)) Then e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub PickerListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PickerListView.KeyUp
        If e.KeyCode = Keys.Delete Then Me._processStatusUpdater.StartProcess(Me, ResourceStrings.Remove(), Nothing)
    End Sub

    Private Sub DiscardButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DiscardButton.Click
        ' Clears only the visible list; a People list already cached by LoadSelectedItems keeps
        ' its old entries.
        PickerListView.Items.Clear()
    End Sub

    Private Sub PeopleListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles PeopleListView.ColumnClick
        Try
            ' A new sorter is created for each click; ColumnSorter keeps the last column and
            ' direction in shared fields, so clicking the same column again reverses the order.
            PeopleListView.ListViewItemSorter = New ColumnSorter(e.Column)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.PeopleListView(), ResourceStrings.ColumnClick(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' In single-select mode one click picks the clicked person at once; in multi-select mode
    ''' adding needs a double click, the Add button or a drag.
    ''' </summary>
    Private Sub PeopleListView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeopleListView.Click
        If Not Me._multiSelect Then
            Me.AddSelectedPeople()
        End If
    End Sub

    Private Sub PeopleListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PeopleListView.DoubleClick
        Me.AddSelectedPeople()
    End Sub

    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        Me._processStatusUpdater.StartProcess(Me, ResourceStrings.Remove(), Nothing)
    End Sub

    Private Sub ListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PickerListView.KeyDown, PeopleListView.KeyDown
        Dim x As ListView = Nothing
        Try
            x = CType(sender, ListView)
            ' Ctrl+A selects every item in whichever of the two lists raised the event.
            If e.Control And e.KeyCode = Keys.A Then
                For Each crtListItem As ListViewItem In x.Items
                    crtListItem.Selected = True
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ListViewKeyDown(), ResourceStrings.SelectAllItems(), ex.Message)
        End Try
    End Sub

    Private Sub PeopleListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles PeopleListView.ItemDrag
        ' Only the number of selected rows travels as drag data; the rows themselves are read
        ' again from the selection when the drop happens.
        Me.PeopleListView.DoDragDrop(Me.PeopleListView.SelectedItems.Count, DragDropEffects.Copy)
    End Sub

    Private Sub PickerListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles PickerListView.DragDrop
        Dim Value As Integer
        Dim count As Integer = Me.PeopleListView.SelectedItems.Count
        Value = CInt(e.Data.GetData(GetType(Integer)))
        ' The drop is acted on only when the dragged count still equals the current selection
        ' count, so an Integer dropped from elsewhere with a different value is ignored.
        If (count = Value) Then
            Me._processStatusUpdater.StartProcess(Me, ResourceStrings.AddPeopleProcess(), Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Central dispatcher for all background work in the form; process names not listed here are
    ''' ignored.
    ''' </summary>
    Private Sub ProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles _processStatusUpdater.ProcessStart
        Select Case e.ProcessName
            Case ResourceStrings.SearchPeopleProcess()
                Me.CollectPeople()
            Case ResourceStrings.AddPeopleProcess()
                Me.AddSelectedPeople()
            Case ResourceStrings.Remove()
                Me.RemoveSelectedPeople()
        End Select
    End Sub

    Public Property BannerText() As String
        Set(ByVal value As String)
            Me.BannerLabel.Text = value
        End Set
        Get
            Return Me.BannerLabel.Text
        End Get
    End Property

    Public Property WindowTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Reading this property freezes the picked list into the cached result on its first call.
    ''' </summary>
    Public ReadOnly Property People() As List(Of TextPair)
        Get
            Me.LoadSelectedItems()
            Return Me._selectedItems
        End Get
    End Property

    Public Property MaxSearchResult() As Integer
        Get
            Return _maxSearchResult
        End Get
        Set(ByVal Value As Integer)
            _maxSearchResult = Value
        End Set
    End Property

    ''' <summary>
    ''' Callback handed to the connection's collect request: its read-only properties supply the
    ''' query (search text, site URL, all principal types, result limit) and OnCollect receives each
    ''' found principal.
    ''' </summary>
    Private Class PeopleCollector
        Implements ICollectCallback2

        Private _picker As PeoplePickerForm
        Private _listView As ListView
        Private _web As SharePointWeb
        ''' <summary>
        ''' Counts results received so far; Nothing converts to 0 for an Integer, so the first
        ''' OnCollect sees 0.
        ''' </summary>
        Private _serialNumber As Integer = Nothing

        Friend Sub New(ByVal picker As PeoplePickerForm)
            Me._picker = picker
            Me._web = Me._picker._context

            Me._listView = Me._picker.PeopleListView
        End Sub

        ''' <summary>
        ''' Handles one search result: maps the principal type to an image index (2 user, 1 security
        ''' group, 0 SharePoint group, 5 distribution list, none otherwise), adds account name,
        ''' display name, email, title and department columns, then appends the row through Invoke.
        ''' </summary>
        Public Sub OnCollect(ByVal result As CollectResult2) Implements ICollectCallback2.OnCollect
            Dim item As ListViewItem = Nothing
            Dim oPrincipalInfo As PrincipalInfo = Nothing
            Dim principalKind As SPPrincipalType = SPPrincipalType.None
            Dim total As Integer = 0

            total = result.Total
            ' The first result switches the progress bar from marquee to percentage mode.
            If _serialNumber = 0 Then
                Me._picker._processStatusUpdater.MarqueeStyle = False
            End If

            If Not result Is Nothing Then
                Try
                    oPrincipalInfo = CType(CObj(result), PrincipalResult).Principal
                    If (Not oPrincipalInfo Is Nothing) Then
                        principalKind = oPrincipalInfo.PrincipalType
                        Select Case principalKind
                            Case SPPrincipalType.User
                                item = New ListViewItem(oPrincipalInfo.AccountName, 2)
                            Case SPPrincipalType.SecurityGroup
                                item = New ListViewItem(oPrincipalInfo.AccountName, 1)
                            Case SPPrincipalType.SharePointGroup
                                item = New ListViewItem(oPrincipalInfo.AccountName, 0)
                            Case SPPrincipalType.DistributionList
                                item = New ListViewItem(oPrincipalInfo.AccountName, 5)
                            Case Else
                                item = New ListViewItem(oPrincipalInfo.AccountName)
                        End Select

                        item.SubItems.Add(oPrincipalInfo.DisplayName)
                        item.SubItems.Add(oPrincipalInfo.Email)
                        item.SubItems.Add(oPrincipalInfo.Title)
                        item.SubItems.Add(oPrincipalInfo.Department)
                        ' Progress uses the count before this result, e.g. the 50th result of 200
                        ' gives CInt(49 / 200 * 100) = CInt(24.5) = 24, since CInt rounds half to
                        ' even.
                        Me._picker._processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.CollectingPeopleStatus(), CInt((CDbl(_serialNumber) / CDbl(total)) * 100))
                        Me._listView.Invoke(New AddItemDelegate(AddressOf Me._listView.Items.Add), New Object() {item})
                        Me._picker.UpdateRowCountLabel()
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.PeopleCollector(), ResourceStrings.OnCollect(), ex.Message)
                Finally
                    ' Advanced in Finally so a result that fails or has no principal still moves
                    ' the progress count forward.
                    _serialNumber = _serialNumber + 1
                End Try
            End If
        End Sub

        Public ReadOnly Property MaxSearchResult() As Integer Implements ICollectCallback2.MaxSearchResult
            Get
                Return Me._picker._maxSearchResult
            End Get
        End Property

        Public ReadOnly Property PrincipalType() As SPPrincipalType Implements ICollectCallback2.PrincipalType
            Get
                Return SPPrincipalType.All
            End Get
        End Property

        Public ReadOnly Property SearchText() As String Implements ICollectCallback2.SearchText
            Get
                Return Me._picker.FindPeopleTextBox.Text.Trim()
            End Get
        End Property

        Public ReadOnly Property Url() As String Implements ICollectCallback2.Url
            Get
                Return Me._web.SiteUrl
            End Get
        End Property

        Public Sub OnPrepareCollect(ByVal total As Integer) Implements ICollectCallback2.OnPrepareCollect
        End Sub

        Public Sub OnEndCollect() Implements ICollectCallback2.OnEndCollect
        End Sub

        Friend Delegate Function AddItemDelegate(ByVal item As ListViewItem) As ListViewItem
    End Class

    Private Delegate Function AddItemWithKeyDelegate(ByVal key As String, ByVal value As String, ByVal imageKey As String) As ListViewItem

    Private Class ColumnSorter
        Implements IComparer
        Private _selectedColumn As Integer
        ''' <summary>
        ''' Shared fields keep the sort state across every ColumnSorter instance and every form
        ''' instance, so the direction depends on the column clicked before, even in an earlier
        ''' dialog.
        ''' </summary>
        Private Shared _lastColumn As Integer = -1
        Private Shared _ascending As Boolean = True

        ''' <summary>
        ''' Clicking the same column flips the direction, a different column resets it, e.g. column
        ''' 1 ascending, column 1 again descending, then column 3 ascending.
        ''' </summary>
        Public Sub New(ByVal selectedColumn As Integer)
            Me._selectedColumn = selectedColumn
            If _lastColumn = Me._selectedColumn Then
                _ascending = Not _ascending
            Else
                _ascending = True
            End If
            _lastColumn = Me._selectedColumn
        End Sub

        ''' <summary>
        ''' Compares the texts of the chosen column with String.Compare; an item with fewer subitems
        ''' than the column index compares as an empty string, so it sorts first when ascending.
        ''' Descending order negates the result.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim oListViewItemX As ListViewItem
            Dim oListViewItemY As ListViewItem
            Dim xItemText As String = String.Empty
            Dim yItemText As String = String.Empty

            Dim xSubItem As ListViewItem.ListViewSubItem = Nothing
            Dim ySubItem As ListViewItem.ListViewSubItem = Nothing
            Dim result As Integer = 0

            oListViewItemX = CType(x, ListViewItem)
            oListViewItemY = CType(y, ListViewItem)

            If Me._selectedColumn < oListViewItemX.SubItems.Count Then
                xSubItem = oListViewItemX.SubItems(Me._selectedColumn)
            End If

            If Me._selectedColumn < oListViewItemY.SubItems.Count Then
                ySubItem = oListViewItemY.SubItems(Me._selectedColumn)
            End If

            If (Not xSubItem Is Nothing) Then
                xItemText = xSubItem.Text
            End If

            If (Not ySubItem Is Nothing) Then
                yItemText = ySubItem.Text
            End If
            result = String.Compare(xItemText, yItemText)

            If Not ColumnSorter._ascending Then
                result = 0 - result
            End If

            Return result
        End Function

    End Class

    ''' <summary>
    ''' Matches Items.Remove so removal can be passed through Invoke with the item as its only
    ''' argument.
    ''' </summary>
    Private Delegate Sub RemoveItemDelegate(ByVal item As ListViewItem)

End Class
End Namespace
