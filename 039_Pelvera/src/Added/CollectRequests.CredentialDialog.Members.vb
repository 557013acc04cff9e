' What the collect requests' credential dialog (CollectRequests\CredentialDialog) calls and no file holds, written from
' the dialog: the Shown handler its constructor hooks up (the stored profiles are listed and the profile the caller
' set through SelectedProfile is selected, once); the profile browser its browse button opens, after which it lists
' the profiles again (MetadataViewer's ProfileManagerForm); and Utility, the stored SharePoint credential profiles
' (part 016's ProfileManagerBase) and the error log (part 017's active error log writer).
Imports Pelvera.DMS

Namespace CollectRequests

    Partial Public Class CredentialDialog

        Private Sub CredentialDialog_Shown(ByVal sender As Object, ByVal e As EventArgs)
            If Not _isInitialized Then
                GetCredentialProfiles()
                SelectStringInComboBox(Me.ProfileList, _profileName)
                _isInitialized = True
            End If
        End Sub

    End Class

    Public Class SiteBrowserDialog
        Inherits MetadataViewer.ProfileManagerForm
    End Class

    Public NotInheritable Class Utility

        Private Sub New()
        End Sub

        Public Shared Function WriteToLog(ByVal moduleName As String, ByVal functionName As String, ByVal message As String) As Boolean
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(moduleName, functionName, message)
        End Function

        Public Shared Function GetCredentialProfileList() As String()
            Return ProfileManagerBase.GetProfiles()
        End Function

        Public Shared Function DidSharePointCredentialProfileExist(ByVal profileName As String) As Boolean
            Return ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function AddSharePointCredentialProfile(ByVal profileName As String, ByVal password As String) As Boolean
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

        ''' <summary>Replaces the stored password of the profile.</summary>
        Public Shared Function EditSharePointCredentialProfile(ByVal profileName As String, ByVal password As String) As Boolean
            ProfileManagerBase.RemoveProfile(profileName)
            Return ProfileManagerBase.AddProfile(profileName, password)
        End Function

    End Class

End Namespace
