' Holds one selectable entry: a group label, an integer value and display text, each a read-write
' property over its own private field.
Namespace App.FieldMapping
Public Class ChoiceItem
    ''' <summary>
    ''' Starts empty rather than Nothing, but the setter stores whatever it is given, Nothing
    ''' included.
    ''' </summary>
    Private groupText As String = String.Empty
    Private itemValue As Integer = 0
    Private displayText As String = String.Empty
    Public Property Group() As String
        Get
            Return groupText
        End Get
        Set(ByVal value As String)
            groupText = value
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return itemValue
        End Get
        Set(ByVal value As Integer)
            itemValue = value
        End Set
    End Property

    Public Property Display() As String
        Get
            Return displayText
        End Get
        Set(ByVal value As String)
            displayText = value
        End Set
    End Property
End Class
End Namespace
