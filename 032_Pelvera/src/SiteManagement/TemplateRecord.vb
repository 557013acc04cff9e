' Holds six public string fields that describe a template, each starting as String.Empty rather
' than Nothing until it is assigned.
Namespace SiteManagement
Public Class TemplateRecord

    Public Code As String = String.Empty
    Public Kind As String = String.Empty
    Public Category As String = String.Empty
    Public Suffix As String = String.Empty
    Public Prefix As String = String.Empty
    Public Title As String = String.Empty

    Public Sub New()

    End Sub


    ''' <summary>
    ''' The parameters run in a different order from the fields (Title second, Suffix before
    ''' Prefix), so positional calls must follow this list.
    ''' </summary>
    Public Sub New(_Code As String, _Title As String, _Suffix As String, _Prefix As String, _Kind As String, _Category As String)
        Me.Code = _Code
        Me.Title = _Title
        Me.Category = _Category
        Me.Kind = _Kind
        Me.Prefix = _Prefix
        Me.Suffix = _Suffix
    End Sub

End Class
End Namespace
