' Missing totals of one export/update run, written from BuildExportSummary, its only constructor caller.
Namespace Core
    Public Structure ExportSummary
        Public FilesExported As Integer
        Public FoldersCreated As Integer
        Public FilesIgnored As Integer
        Public FilesDeleted As Integer
        Public Errors As Integer
        Public FoldersDeleted As Integer
        Public IsPending As Boolean
        Public FileVersions As Integer
        Public VersionsExported As Integer
        Public ExportedSize As Double
        Public TotalSize As Double
        Public Files As Integer
        Public Folders As Integer

        Public Sub New(ByVal filesExported As Integer, ByVal foldersCreated As Integer, ByVal filesIgnored As Integer, ByVal filesDeleted As Integer,
                       ByVal errors As Integer, ByVal foldersDeleted As Integer, ByVal isPending As Boolean, ByVal fileVersions As Integer,
                       ByVal versionsExported As Integer, ByVal exportedSize As Double, ByVal totalSize As Double, ByVal files As Integer, ByVal folders As Integer)
            Me.FilesExported = filesExported
            Me.FoldersCreated = foldersCreated
            Me.FilesIgnored = filesIgnored
            Me.FilesDeleted = filesDeleted
            Me.Errors = errors
            Me.FoldersDeleted = foldersDeleted
            Me.IsPending = isPending
            Me.FileVersions = fileVersions
            Me.VersionsExported = versionsExported
            Me.ExportedSize = exportedSize
            Me.TotalSize = totalSize
            Me.Files = files
            Me.Folders = folders
        End Sub
    End Structure
End Namespace
