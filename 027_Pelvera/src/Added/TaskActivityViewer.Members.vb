' The results viewer's (Pelvera/Dockit/UIManagement/TaskActivityViewer) members that its files call under another
' name than the one they are written under.
Namespace Pelvera.Dockit.UIManagement

    Partial Public Class TaskActivityViewer

        ''' <summary>Serialize's save: the task result report (SaveTaskResult, TaskActivityViewer.SaveTaskResult.vb).</summary>
        Private Sub SaveResult(ByVal fileName As String)
            SaveTaskResult(fileName)
        End Sub

    End Class

End Namespace
