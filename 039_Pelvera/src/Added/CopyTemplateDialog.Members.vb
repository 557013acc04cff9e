' The copy template dialog's texts of another part (placeholder).

Namespace Pelvera.Dockit.UIManagement.My

    ''' <summary>The DocKIT UI's product name that the copy template dialog puts into its message (placeholder).</summary>
    Friend Module Resources
        Friend ReadOnly Property ProductShortName() As String
            Get
                Return NameOf(ProductShortName)
            End Get
        End Property
    End Module

End Namespace
