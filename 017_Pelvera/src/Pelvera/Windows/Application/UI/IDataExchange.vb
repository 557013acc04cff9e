Namespace Pelvera.Windows.Application.UI
    ''' <summary>
    ''' 	IDataExchange provides support to extract/set information from controls
    ''' </summary>
    Public Interface IDataExchange
        ''' <summary>
        ''' The interface does not fix which info value reads controls and which writes them.
        ''' </summary>
        Sub DoDataExchange(ByVal info As Boolean)
    End Interface
End Namespace
