' Saves and loads a settings object as XML (AppHost.SettingsSerializer(Of T)), declared nowhere in the first commit:
' part 035's XmlSerializationManager(Of T), which the task runner reads the settings files with, under the name and
' members that the migrator UI's settings dialogs call.
Imports Pelvera.XPlica

Namespace AppHost

    Public NotInheritable Class SettingsSerializer(Of T)

        Private Sub New()
        End Sub

        Public Shared Sub Save(ByVal settings As T, ByVal absoluteFilePath As String)
            XmlSerializationManager(Of T).Serialize(settings, absoluteFilePath)
        End Sub

        Public Shared Function Load(ByVal absoluteFilePath As String) As T
            Return XmlSerializationManager(Of T).Deserialize(absoluteFilePath)
        End Function

    End Class

End Namespace
