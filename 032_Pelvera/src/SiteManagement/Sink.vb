' Accept takes an item of type T and discards it, storing and returning nothing.
Namespace SiteManagement
Public Class Sink(Of T)

    Public Sub Accept(item As T)

    End Sub

End Class
End Namespace
