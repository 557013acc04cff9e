' String table of part 027 that DocumentStatusPanel names as Pelvera.DocKIT.ResourceStrings: the first commit leaves it
' out. Per BUILD.md each member returns its own name (placeholder).
' A namespace holding a module, not a class: VB reaches a module's members through its namespace, so the panel's
' qualified names bind here, while files that import Pelvera.DocKIT beside TaskWizard keep their bare ResourceStrings
' (a class here would make those ambiguous).
Namespace Pelvera.DocKIT.ResourceStrings
    Friend Module DocumentStatusPanelStrings
        Public ReadOnly Property [CurrentUser] As String = NameOf([CurrentUser])
        Public ReadOnly Property [CurrentListItem] As String = NameOf([CurrentListItem])
        Public ReadOnly Property [CreateNewList] As String = NameOf([CreateNewList])
        Public ReadOnly Property [CurrentDate] As String = NameOf([CurrentDate])
        Public ReadOnly Property [MainCollection] As String = NameOf([MainCollection])
        Public ReadOnly Property [CSSetStatusMacroText] As String = NameOf([CSSetStatusMacroText])
        Public ReadOnly Property [General] As String = NameOf([General])
        Public ReadOnly Property [Properties] As String = NameOf([Properties])
    End Module
End Namespace
