' Folders of the list updater (CredentialHelpers.AppPaths), missing from the first commit and written from
' its callers: the licence check hands the install folder to the licensing component, the lookup views
' write their sample files to the sample folder and return to the startup folder after a file dialog.
Imports System.IO

Namespace CredentialHelpers

    Public Class AppPaths

        ''' <summary>Folder that the program runs from, with a trailing separator.</summary>
        Public Shared Function GetInstallPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        End Function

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

        ''' <summary>Splits DOMAIN\user or user@domain into its user and domain names.</summary>
        Public Shared Function GetEncodedUserName(ByVal account As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.SplitUserAndDomain(account, userName, domainName)
        End Function

        ''' <summary>GetEncodedUserName under the name that the credential profile control calls.</summary>
        Public Shared Function SplitCredential(ByVal account As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return GetEncodedUserName(account, userName, domainName)
        End Function

    End Class

End Namespace
