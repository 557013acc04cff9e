''' <summary>
''' Single-method contract that removes an item named by source and target strings.
''' </summary>
Public Interface IRemove
    Sub RemoveItem(source As String, target As String)
End Interface
