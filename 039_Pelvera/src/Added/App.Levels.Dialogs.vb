' The dialogs that the export wizard pages in App\Export\Ui open from App.Levels, declared nowhere: the stored
' credential profiles' manager that the credential pages open to add a profile (and then read the profile list
' again) is MetadataViewer's ProfileManagerForm.
Namespace App.Levels

    Public Class HelpDialog
        Inherits MetadataViewer.ProfileManagerForm
    End Class

End Namespace
