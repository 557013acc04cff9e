' The rest of the list exporter's folders, credential store and grid helpers (ConfigHelpers.AppDataPaths,
' ConfigHelpers.CredentialStore, ConfigHelpers.GridHelpers), written from the item import dialogs that call
' them (FileShareManagerForm, FileShareDialog, CategoryColorForm).
Imports System.IO

Namespace ConfigHelpers

    Partial Class AppDataPaths

        ''' <summary>The user's own data folder of the program (file shares), without a trailing separator.</summary>
        Public Shared Function GetAppDataFolder() As String
            Return GetLocalStoragePath().TrimEnd(Path.DirectorySeparatorChar)
        End Function

        ''' <summary>The program's folder for temporary files.</summary>
        Public Shared Function TempFolderPath() As String
            Return Path.Combine(Path.GetTempPath(), Pelvera.Windows.Application.Usage.Product.ShortName & "")
        End Function

        ''' <summary>The present time as a part of a file name.</summary>
        Public Shared Function GetDateTimeStamp() As String
            Return DateTime.Now.ToString("yyyyMMddHHmmss")
        End Function

        ''' <summary>The key of the user's own files: the user's name.</summary>
        Public Shared Function GetUserKey() As String
            Return Environment.UserName
        End Function

    End Class

    Partial Class CredentialStore

        ''' <summary>Stores a profile of the name with the password.</summary>
        Public Shared Function RegisterCredentials(ByVal profileName As String, ByVal password As String) As Boolean
            Return SaveCredential(profileName, password)
        End Function

        ''' <summary>The names of the stored profiles, sorted unless asked as listed.</summary>
        Public Shared Function GetRegisteredCredentials(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function

        ''' <summary>The network credential of the named stored profile.</summary>
        Public Shared Function GetCredential(ByVal profileName As String) As Net.NetworkCredential
            Return GetCredentialProfile(profileName)
        End Function

    End Class

    ''' <summary>The grid calls of the list exporter's dialogs.</summary>
    Friend NotInheritable Class GridHelpers

        Private Delegate Sub ClearRowsDelegate()

        Private Sub New()
        End Sub

        ''' <summary>Sizes the grid's columns to their content once the rows are in.</summary>
        Public Shared Sub FormatGrid(ByVal grid As DataGridView)
            grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        ''' <summary>Makes the grid ready for rows added from code: no new-row line, whole rows selected.</summary>
        Public Shared Sub PrepareGrid(ByVal grid As DataGridView)
            grid.AllowUserToAddRows = False
            grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End Sub

        ''' <summary>Clears the grid's rows on the grid's own thread.</summary>
        Public Shared Sub ClearGridRows(ByVal grid As DataGridView)
            grid.Invoke(New ClearRowsDelegate(AddressOf grid.Rows.Clear))
        End Sub

    End Class

End Namespace
