' Folders of the list updater (CredentialHelpers.AppPaths), missing from the first commit and written from
' its callers: the licence check hands the install folder to the licensing component, the lookup views
' write their sample files to the sample folder and return to the startup folder after a file dialog; the to-do
' schedule page checks the task name and sets "run now".
Imports System.IO

Namespace CredentialHelpers

    Public Class AppPaths

        ''' <summary>Folder that the program runs from, with a trailing separator.</summary>
        Public Shared Function GetInstallPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        End Function

        ''' <summary>Splits an account DOMAIN\user (SiteWizard/SiteConnectionView's profile box) into its user and domain;
        ''' an account without a domain gives an empty domain.</summary>
        Public Shared Sub SplitDomain(ByVal account As String, ByRef userName As String, ByRef domain As String)
            Dim separator As Integer = account.IndexOf("\"c)
            If separator < 0 Then
                userName = account
                domain = String.Empty
            Else
                domain = account.Substring(0, separator)
                userName = account.Substring(separator + 1)
            End If
        End Sub

        ''' <summary>Folder that the program started from.</summary>
        Public Shared ReadOnly Property StartupFolder As String
            Get
                Return System.Windows.Forms.Application.StartupPath
            End Get
        End Property

        ''' <summary>The startup folder, restored as current directory after a file dialog.</summary>
        Public Shared Function CurrentDirectory() As String
            Return StartupFolder
        End Function

        ''' <summary>Folder for the sample metadata files, with a trailing separator (callers append the file name).</summary>
        Public Shared ReadOnly Property SampleFolder As String
            Get
                Return Path.Combine(Path.GetTempPath(), Pelvera.Windows.Application.Usage.Product.ShortName & "", "Samples") & Path.DirectorySeparatorChar
            End Get
        End Property

        ''' <summary>SampleFolder under the name that AllListUpdatingWizard/MetadataImportView reads.</summary>
        Public Shared ReadOnly Property SampleFilesPath As String
            Get
                Return SampleFolder
            End Get
        End Property

        ''' <summary>The startup folder under the name that AllListUpdatingWizard/MetadataImportView restores after its file dialog.</summary>
        Public Shared ReadOnly Property ExecutionPath As String
            Get
                Return CurrentDirectory()
            End Get
        End Property

        ''' <summary>The program's settings folder with a trailing separator, where 020's mapping templates are saved
        ''' (AllListUpdatingWizard/LookupSettingsView appends its template, user, domain and permission folder names).</summary>
        Public Shared Function GetApplicationFolder() As String
            Return Global.DocumentTools.AppStorage.SettingsFolder.TrimEnd(Path.DirectorySeparatorChar, "\"c) & Path.DirectorySeparatorChar
        End Function

        ''' <summary>Splits DOMAIN\user or user@domain into its user and domain names.</summary>
        Public Shared Function GetEncodedUserName(ByVal account As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.SplitUserAndDomain(account, userName, domainName)
        End Function

        ''' <summary>GetEncodedUserName under the name that the credential profile control calls.</summary>
        Public Shared Function SplitCredential(ByVal account As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return GetEncodedUserName(account, userName, domainName)
        End Function

        ''' <summary>Whether a task name holds no character that a folder name can't hold (the task is saved in a folder of its name).</summary>
        Public Shared Function IsValidTaskName(ByVal taskName As String) As Boolean
            Return Pelvera.DMS.TaskManager.IsValidFileName(taskName)
        End Function

        ''' <summary>Whether a task is already saved under the name (the to-do schedule page's duplicate check).</summary>
        Public Function IsAutoExportExists(ByVal taskName As String) As Boolean
            Return Pelvera.DMS.TaskManager.IsTaskExists(taskName)
        End Function

        ''' <summary>Whether the task runs as soon as the wizard closes (as the other schedule pages set TaskManager.RunTaskNow).</summary>
        Public Shared Sub ConfigureToDosTask(ByVal runNow As Boolean)
            Pelvera.DMS.TaskManager.RunTaskNow = runNow
        End Sub

        ' The three checks above under the names that AllListUpdatingWizard/ExportTaskSettingsView calls at the same places.
        Public Shared Function IsValidName(ByVal taskName As String) As Boolean
            Return IsValidTaskName(taskName)
        End Function

        Public Function TaskExists(ByVal taskName As String) As Boolean
            Return IsAutoExportExists(taskName)
        End Function

        Public Shared Sub IsCopyToClipBoard(ByVal runNow As Boolean)
            ConfigureToDosTask(runNow)
        End Sub

    End Class

End Namespace
