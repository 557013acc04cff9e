' A list-view column header that also records a SharePoint field type, so code reading a column
' can tell how its values are typed. The parameterless constructor gives an empty, left-aligned,
' 100-pixel text column; the other sets caption, width and type.
Imports Pelvera.SharePoint.Remoting.UI

Namespace App.Lists
    Public Class FieldColumnHeader
        Inherits System.Windows.Forms.ColumnHeader

        ''' <summary>
        ''' Defaults to Text so a header whose type is never set still has a usable type.
        ''' </summary>
        Dim _fieldType As SPFieldType = SPFieldType.Text

        Public Sub New()
            Me.Text = ""
            Me.TextAlign = HorizontalAlignment.Left
            Me.Width = 100
            _fieldType = SPFieldType.Text
        End Sub

        ''' <summary>
        ''' Only caption, width and type vary here; alignment is always left.
        ''' </summary>
        Public Sub New(ByVal lc_Text As String, ByVal cwidth As Integer, ByVal lc_Type As SPFieldType)
            Me.Text = lc_Text
            Me.TextAlign = HorizontalAlignment.Left
            Me.Width = cwidth
            _fieldType = lc_Type
        End Sub

        Public Property FieldType() As SPFieldType
            Get
                Return _fieldType
            End Get
            Set(ByVal value As SPFieldType)
                _fieldType = value
            End Set
        End Property

    End Class
End Namespace
