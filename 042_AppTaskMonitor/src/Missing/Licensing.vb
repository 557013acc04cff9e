' The task monitor's licence and evaluation checks (missing from the first commit), written from
' AppBootstrap.Main: the licence (LicenseValidator.Validate, ConnectivityChecker.IsReachable), the
' evaluation's expiry (SettingsStore.GetTaskLogFilePath) and allowance (AppEnvironment.IsReady,
' AppInfo.IsRestricted). They ask the licensing component (COM ProgID LMSInteropSDK.EvalCheck) and the
' migrator's EvalRestrictor (part 035); without a licensing component that answers, nothing passes.
Imports Pelvera.Windows.Application.Usage

Friend NotInheritable Class LicenseValidator

    Private Const EvalCheckProgId As String = "LMSInteropSDK.EvalCheck"

    ''' <summary>True when the licensing component reports the product licensed or in a running evaluation.</summary>
    Public Shared Function Validate(ByVal productName As String) As Boolean
        Try
            Dim evalCheck As Object = CreateEvalCheck()
            Product.EvalType = CType(evalCheck.EvalOrLicense(productName, AppInfo.ProductVersion, 0), EvalTypeEnum)
            Product.IsEvalPeriodExpired = CBool(evalCheck.IsEvalExpired)
            Return Not Product.IsEvalPeriodExpired
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The expiry message, empty while the evaluation runs or the product is licensed.</summary>
    Friend Shared Function GetExpiryMessage() As String
        Try
            Dim evalCheck As Object = CreateEvalCheck()
            If CBool(evalCheck.IsEvalExpired) Then Return Product.EvalMessage & ""
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Private Shared Function CreateEvalCheck() As Object
        Dim evalCheck As Object = CreateObject(EvalCheckProgId)
        evalCheck.Initialize(AppDomain.CurrentDomain.BaseDirectory)
        Return evalCheck
    End Function

End Class

Friend NotInheritable Class ConnectivityChecker
    ''' <summary>The licence check of the run (eval, support) as the licensing component answers it.</summary>
    Public Shared Function IsReachable(ByVal eval As Boolean, ByVal support As Boolean) As Boolean
        Return LicenseValidator.Validate(AppInfo.ProductName)
    End Function
End Class

Friend NotInheritable Class AppEnvironment

    Public Shared Sub CreateDirectoryIfNotExists(ByVal folder As String)
        If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>True while the evaluation allowance still lets the migrator export files.</summary>
    Public Shared Function IsReady() As Boolean
        Return Pelvera.XPlica.EvalRestrictor.CanAllowFileExport(Pelvera.XPlica.TaskType.LibraryExportToSharePoint)
    End Function

End Class
