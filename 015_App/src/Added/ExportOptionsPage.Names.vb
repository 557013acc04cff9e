' What the file options page (App/Export/Forms/ExportOptionsPage) reads and no file holds: its range check's version
' parser (032's SPUtility.ConvertToVersion: "1.5" gives 1.5, text that is no version gives 0.0, which the page rejects),
' its message texts (missing string-table members: each returns its own name), its designer's Icon, and the update of
' a version folder name group that this version of the page has no controls for.
Namespace Utilities

    ''' <summary>Reads a version label ("1", "2.5") as a Version; 0.0 where the text is no version.</summary>
    Friend NotInheritable Class VersionParser
        Private Sub New()
        End Sub
        Public Shared Function ConvertStringToVersion(ByVal versionText As String) As System.Version
            Return Global.Pelvera.SharePoint.Remoting.SPUtility.ConvertToVersion(versionText)
        End Function
    End Class

End Namespace

Namespace App.Resources

    ''' <summary>The file options page's messages (App.Resources.Strings).</summary>
    Friend NotInheritable Class Strings
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property VersionStartMessage As String = NameOf(VersionStartMessage)
        Public Shared ReadOnly Property VersionStartCaption As String = NameOf(VersionStartCaption)
        Public Shared ReadOnly Property VersionEndMessage As String = NameOf(VersionEndMessage)
    End Class

End Namespace

Namespace App.Export.Forms

    Partial Friend Class ExportOptionsPage

        ''' <summary>The page's icon, as its designer sets it.</summary>
        Public Property Icon As System.Drawing.Icon

        ''' <summary>
        ''' Called when the version choice or the range changes. The version folder name controls are on
        ''' VersionOptionsPage; this page's designer holds none, so there is no group here to enable.
        ''' </summary>
        Private Sub UpdateVersionFolderNameGroup()
        End Sub

    End Class

End Namespace
