' AppCore.AppPaths, AppCore.NativeMethods, Persistence.FileStore and PathUtilities.PathNormalizer: the names under
' which the search rule wizard's pages call the list exporter's settings folder, the window-redraw lock, the
' settings-file store and the folder-name check; written from those pages, each handing on to the built class.
Imports System.IO

Namespace AppCore

    Friend NotInheritable Class AppPaths

        Private Sub New()
        End Sub

        ''' <summary>The program's settings folder, with a trailing separator (callers append the name).</summary>
        Public Shared Function GetApplicationDataPath() As String
            Return ConfigHelpers.AppDataPaths.ConfigurationFolder()
        End Function

    End Class

    Friend NotInheritable Class NativeMethods

        Private Sub New()
        End Sub

        ''' <summary>Locks the window's redrawing; IntPtr.Zero releases the lock (user32's LockWindowUpdate).</summary>
        Public Shared Function SetThreadExecutionState(ByVal windowHandle As IntPtr) As Boolean
            Return Pelvera.Windows.Application.UI.UIManagement.LockWindowUpdate(windowHandle)
        End Function

    End Class

End Namespace

Namespace Persistence

    Friend NotInheritable Class FileStore(Of T As Class)

        Private Sub New()
        End Sub

        Public Shared Sub Serialize(ByVal settings As T, ByVal filePath As String)
            ConfigHelpers.SettingsFileStore(Of T).Serialize(settings, filePath)
        End Sub

        Public Shared Function Deserialize(ByVal filePath As String) As T
            Return ConfigHelpers.SettingsFileStore(Of T).Deserialize(filePath)
        End Function

    End Class

End Namespace

Namespace PathUtilities

    Friend NotInheritable Class PathNormalizer

        Private Sub New()
        End Sub

        ''' <summary>The path without the characters that a path may not hold.</summary>
        Public Shared Function FilterInvalidChars(ByVal folderPath As String) As String
            Dim invalid As Char() = Path.GetInvalidPathChars()
            Return New String(folderPath.Where(Function(c) Array.IndexOf(invalid, c) < 0).ToArray())
        End Function

    End Class

End Namespace
