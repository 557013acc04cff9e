Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Declares no members, so any type argument is accepted for T.
    ''' </summary>
    Public Class FieldReplacer(Of T)
    End Class ' End of Class.
End Namespace ' End of Namespace.
