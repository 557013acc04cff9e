' What the publish wizard's SharePoint options page (ExportWizard.SharePointOptionsPage) calls and no file holds,
' written from it: the window update lock held while the page loads (AppHost.GridHelper, as LockWindowPainting/Release) and the
' designer's field name value (kept by the page, as the pages' Key and Footer designer values).
Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        Public Shared Sub SetActiveHandle(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

    End Class

End Namespace

Namespace ExportWizard

    Partial Class SharePointOptionsPage

        Friend Property myFieldName() As String

    End Class

End Namespace
