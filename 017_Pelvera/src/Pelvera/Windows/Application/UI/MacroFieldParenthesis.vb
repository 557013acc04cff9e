Namespace Pelvera.Windows.Application.UI

    ''' <summary>
    ''' No explicit values, so members are 0 to 3 in declaration order.
    ''' </summary>
    Public Enum MacroFieldParenthesis
        DollarAndParenthesis
        AngleParenthesis
        SquareBrackets
        FlowerBraces
    End Enum

    Public Enum ProcessStartThreadUsage
        CreateNewThreadEverytime = 0
        ReuseExistingThreadAlways
        ' 022's DataFileViewerDialog names this one: like every value but ReuseExistingThreadAlways, a new thread.
        Asynchronous
        ' 027's ActivityLogDialog names this one for its load and save, its SelectFailedItemsDialog the next.
        UIThread
        FilteringOfImportTasks
    End Enum

End Namespace
