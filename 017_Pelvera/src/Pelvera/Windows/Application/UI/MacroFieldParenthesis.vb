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
        ' The names that 039's dialogs use: UseExisting is ReuseExistingThreadAlways, the others a new thread.
        UseExisting = ReuseExistingThreadAlways
        BackgroundThread
        ExternalThreadRequired
        MainThread
        Separate
        Custom
        WindowsAPICodePack
        ' 022's data viewer dialog names the thread pool (ReuseExistingThreadAlways) a thread queue.
        usethreadqueue = ReuseExistingThreadAlways
    End Enum

End Namespace
