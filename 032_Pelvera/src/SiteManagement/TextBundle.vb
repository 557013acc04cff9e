' Groups a key, label, description and tag array: the three strings start as String.Empty, while
' Tags starts as Nothing.
Namespace SiteManagement
Public Class TextBundle

    Public Key As String = String.Empty
    Public Label As String = String.Empty
    Public Description As String = String.Empty
    Public Tags() As String

    Public Sub New()

    End Sub

    Public Sub New(_Key As String, _Label As String, _Description As String, ByVal _Tags() As String)
        Me.Key = _Key
        Me.Label = _Label
        Me.Description = _Description
        ' Stores the caller's array reference without copying it, so later changes to that array
        ' show through Tags.
        Me.Tags = _Tags
    End Sub


End Class
End Namespace
