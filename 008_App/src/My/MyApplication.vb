Namespace My
    Partial Friend Class MyApplication
        ''' <summary>Product branding of the windows (names of the product that the launcher shows).</summary>
        Public ReadOnly Property Branding As New ProductBranding()
    End Class

    Friend Class ProductBranding
        Public ReadOnly Property ProductKey As String
        Public Sub SetProduct(ByVal productKey As String)
            _ProductKey = productKey
        End Sub
    End Class
End Namespace
