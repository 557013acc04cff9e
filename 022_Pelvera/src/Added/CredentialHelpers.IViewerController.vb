' The commands that the task activity window (CredentialDialogs.TaskActivityForm) asks of its results viewer,
' missing from the first commit and written from that caller: the progress window to report to, saving a page
' and opening the log folder, and whether the viewer offers the last two. The results viewers' base
' (Pelvera.DMS.Controls.TaskActivityViewerBase) implements it.
Imports Pelvera.Windows.Application.UI

Namespace CredentialHelpers

    Public Interface IViewerController
        Sub SetProcessStatusUpdater(ByVal updater As ProcessStatusUpdater)
        Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
        Function HasSerializeSupport() As Boolean
        Function HasActivityOpenLogFolderSupport() As Boolean
        Sub OpenActivityLogFolder()
    End Interface

End Namespace
