Namespace Pelvera.Windows.Application.UI

    ''' <summary>
    ''' No explicit values, so members are 0 to 3 in declaration order.
    ''' </summary>
    Public Enum MacroFieldParenthesis
        DollarAndParenthesis
        AngleParenthesis
        SquareBrackets
        FlowerBraces
        ' 022's metadata options dialog names the braces style so.
        Braces = FlowerBraces
        ' The styles that 039's task wizard pages ask for: a field in double braces or between exclamation marks.
        DoubleBrace
        Exclamation
        ' 015's folder page: no style of its own, the field delimiters it gives stand (MacroBuilderDialog.AddHyphenBeforeMacroValue).
        None
        ' 015's file options page names the curly style Curly.
        Curly = FlowerBraces
        ' and its version options page CurlyBraces.
        CurlyBraces = FlowerBraces
        ' 027's App/Credentials CheckOutOptionsPage names the square brackets so.
        SquaredOpenCloseMacroFieldParenthesis = SquareBrackets
        ' and its DocumentStatusPanel the braces (its twin DocumentStatusPage's style) so.
        Parenthesis = FlowerBraces
        ' and its ActivityExport MappingForm the square brackets so.
        Squares = SquareBrackets
        IncludeAllParentheses = FlowerBraces
        ' 039's column mapping editor (ActivityLogExport.MappingEditorForm) asks for the fields after its value: the braces style.
        RightSide = FlowerBraces
        ' 039's publish wizard item options page gives its own delimiters ("%(" and ")"): no style of its own.
        [Single] = None
    End Enum

    ''' <summary>The field delimiters the list exporter's folder page (015) gives the macro builder.</summary>
    Public Enum FieldDelimiter
        OpeningCurly
        ClosingCurly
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
        ' 027's ActivityLogDialog names this one for its load and save, its SelectFailedItemsDialog the next.
        UIThread
        FilteringOfImportTasks
        ' 027's UserImportForm and ShowMetadataForm name these (a new thread).
        NewThread
        Inline
        ' 027's AccountPickerForm reads a domain's accounts on a thread of its own.
        AllThreads
        ' 027's ShareSelectionForm scans the shares on one.
        SingleThreadUsage
        ' 027's LoadFromDCDialog names the first one (a new thread every time).
        CreateThread = CreateNewThreadEverytime
        ' 027's LoadFromFileDialog reads its metadata file on the thread it has (the existing one).
        CurrentThread = ReuseExistingThreadAlways
        ' 039's item options page: a new thread, like every value but ReuseExistingThreadAlways.
        UseSeparateThread = CreateNewThreadEverytime
        ' 027's SourceBrowserForm runs its folder scans as a long process on a thread of their own.
        IsLongProcess = CreateNewThreadEverytime
        ' 039's mapping templates window (MappingSettingsForm): a new thread for every process.
        OnlyForEveryProcessThread = CreateNewThreadEverytime
        ' 027's ActivityDialogs/MigrationForm runs each of its processes on a thread of its own.
        OwnThread = CreateNewThreadEverytime
        ' 039's publish wizard item options page (ItemOptionsPage): a new thread.
        UsingThread = CreateNewThreadEverytime
        ' 039's item selection page (ItemsExportView): a new thread.
        BackgroundWorker = CreateNewThreadEverytime
        ' 027's SelectItemsDialog runs its listings on one (a new thread).
        SingleThread = SingleThreadUsage
        ' 022's value pickers: CustomMetadataValuesDialog loads on the background thread, MutlilineMetadataValuesDialog on a new one.
        UseBackgroundThread = BackgroundThread
        IfApplicationIsClosed = CreateNewThreadEverytime
        ' 027's ReImportFilter loads its rows so (a new thread).
        Auto = CreateNewThreadEverytime
        ' 027's metadata viewers read their pages so (a new thread).
        SeparateThread = CreateNewThreadEverytime
        ' 027's App/Scheduling MoveFilesPage and 022's task activity window load their items so (a new thread).
        WorkerThread = CreateNewThreadEverytime
        Worker = CreateNewThreadEverytime
        MultipleThread = CreateNewThreadEverytime
        ' 027's ImportForm runs its listings and its Add/Remove all/OK/Cancel work so (a new thread).
        SingleThreadedApartment = CreateNewThreadEverytime
        ' 027's App/Credentials ImportSourcePage loads its source file so, the status dialog shown (a new thread).
        WithWaitDialog = CreateNewThreadEverytime
        ' 027's App/Credentials/DatabaseSettingsPage runs its connection so, its status shown (a new thread).
        IndicationLabel = CreateNewThreadEverytime
    End Enum

End Namespace
