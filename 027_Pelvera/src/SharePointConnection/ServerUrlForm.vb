' Partial form class whose constructor only calls InitializeComponent to set up its components.
Namespace SharePointConnection
Partial Friend Class ServerUrlForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
End Namespace
