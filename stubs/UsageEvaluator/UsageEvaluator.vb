' Stand-in for the licence evaluation component that the list exporter's settings migrator (015
' SettingsMigration/SettingsMigrator.vb) creates to learn the licence state and, on the first start
' after an upgrade, to have the settings of the older data folder moved over. Only the members that
' the migrator calls are here, written from those calls. It holds no licence and always refuses: the
' evaluation result is the expired type (0), the first-use time has run out, no evaluation minutes
' are left and no texts are given; StartEvaluation reports the expired type to the result callback
' and finds no older settings to migrate. What the caller hands in is only kept.
Namespace Pelvera.Windows.Application.Usage

    Public Class UsageEvaluator

        ''' <summary>The licence type that the evaluation reports (the values of the product's EvalTypeEnum).</summary>
        Public Enum CReturn
            Expired = 0
        End Enum

        ''' <summary>Called with the older data folder and the new one when older settings are found.</summary>
        Public Delegate Sub SettingsMigrationCallback(ByVal path As String, ByVal targetPath As String)

        ''' <summary>Called with the licence type once the evaluation has run.</summary>
        Public Delegate Sub UsageResultCallback(ByVal uses As CReturn)

        Private licenseFolder As String = String.Empty
        Private productName As String = String.Empty
        Private applicationTitle As String = String.Empty
        Private productCode As String = String.Empty
        Private productId As String = String.Empty

        Public Sub SetLicenseFolder(ByVal folder As String)
            licenseFolder = If(folder, String.Empty)
        End Sub

        Public Sub SetProductName(ByVal name As String)
            productName = If(name, String.Empty)
        End Sub

        Public Sub SetApplicationTitle(ByVal title As String)
            applicationTitle = If(title, String.Empty)
        End Sub

        Public Sub SetProductCode(ByVal code As String)
            productCode = If(code, String.Empty)
        End Sub

        Public Sub SetProductId(ByVal id As String)
            productId = If(id, String.Empty)
        End Sub

        Public Sub Initialize(ByVal title As String, ByVal silent As Boolean)
            applicationTitle = If(title, String.Empty)
        End Sub

        ''' <summary>
        ''' Runs the evaluation: the stand-in reports the expired type and finds no older settings,
        ''' so the migration callback is not called.
        ''' </summary>
        Public Sub StartEvaluation(ByVal owner As System.Windows.Forms.Form, ByVal isDemo As Boolean, ByVal icon As System.Drawing.Bitmap,
                                   ByVal computerName As String, ByVal licenseFolder As String, ByVal dataFolder As String,
                                   ByVal productKey As String, ByVal demoMode As Boolean,
                                   ByVal settingsMigration As SettingsMigrationCallback, ByVal usageResult As UsageResultCallback)
            If usageResult IsNot Nothing Then usageResult(CReturn.Expired)
        End Sub

        Public Function GetEvaluationResult(ByVal title As String, ByVal code As String, ByVal installMode As Short) As Integer
            Return CReturn.Expired
        End Function

        Public Function GetLastEvaluationResult() As Integer
            Return CReturn.Expired
        End Function

        Public Function GetCounter() As Integer
            Return 0
        End Function

        Public Function IsFirstTimeUseExpired() As Boolean
            Return True
        End Function

        Public Function GetLeastInterval() As String
            Return String.Empty
        End Function

        Public Function GetAdjustedInterval() As String
            Return String.Empty
        End Function

        Public Function GetWaitingCallbackInterval() As Integer
            Return 0
        End Function

        Public Function GetTimerReference() As Integer
            Return 0
        End Function

        Public Function GetTimingCallback() As Integer
            Return 0
        End Function

        Public Function GetEvaluationMinutes() As Integer
            Return 0
        End Function

        Public Function GetIntervalText() As String
            Return String.Empty
        End Function

        Public Function GetDefaultIntervalText() As String
            Return String.Empty
        End Function

        Public Function IsSignalingEnabled() As Boolean
            Return False
        End Function

        Public Function GetErrorDescriptionTitle() As String
            Return String.Empty
        End Function

        Public Function GetErrorDescriptionMessage() As String
            Return String.Empty
        End Function

        Public Function GetFailedToStartDSTitle() As String
            Return String.Empty
        End Function

        Public Function GetProductVersion() As String
            Return String.Empty
        End Function

    End Class

End Namespace
