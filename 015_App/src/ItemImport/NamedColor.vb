' Pairs a System.Drawing.Color with a name string, both set by the constructor and replaceable
' afterwards through read-write properties.
Namespace ItemImport
    Public Class NamedColor
        Private m_colorValue As System.Drawing.Color
        Private m_nameValue As String
        ''' <summary>
        ''' Nothing is checked here or in the setters, so a null or empty name and any color value
        ''' are stored exactly as given.
        ''' </summary>
        Public Sub New(ByVal colorValue As System.Drawing.Color, ByVal nameValue As String)
            m_colorValue = colorValue
            m_nameValue = nameValue
        End Sub
        Public Property Color() As System.Drawing.Color
            Get
                Return m_colorValue
            End Get
            Set(ByVal value As System.Drawing.Color)
                m_colorValue = value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return m_nameValue
            End Get
            Set(ByVal value As String)
                m_nameValue = value
            End Set
        End Property
    End Class
End Namespace
