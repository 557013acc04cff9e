Option Strict On
Option Explicit On

Namespace App.Resources

    '''<summary>Strongly-typed access to the Messages resources of the export pages (App\Resources\Messages.resx).</summary>
    Friend Class Messages

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Pelvera.SPListX.UI.App.Resources.Messages", GetType(Messages).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ExportCenterSettingImportError() As String
            Get
                Return ResourceManager.GetString("ExportCenterSettingImportError", Culture)
            End Get
        End Property

    End Class

End Namespace
