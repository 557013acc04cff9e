' Missing from the first commit: the delegate RenameDialog.OKButton_click hands to Me.Invoke
' (a parameterless function returning T), written from that call.
Namespace FileRenaming
    Public Delegate Function jj(Of T)() As T
End Namespace
