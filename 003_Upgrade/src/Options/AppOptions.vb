' Holds the settings the upgrade views share. MainNavigator gives the same instance to each view
' it creates, so values set on these public fields in one step are visible in later steps.
Namespace Options
    Public Class AppOptions

        Public _useDefaults As Boolean

        Public _autoSave As Boolean

        Public _displayName As String = String.Empty

        Public _sourcePath As String = String.Empty

        Public _targetPath As String = String.Empty

        Public _outputFolder As String = String.Empty

        Public _isEnabled As Boolean = False

        Public _parameters As New Dictionary(Of String, String)

        Public _resultTable As New DataTable

        Public _fontSize As Short = 8

        Public _footer As String = String.Empty
    End Class
End Namespace
