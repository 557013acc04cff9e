' The shell's file-type information without the shell (Mono has none), as the importer's item dialogs read it
' (SelectItemsDialog, its twin ImportForm, FileBrowserForm): the icon of a file's type, else the system's; the type name
' of its extension ("TXT File"), or "File".
Friend Module ShellFileTypes

    Friend Function TypeIcon(ByVal path As String) As Icon
        If System.IO.File.Exists(path) Then Return Icon.ExtractAssociatedIcon(path)
        Return SystemIcons.WinLogo
    End Function

    Friend Function TypeName(ByVal path As String) As String
        Dim extension As String = System.IO.Path.GetExtension(path).TrimStart("."c).ToUpperInvariant()
        Return If(extension.Length = 0, "File", extension & " File")
    End Function

End Module
