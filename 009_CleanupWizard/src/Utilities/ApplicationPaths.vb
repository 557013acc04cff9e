Imports System.IO

Namespace Utilities
''' <summary>
''' The folders where the product keeps its data, temporary files, crash dumps, setup files and
''' logs, below a "Pelvera" folder named after the product (Licensing.ProductInfo.ProductFolder,
''' set at start). The cleanup wizard deletes them.
''' </summary>
Friend NotInheritable Class ApplicationPaths
    Private Sub New()
    End Sub

    Private Shared Function ProductPath(ByVal root As String, ParamArray parts() As String) As String
        Dim productFolder As String = Licensing.ProductInfo.ProductFolder
        ' Without a product name the path would be the vendor's (or the system's) own folder.
        If String.IsNullOrEmpty(productFolder) Then
            Throw New InvalidOperationException("Licensing.ProductInfo.ProductFolder is not set.")
        End If
        Dim folder As String = Path.Combine(Path.Combine(root, "Pelvera"), productFolder)
        For Each part As String In parts
            folder = Path.Combine(folder, part)
        Next
        Return folder
    End Function

    ''' <summary>Holds one subfolder per saved task.</summary>
    Friend Shared Function CommonDataFolder() As String
        Return ProductPath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData))
    End Function

    Friend Shared Function TempFolder() As String
        Return ProductPath(Path.GetTempPath())
    End Function

    Friend Shared Function CrashDumpsFolder() As String
        Return ProductPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "CrashDumps")
    End Function

    Friend Shared Function SetupFilesFolder() As String
        Return ProductPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Setup")
    End Function

    Friend Shared Function LogFolder() As String
        Return ProductPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Logs")
    End Function

    ''' <summary>The program's folder, with a trailing separator: file names are appended to it.</summary>
    Friend Shared Function InstallationFolder() As String
        Return System.Windows.Forms.Application.StartupPath & Path.DirectorySeparatorChar
    End Function
End Class
End Namespace
