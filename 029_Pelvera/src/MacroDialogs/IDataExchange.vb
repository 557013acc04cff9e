Namespace MacroDialogs
    ''' <summary>
    ''' Transfers the data between the wizard control and the view
    ''' </summary>
    Public Interface IDataExchange

        ''' <summary>
        ''' Does bi-directional data transfer.
        ''' </summary>
        ''' <param name="info">To inform the nature of exchange.</param>
        Sub DoDataExchange(ByVal info As Boolean)

    End Interface
End Namespace
