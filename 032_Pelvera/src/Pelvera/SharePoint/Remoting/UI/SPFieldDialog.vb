' Windows Forms dialog that lists a SharePoint list's fields in a grid, lets the user tick fields
' and reorder them, and builds FieldRef markup from the selection. On first activation it asks the
' HttpRequestManager to collect fields, passing itself as the callback. Each result arrives
' through OnCollect, which appends a row and records its position. FieldPositions mirrors the
' position column, and editing a position reshuffles that list and rewrites the column. ListGuid
' and Url tell the request manager which site and list to query.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting.UI
Public Class SPFieldDialog
    Implements IFieldCollectRequest

#Region "Declarations"
    Private ListID As Guid
    Private _url As String
    ''' <summary>
    ''' Next position to assign. It starts at 1, so OnCollect can tell the first result from later
    ''' ones.
    ''' </summary>
    Private FieldPosition As Integer = 1
    Private FieldRequestManager As HttpRequestManager
    ''' <summary>
    ''' Stays False until the collect request is sent, and is cleared briefly while the position
    ''' column is rewritten so those writes do not re-enter the change handler.
    ''' </summary>
    Private CollectingProcess As Boolean = False
    ''' <summary>
    ''' Index is the grid row and value is the position shown in that row; it always holds a
    ''' permutation of 1..n.
    ''' </summary>
    Private FieldPositions As New List(Of Integer)
#End Region

    Public Sub New(ByVal manager As HttpRequestManager, ByVal webUrl As String, ByVal listGuid As Guid)

        ' This call is required by the designer.
        InitializeComponent()
        Me.ContentView.Rows.Clear()
        ' Add any initialization after the InitializeComponent() call.
        FieldRequestManager = manager
        _url = webUrl
        ListID = listGuid
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SPFieldDialog_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' A Static local keeps its value across activations, so the collect request is sent only
        ' on the first one.
        Static FirstShow As Boolean = False
        Me.Refresh()
        Me.Select()
        If Not FirstShow Then
            FirstShow = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            FieldRequestManager.SendRequest(RequestType.CollectField, Me, False, "")
            CollectingProcess = True
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub ContentView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ContentView.CellValueChanged
        ' Column 2 is the position column. Rows beyond FieldPositions, such as the grid's new row,
        ' are ignored.
        If CollectingProcess = True And e.ColumnIndex = 2 AndAlso e.RowIndex < FieldPositions.Count Then
            Dim rawPosition As Integer = e.RowIndex
            Dim _position As Integer = Me.ContentView.Rows(e.RowIndex).Cells(2).Value
            RearrangePosition(rawPosition, _position)
            CollectingProcess = False
            Dim row As Integer = 0
            For Each _item As Integer In FieldPositions
                Me.ContentView.Rows(row).Cells(2).Value = _item.ToString
                row += 1
            Next
            CollectingProcess = True
        End If
    End Sub

    ''' <summary>
    ''' Moves the chosen position to rowIndex and shifts the others. For example, with {1,2,3} and
    ''' row 0 set to 3, IndexOf gives 2, removing it leaves {1,2}, and inserting at 0 gives {3,1,2}.
    ''' </summary>
    Private Sub RearrangePosition(ByVal rowIndex As Integer, ByVal position As Integer)
        Dim RawIndex As Integer = FieldPositions.IndexOf(position)
        FieldPositions.RemoveAt(RawIndex)
        Dim _value As Integer() = New Integer(0) {}
        _value(0) = position
        FieldPositions.InsertRange(rowIndex, _value)
    End Sub

    Public ReadOnly Property ViewFields() As String
        Get
            Dim _contains As String = ""
            Dim _fields As New SortedDictionary(Of Integer, String)
            Dim _row As Integer
            For Each Item As DataGridViewRow In ContentView.Rows
                ' Only rows created by OnCollect carry a Tag, which holds the internal name.
                If Item.Tag IsNot Nothing AndAlso Item.Cells("IncludeFieldColumn").Value = True Then
                    ' Keys are positions, which stay unique because FieldPositions remains a
                    ' permutation.
                    _fields.Add(Item.Cells("FieldPositionColumn").Value, "<FieldRef Name=" + Global.Pelvera.Windows.Application.Text.StringFormat.Quotes(Item.Tag.Replace("ows_", "")) + "/>")
                End If
            Next
            ' Walking 1..row count emits the FieldRef entries in position order, not grid order.
            For _row = 1 To ContentView.Rows.Count
                If _fields.ContainsKey(_row) Then
                    _contains += _fields(_row) + vbCrLf
                End If
            Next
            Return _contains
        End Get
    End Property

    Public Sub OnCollect(ByVal result As RequestResult) Implements IFieldCollectRequest.OnCollect
        ' On the first result only, the combo items are filled with 1..result.Count, for example
        ' "1","2","3" for three fields.
        If FieldPosition = 1 Then
            Dim _cmb As String() = New String(result.Count - 1) {}
            For i As Integer = 0 To result.Count - 1
                _cmb(i) = i + 1
            Next
            Me.FieldPositionColumn.Items.AddRange(_cmb)
            Array.Clear(_cmb, 0, result.Count)
        End If
        Dim _result As FieldRequestResult = CType(result, FieldRequestResult)
        Dim _row As Integer
        ' Columns are the include checkbox (unchecked), display name and position.
        _row = ContentView.Rows.Add(New Object() _
        {False, _result.DisplayName, FieldPosition.ToString})
        Dim dataRow As DataGridViewRow = ContentView.Rows.Item(_row)
        dataRow.Tag = _result.InternalName
        FieldPositions.Add(FieldPosition)
        FieldPosition += 1
    End Sub

    Public ReadOnly Property ListGuid() As Guid Implements IFieldCollectRequest.ListGuid
        Get
            Return ListID
        End Get
    End Property

    Public ReadOnly Property Url() As String Implements RequestManagement.IFieldCollectRequest.Url
        Get
            Return _url
        End Get
    End Property

End Class
End Namespace
