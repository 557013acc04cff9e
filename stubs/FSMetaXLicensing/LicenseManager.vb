' Stand-in for the licensing component that the metadata extractor's EvalChecker (028) calls.
' The real component and its licence server can't be had; this stand-in always refuses: every
' product reads as expired and unlicensed. Only the members that EvalChecker calls are here.
Namespace Licensing

Public Class LicenseManager
    ''' <summary>
    ''' The mode value that Product.EvalTypeEnum names Expired.
    ''' </summary>
    Private Const ExpiredMode As Integer = 0

    Public Property ApplicationLocation() As String
    Public Property ProductFullName() As String
    Public Property ProductShortName() As String
    Public Property ProductVersion() As String
    Public Property ProductCopyRight() As String

    Public Sub GetModeEx(ByVal applicationName As String, ByVal showDialog As Boolean)
    End Sub

    Public Function GetMode() As Integer
        Return ExpiredMode
    End Function

    Public Function GetDevMode(ByVal shortName As String, ByVal version As String, ByVal edition As Integer) As Integer
        Return ExpiredMode
    End Function

    Public Function IsEvalPeriodStarted() As Boolean
        Return True
    End Function

    Public Function IsEvalPeriodExpired() As Boolean
        Return True
    End Function

    Public Function GetLicenseType() As String
        Return String.Empty
    End Function

    Public Function GetLicenseDescription() As String
        Return String.Empty
    End Function

    Public Function GetLicenseDisplayName() As String
        Return String.Empty
    End Function

    Public Function GetLicensedCompanyName() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Shows the product name, version and copyright with the logo.
    ''' </summary>
    Public Sub ShowAboutDlg(ByVal parent As System.Windows.Forms.IWin32Window, ByVal loadAtStartup As Boolean, ByVal productLogo As System.Drawing.Image, ByVal programFilesPath As String, ByVal dataPath As String)
        System.Windows.Forms.MessageBox.Show(parent, ProductFullName & " " & ProductVersion & Environment.NewLine & ProductCopyRight, ProductFullName)
    End Sub
End Class

End Namespace
