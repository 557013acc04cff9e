''' <summary>
''' Two-value sort direction passed as the SoryBy argument of IActions.DoSorting.
''' </summary>
Public Enum SortByOption
    Asending
    Desending
End Enum
