' The version label value that the export wizard's version page reads its version range into (declared nowhere under
' this name): a label read as a version by the engine's VersionHelper (018), compared by number, written back as
' its version text.
Namespace RemoteSiteModel

    Public NotInheritable Class VersionLabelValue

        Private ReadOnly _version As Version

        Private Sub New(ByVal version As Version)
            _version = version
        End Sub

        ''' <summary>The version of a label ("1", "2.5", …); a label that is no version reads as 0.0.0.0.</summary>
        Public Shared Function ParseLabel(ByVal label As String) As VersionLabelValue
            Return New VersionLabelValue(Pelvera.XPlica.Exporting.ProcessManagement.TaskRunnerCore.VersionHelper.GetVersion(label))
        End Function

        Public Shared Operator =(ByVal left As VersionLabelValue, ByVal right As VersionLabelValue) As Boolean
            Return left._version = right._version
        End Operator

        Public Shared Operator <>(ByVal left As VersionLabelValue, ByVal right As VersionLabelValue) As Boolean
            Return Not left = right
        End Operator

        Public Shared Operator >(ByVal left As VersionLabelValue, ByVal right As VersionLabelValue) As Boolean
            Return left._version > right._version
        End Operator

        Public Shared Operator <(ByVal left As VersionLabelValue, ByVal right As VersionLabelValue) As Boolean
            Return left._version < right._version
        End Operator

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other As VersionLabelValue = TryCast(obj, VersionLabelValue)
            Return other IsNot Nothing AndAlso other._version = _version
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return _version.GetHashCode()
        End Function

        Public Overrides Function ToString() As String
            Return _version.ToString()
        End Function

    End Class

End Namespace
