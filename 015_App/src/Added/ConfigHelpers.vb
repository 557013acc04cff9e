' The list exporter's folders, settings-file store and product details (ConfigHelpers.AppDataPaths,
' ConfigHelpers.SettingsFileStore/SettingsSerializer, ConfigHelpers.ApplicationInfo), written from their
' callers (the proxy settings, export options and favorites forms): the settings folder is under the common application data;
' the store hands on to the task model's XML store; the product details to the product information.
Imports System.IO

Namespace ConfigHelpers

    Public NotInheritable Class AppDataPaths

        Private Sub New()
        End Sub

        ''' <summary>The program's settings folder, with a trailing separator (callers append the file name).</summary>
        Public Shared Function ConfigurationFolder() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Pelvera.Windows.Application.Usage.Product.ShortName & "", "Settings") & Path.DirectorySeparatorChar
        End Function

        ''' <summary>The program's settings folder, with a trailing separator.</summary>
        Public Shared Function GetSettingsFolder() As String
            Return ConfigurationFolder()
        End Function

        ''' <summary>The program's settings folder, without a trailing separator (callers append one and the file name).</summary>
        Public Shared Function GetAppDataPath() As String
            Return ConfigurationFolder().TrimEnd(Path.DirectorySeparatorChar)
        End Function

        ''' <summary>The user's own storage folder of the program (favorites), with a trailing separator.</summary>
        Public Shared Function GetLocalStoragePath() As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Pelvera.Windows.Application.Usage.Product.ShortName & "") & Path.DirectorySeparatorChar
        End Function

        ''' <summary>The folder that an export goes to unless the user picks another: the user's documents.</summary>
        Public Shared Function GetDefaultExportFolder() As String
            Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End Function

    End Class

    Public NotInheritable Class SettingsFileStore(Of T As Class)

        Private Sub New()
        End Sub

        ''' <summary>Writes the settings as XML to the file.</summary>
        Public Shared Sub Serialize(ByVal settings As T, ByVal filePath As String)
            ExportHostModel.ServiceLocator(Of T).Serialize(settings, filePath)
        End Sub

        Public Shared Sub Save(ByVal settings As T, ByVal filePath As String)
            Serialize(settings, filePath)
        End Sub

        ''' <summary>Reads the settings from the XML file (Nothing when it is missing or unreadable).</summary>
        Public Shared Function Deserialize(ByVal filePath As String) As T
            Return ExportHostModel.ServiceLocator(Of T).Deserialize(filePath)
        End Function

        Public Shared Function Load(ByVal filePath As String) As T
            Return Deserialize(filePath)
        End Function

    End Class

    Public NotInheritable Class SettingsSerializer(Of T As Class)

        Private Sub New()
        End Sub

        ''' <summary>Writes the settings as XML to the file.</summary>
        Public Shared Sub Save(ByVal settings As T, ByVal filePath As String)
            ExportHostModel.ServiceLocator(Of T).Serialize(settings, filePath)
        End Sub

        ''' <summary>Reads the settings from the XML file (Nothing when it is missing or unreadable).</summary>
        Public Shared Function Load(ByVal filePath As String) As T
            Return ExportHostModel.ServiceLocator(Of T).Deserialize(filePath)
        End Function

    End Class

End Namespace

Namespace ConfigHelpers

    ''' <summary>The program's product details as the list exporter's forms read them (from the product information).</summary>
    Public NotInheritable Class ApplicationInfo

        Private Sub New()
        End Sub

        ''' <summary>The caption of the program's message boxes: the application's name.</summary>
        Public Shared ReadOnly Property ProductTitle As String
            Get
                Return Pelvera.Windows.Application.Usage.Product.ApplicationName
            End Get
        End Property

    End Class

End Namespace
