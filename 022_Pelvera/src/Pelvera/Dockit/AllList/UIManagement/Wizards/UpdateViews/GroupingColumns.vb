' Holds one grouping entry as three independent properties: a group name, an integer value and
' display text, each backed by a private field with a plain getter and setter.
Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
    Public Class GroupingColumns
        ''' <summary>
        ''' The backing fields start as empty strings and zero, so a new entry reads empty text and
        ''' 0 until its properties are set.
        ''' </summary>
        Private _group As String = String.Empty
        Private _value As Integer = 0
        Private _display As String = String.Empty
        Property Display() As String
            Get
                Return _display
            End Get
            Set(ByVal value As String)
                _display = value
            End Set
        End Property

        Property Group() As String
            Get
                Return _group
            End Get
            Set(ByVal value As String)
                _group = value
            End Set
        End Property

        Property Value() As Integer
            Get
                Return _value
            End Get
            Set(ByVal value As Integer)
                _value = value
            End Set
        End Property


    End Class


End Namespace
