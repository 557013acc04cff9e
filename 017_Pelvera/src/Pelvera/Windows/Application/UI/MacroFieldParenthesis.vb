Namespace Pelvera.Windows.Application.UI

    ''' <summary>
    ''' No explicit values, so members are 0 to 3 in declaration order.
    ''' </summary>
    Public Enum MacroFieldParenthesis
        DollarAndParenthesis
        AngleParenthesis
        SquareBrackets
        FlowerBraces
        ' The other versions' names of the braces style (015's wizard pages, 039's item options).
        DoubleBrace = FlowerBraces
    End Enum

    Public Enum ProcessStartThreadUsage
        CreateNewThreadEverytime = 0
        ReuseExistingThreadAlways
        ' 022's DataFileViewerDialog names this one: like every value but ReuseExistingThreadAlways, a new thread.
        Asynchronous
    End Enum

End Namespace
