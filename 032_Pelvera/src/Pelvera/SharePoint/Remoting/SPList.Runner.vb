' The list's content approval as the migrator engine (part 018: TaskRunnerCore.EnumerateList and .ProcessList) switches it for the
' length of an export. Missing from the first commit; like AllowMultiResponses and ShowUser, the change is queued
' in the list's pending updates (which only this class holds) and sent by Update.
Namespace Pelvera.SharePoint.Remoting
    Partial Public Class SPList

        ''' <summary>Queues a change of the list's content approval (EnableModeration) for the next Update.</summary>
        Public Sub SetEnableModeration(ByVal value As Boolean)
            If Not m_pendingUpdates.ContainsKey("EnableModeration") Then
                m_pendingUpdates.Add("EnableModeration", value)
            End If
        End Sub

    End Class
End Namespace
