''' <summary>
''' The names the other version's account and profile forms (Dialogs.AccountPickerForm) share: the process that reads a
''' domain's accounts and the status it reports per account, the list's entry for the current login, the log category.
''' Each value is its own name (no text of the program's is known for them).
''' </summary>
Public NotInheritable Class DictionaryConstants
    Private Sub New()
    End Sub

    Public Const DISTRIBUTION_INFO As String = NameOf(DISTRIBUTION_INFO)
    Public Const DISTRIBUTION_COUNT As String = NameOf(DISTRIBUTION_COUNT)
    Public Const DEFAULT_CREDENTIALS As String = NameOf(DEFAULT_CREDENTIALS)
    Public Const DEFAULT_CATEGORY As String = NameOf(DEFAULT_CATEGORY)
End Class
