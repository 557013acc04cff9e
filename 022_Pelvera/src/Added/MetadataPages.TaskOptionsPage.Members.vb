' What the task options page (App/MetadataPages/TaskOptionsPage) names and no file holds, written from it:
' - its task and the task's lookup file (mSettings, mLookup), which its constructor and Load set;
' - AppHost.WindowRedrawLock.Attach: the window redraw lock, as CredentialHelpers.ControlInvoker takes it
'   (IntPtr.Zero lets the window redraw again);
' - its MessageText members (placeholders: their own names).
' The page's choices are read and saved under the names of 023's model, mended in place in the page (as its built twin
' AllListUpdatingWizard/UpdateOptionsView reads them): item action default = None, keep = UpdateActionColumn/AddVersion,
' without versioning = Replace; dates and users not updated = DoNotUpdate; a file checked out to someone: "do nothing" =
' FileOptions.CheckedOutUserOptions.LeaveAsIs, "undo checkout for myself" = CheckIn, "undo checkout for all other
' users" = Overwrite (FileOptions.UserCheckedOutAction, the member 023's runner reads, BulkUploadHelper.cs:195).
Imports Pelvera.DocKIT.AllList.Updating.Model

Namespace App.MetadataPages

    Partial Class TaskOptionsPage

        Private mSettings As TaskSettings
        Private mLookup As LookupDataFile

    End Class

End Namespace

Namespace AppHost

    Partial Class WindowRedrawLock

        Public Shared Function Attach(ByVal handle As IntPtr) As Boolean
            Return CredentialHelpers.ControlInvoker.LockWindowUpdate(handle)
        End Function

    End Class

End Namespace

Partial Friend NotInheritable Class MessageText
    Public Shared Function [PageTitle]() As String
        Return NameOf([PageTitle])
    End Function
    Public Shared Function [LoadSettingsError]() As String
        Return NameOf([LoadSettingsError])
    End Function
    Public Shared Function [ValidateSettingsError]() As String
        Return NameOf([ValidateSettingsError])
    End Function
    Public Shared Function [ComboSelectionSource]() As String
        Return NameOf([ComboSelectionSource])
    End Function
    Public Shared Function [ComboSelectionError]() As String
        Return NameOf([ComboSelectionError])
    End Function
    Public Shared Function [HelpUrlPrefix]() As String
        Return NameOf([HelpUrlPrefix])
    End Function
    Public Shared Function [VersioningSettingsHelpTopic]() As String
        Return NameOf([VersioningSettingsHelpTopic])
    End Function
    Public Shared Function [VersioningHelpTopic]() As String
        Return NameOf([VersioningHelpTopic])
    End Function
End Class
