''' <summary>
''' Contract for category operations: load one category by color info and sorting column or reload
''' all, sort, move tasks between categories, and run named actions.
''' </summary>
Public Interface IActions
    Sub LoadSelectedCategory(colorInfo As ColorInfo, sortingColumn As String)
    Sub LoadAllCategories(doesReloadRequired As Boolean)
    Sub DoSorting(sortOption As String, SoryBy As SortByOption)
    Sub MoveTasksTo(sourceCategoryName As String, targetCategoryName As String)
    Sub DoAction(actionName As String, Optional actionDetails As String = "", Optional runType As Integer = 0, Optional IsReImportChangeRequired As Boolean = False)

End Interface
