' The list exporter's settings folder and settings-file store (ConfigHelpers.AppDataPaths,
' ConfigHelpers.SettingsFileStore), written from their callers (the proxy settings form): the folder
' is the program's settings folder under the common application data; the store hands on to the
' task model's XML store.
Imports System.IO

Namespace ConfigHelpers

    Public NotInheritable Class AppDataPaths

        Private Sub New()
        End Sub

        ''' <summary>The program's settings folder, with a trailing separator (callers append the file name).</summary>
        Public Shared Function ConfigurationFolder() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Pelvera.Windows.Application.Usage.Product.ShortName & "", "Settings") & Path.DirectorySeparatorChar
        End Function

    End Class

    Public NotInheritable Class SettingsFileStore(Of T As Class)

        Private Sub New()
        End Sub

        ''' <summary>Writes the settings as XML to the file.</summary>
        Public Shared Sub Serialize(ByVal settings As T, ByVal filePath As String)
            ExportHostModel.ServiceLocator(Of T).Serialize(settings, filePath)
        End Sub

    End Class

End Namespace
