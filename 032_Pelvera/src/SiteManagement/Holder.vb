' An empty generic class: it declares no members, so nothing uses T.
Namespace SiteManagement
Public Class Holder(Of T)
End Class
End Namespace
