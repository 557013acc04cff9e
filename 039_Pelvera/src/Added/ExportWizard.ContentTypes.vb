' What the publish wizard's content type page (ExportWizard.ContentTypeWizardPage) calls and no file holds, written from
' it: the large header image its designer names (kept by the page, as the pages' Key and Footer designer values) and the
' window update lock held while the page loads (AppHost.GridHelper.Prepare, as LockWindowPainting/Release).
Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        Public Shared Sub Prepare(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

    End Class

End Namespace

Namespace ExportWizard

    Partial Class ContentTypeWizardPage

        Private thumbnailLargeImage As String

        Friend Sub SetThumbnailLargeImage(ByVal imageKey As String)
            thumbnailLargeImage = imageKey
        End Sub

    End Class

End Namespace
