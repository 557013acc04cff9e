' Pairs a System.Drawing.Color with a display name; both come from the constructor and can be
' replaced later through properties that read and write the two private fields directly.
Imports System.Drawing

Namespace App.Colors
Public Class NamedColor

#Region "Private Variables"

    Private _Color As Color
    Private _Name As String

#End Region

#Region "Constructors"

    Public Sub New(ByVal color_ As Color, ByVal name_ As String)
        _Color = color_
        _Name = name_
    End Sub

#End Region

#Region "Properties"

    Public Property Color() As Color
        Get
            Return _Color
        End Get
        Set(ByVal value As Color)
            _Color = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

#End Region

End Class
End Namespace
