' Stand-in for the licensing COM component "LMSInteropSDK.EvalCheck", which the product creates with
' CreateObject to learn whether it is licensed or in a running evaluation. Only the members that the
' product calls are here, written from those calls. It holds no licence and always refuses: no product
' is licensed (EvalOrLicense gives 0, the expired type), the evaluation has expired and no days are
' left. What the caller hands in (install folder, product name, version, copyright) is only kept.
Imports System.Runtime.InteropServices

Namespace LMSInteropSDK

    <ComVisible(True), ProgId("LMSInteropSDK.EvalCheck")>
    Public Class EvalCheck

        ''' <summary>Licence type reported for every product: expired (no licence, no evaluation).</summary>
        Public Const ExpiredType As Integer = 0

        Private _installPath As String = String.Empty
        Private _copyright As String = String.Empty
        Private _appName As String = String.Empty

        Public Property ProductCopyright As String = String.Empty
        Public Property ProductName As String = String.Empty
        Public Property ProductVersion As String = String.Empty

        ''' <summary>Takes the folder where the licence files would be; the stand-in reads none.</summary>
        Public Sub Initialize(ByVal installPath As String)
            _installPath = If(installPath, String.Empty)
        End Sub

        Public Sub SetCopyright(ByVal copyright As String)
            _copyright = If(copyright, String.Empty)
        End Sub

        Public Sub AppName(ByVal name As String)
            _appName = If(name, String.Empty)
        End Sub

        ''' <summary>The licence type of the product: always the expired type.</summary>
        Public Function EvalOrLicense(ByVal productName As String, ByVal productVersion As String, ByVal supportMode As Integer) As Integer
            Return ExpiredType
        End Function

        ''' <summary>Always True: there is no evaluation period left.</summary>
        Public ReadOnly Property IsEvalExpired As Boolean
            Get
                Return True
            End Get
        End Property

        Public Function LeftEvalDays() As Integer
            Return 0
        End Function

        Public Function EvalDays() As Integer
            Return 0
        End Function

        Public Function LicenseType() As String
            Return String.Empty
        End Function

        Public Function LicenseDescription() As String
            Return String.Empty
        End Function

        Public Function LicenseDisplayName() As String
            Return String.Empty
        End Function

        Public Function LicenseUserName() As String
            Return String.Empty
        End Function

    End Class

End Namespace
