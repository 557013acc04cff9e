#Region "Imports."


#End Region

Namespace Pelvera.SharePoint.Remoting

    ''' <summary>
    ''' Holds no state, so AddResultManager keeps nothing of the item it receives.
    ''' </summary>
    Public Class ResultManager(Of T)

#Region "Methods."

        ''' <summary>
        ''' Add new result based on type.
        ''' </summary>
        ''' <param name="newItem">Type item as parameter.</param>
        Public Sub AddResultManager(newItem As T)
        End Sub ' End of Methods.
#End Region ' End of Methods.

    End Class

End Namespace
