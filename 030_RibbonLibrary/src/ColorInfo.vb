''' <summary>
''' A category colour and its display name, as IActions.LoadSelectedCategory receives it.
''' </summary>
Public Class ColorInfo
    Private _color As System.Drawing.Color
    Private _name As String

    Public Sub New(ByVal color As System.Drawing.Color, ByVal name As String)
        _color = color
        _name = name
    End Sub

    Public Property Color() As System.Drawing.Color
        Get
            Return _color
        End Get
        Set(ByVal value As System.Drawing.Color)
            _color = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
End Class
