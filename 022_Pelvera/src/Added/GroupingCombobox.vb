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

    End Class

End Namespace
