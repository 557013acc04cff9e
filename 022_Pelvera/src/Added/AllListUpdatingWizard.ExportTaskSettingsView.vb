' The half of AllListUpdatingWizard/ExportTaskSettingsView that the first commit does not hold, and the names it calls
' that no file declares, written from the page: ImageWarning is the tag of a profile's warning icon (nothing reads
' it); TaskProfileSave, called after each change of a profile list, marks the page changed so that PersistTaskSettings
' writes the chosen profile; the schedule time format is the one its twin SiteWizard/ExportTaskPage writes at the same
' place; the runner is the one that twin hands the scheduler.
Namespace AllListUpdatingWizard

    Partial Public Class ExportTaskSettingsView

        Private Const ImageWarning As String = NameOf(ImageWarning)

        Private Sub TaskProfileSave()
            Me.IsDirty = True
        End Sub

    End Class

End Namespace

Friend NotInheritable Class ScheduleSharedConstants

    Private Sub New()
    End Sub

    Friend Const ScheduleTimeFormat As String = "HH:mm"

End Class

Friend NotInheritable Class EngineUI

    Private Sub New()
    End Sub

    Friend Const ScheduleTaskRunnerEXE As String = "Pelvera.DocsTaskRunner.exe"

End Class

' The page tags a password box that shows the stored-password mark ("***") with this key; nothing reads it. A
' placeholder (shared/BUILD.md), not the product's text. The page names it Web.SharePoint.WebPartBase, which resolves
' under System.Web (the project imports System).
Namespace Global.System.Web.SharePoint

    Friend NotInheritable Class WebPartBase

        Private Sub New()
        End Sub

        Friend Const EncryptionKey As String = NameOf(EncryptionKey)

    End Class

End Namespace
