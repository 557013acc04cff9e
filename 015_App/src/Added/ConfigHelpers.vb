' The list exporter's folders and settings stores (ConfigHelpers.AppDataPaths, StoreSettings,
' SettingsFileStore, SettingsSerializer), written from their callers (the proxy settings, export options,
' favorites and credential forms, the settings migrator): the settings folder is under the common
' application data, the data folder is the store settings' user data path; the stores hand on to the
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

        Private Shared dataFolderPath As String

        ''' <summary>Reads the data folder again from the store settings (after they changed).</summary>
        Public Shared Sub Reload()
            dataFolderPath = StoreSettings.Current.CommonUserDataPath
            If String.IsNullOrEmpty(dataFolderPath) Then
                dataFolderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Pelvera.Windows.Application.Usage.Product.ShortName & "", "Data")
            End If
        End Sub

        ''' <summary>The program's data folder (the store settings' user data path), with a trailing separator.</summary>
        Public Shared Function GetDataFolder() As String
            If dataFolderPath Is Nothing Then Reload()
            Return dataFolderPath.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        End Function

        ''' <summary>The folder of the licence files, in the data folder.</summary>
        Public Shared Function GetLicenseFolder() As String
            Return GetDataFolder() & "License" & Path.DirectorySeparatorChar
        End Function

        ''' <summary>The folder of the error log, in the data folder.</summary>
        Public Shared Function GetErrorLogFolder() As String
            Return GetDataFolder() & "Logs" & Path.DirectorySeparatorChar
        End Function

        Public Shared Function GetComputerName() As String
            Return Environment.MachineName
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

    ''' <summary>Where the program keeps its users' data; the settings migrator points it at a new folder.</summary>
    Public Class StoreSettings

        Private Shared ReadOnly currentSettings As New StoreSettings()

        Public Shared ReadOnly Property Current As StoreSettings
            Get
                Return currentSettings
            End Get
        End Property

        ''' <summary>The users' data folder (empty: the program's default).</summary>
        Public Property CommonUserDataPath As String = String.Empty

        ''' <summary>Points the error log at the log folder of the users' data folder.</summary>
        Public Shared Sub SetLogOptions()
            Dim writer As Pelvera.Windows.Application.Logging.IErrorLogWriter = Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
            If writer IsNot Nothing AndAlso Not String.IsNullOrEmpty(Current.CommonUserDataPath) Then
                writer.ErrorLogPath = Path.Combine(Current.CommonUserDataPath, "Logs")
            End If
        End Sub

    End Class

End Namespace
