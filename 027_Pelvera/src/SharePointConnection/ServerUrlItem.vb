' Stores a name and address pair, both set by the constructor.
Namespace SharePointConnection
Public Class ServerUrlItem
    Public Name As String
    Public Address As String
    Sub New(ByVal itemName As String, ByVal itemAddress As String)
        Name = itemName
        Address = itemAddress
    End Sub
    ''' <summary>
    ''' Text conversion yields Name only, hiding Address.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

End Namespace
