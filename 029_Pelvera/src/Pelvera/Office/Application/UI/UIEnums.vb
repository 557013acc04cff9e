Namespace Pelvera.Office.Application.UI
    ''' <summary>
    ''' Denotes the process that is started using the Process.Start function.
    ''' </summary>
    Public Enum ProcessStartThreadUsage
        ''' <summary>
        ''' Each call to the Process.Start method should create a new thread.
        ''' </summary>
        CreateNewThreadEverytime = 0
        ''' <summary>
        ''' Each call to the Process.Start method should reuse an existing thread.
        ''' </summary>
        ReuseExistingThreadAlways = 1
    End Enum

    ''' <summary>
    ''' Values are set explicitly from 0 to 3, so renumbering changes the meaning of any value
    ''' already held as an integer.
    ''' </summary>
    Public Enum MacroFieldParenthesis
        DollarAndParenthesis = 0
        AngleParenthesis = 1
        SquareBrackets = 2
        FlowerBraces = 3
        ' The name that 039's check-in options page (App/Export/Ui) asks for: the first style.
        http = DollarAndParenthesis
        ' and its migration item page (App/Export/Ui/MigrationItemPage) the same style so.
        Parentheses = DollarAndParenthesis
    End Enum

End Namespace
