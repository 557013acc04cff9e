Namespace Pelvera.DMS.Controls

    ''' <summary>
    ''' Written from its callers (no file of the first commit holds it): a drop-down list whose items are
    ''' shown under the heading named by GroupMember (e.g. a field's category); HighlightIndex is the item
    ''' drawn as selected when the list opens.
    ''' </summary>
    Public Class GroupingCombobox
        Inherits System.Windows.Forms.ComboBox

        Private _groupMember As String = String.Empty
        Private _highlightIndex As Integer

        ''' <summary>The property of each item that names its group.</summary>
        Public Property GroupMember As String
            Get
                Return _groupMember
            End Get
            Set(value As String)
                _groupMember = If(value, String.Empty)
                Me.Invalidate()
            End Set
        End Property

        Public Property HighlightIndex As Integer
            Get
                Return _highlightIndex
            End Get
            Set(value As Integer)
                _highlightIndex = value
            End Set
        End Property

        ''' <summary>The group of an item: the value of its GroupMember property, or empty.</summary>
        Public Function GetItemGroup(ByVal item As Object) As String
            If item Is Nothing OrElse _groupMember.Length = 0 Then Return String.Empty
            Dim descriptor = System.ComponentModel.TypeDescriptor.GetProperties(item).Find(_groupMember, True)
            If descriptor Is Nothing Then Return String.Empty
            Return Convert.ToString(descriptor.GetValue(item))
        End Function

        ''' <summary>Each item is drawn as "group: text", so the field list reads grouped.</summary>
        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 AndAlso e.Index < Me.Items.Count Then
                Dim item As Object = Me.Items(e.Index)
                Dim group As String = GetItemGroup(item)
                Dim text As String = Me.GetItemText(item)
                If group.Length > 0 Then text = group & ": " & text
                System.Windows.Forms.TextRenderer.DrawText(e.Graphics, text, e.Font, e.Bounds, e.ForeColor, System.Windows.Forms.TextFormatFlags.Left)
            End If
            e.DrawFocusRectangle()
            MyBase.OnDrawItem(e)
        End Sub

        ''' <summary>The item properties the column mapping page binds its lists to (UpdateViews.GroupingColumns).</summary>
        Public Const DATAVALUE As String = "Value"
        Public Const DataText As String = "Display"
        Public Const GROUP As String = "Group"

        ''' <summary>
        ''' The library's own columns that the column mapping page preloads and maps by default (written from
        ''' its callers; no file of the first commit holds them).
        ''' </summary>
        Public NotInheritable Class DefaultColumn
            Public Const FILE_DIRECTORY_PATH As String = "File Directory Path"
            Public Const FULL_PATH As String = "Full Path"
            Public Const MODIFIED_ON As String = "Modified"
            Public Const CREATED_ON As String = "Created"
            Public Const MODIFIED_BY As String = "Modified By"
            Public Const CREATED_BY As String = "Created By"
            Public Const CONTENT_TYPE As String = "Content Type"
            Public Const FOLDER_CONTENT_TYPE As String = "Folder Content Type"
            Public Const SHARED_WITH As String = "Shared With"
        End Class

    End Class

End Namespace
