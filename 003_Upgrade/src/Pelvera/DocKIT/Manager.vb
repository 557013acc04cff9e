Imports System.IO

Namespace Pelvera.DocKIT
''' <summary>
''' What the upgrade program asks of the product before it starts: who runs it, the catalogue
''' server, the licence check and where the error log goes.
''' </summary>
Friend NotInheritable Class Manager
    Private Sub New()
    End Sub

    ''' <summary>The licence file, in the program's folder.</summary>
    Friend Const LicenseFileName As String = "License.lic"

    Friend Shared ReadOnly Property LicenseFilePath() As String
        Get
            Return Path.Combine(System.Windows.Forms.Application.StartupPath, LicenseFileName)
        End Get
    End Property

    ''' <summary>The user who runs the program, as DOMAIN\user.</summary>
    Friend Shared Function GetCurrentUserNameOfInteractiveUser() As String
        Return Environment.UserDomainName & "\" & Environment.UserName
    End Function

    ''' <summary>The server that holds the task catalogue: this machine.</summary>
    Friend Shared Function GetCatalogServerName() As String
        Return Environment.MachineName
    End Function

    ''' <summary>
    ''' Empty when the program may run, else the reason it may not. Without a licence file it
    ''' refuses; a licence file is validated by the licensing service, which is not here, so a
    ''' present file is refused as well.
    ''' </summary>
    Friend Shared Function CheckLicenseFileForRunTime() As String
        If Not File.Exists(LicenseFilePath) Then
            Return "No licence file was found (" & LicenseFilePath & ")."
        End If
        Return "The licence file could not be validated (" & LicenseFilePath & ")."
    End Function

    ''' <summary>The folder of the error log: the product's common data folder.</summary>
    Friend Shared ReadOnly Property ErrorLogPath() As String
        Get
            Return Global.Pelvera.Windows.Application.Usage.Product.CommonAppDataPath
        End Get
    End Property
End Class
End Namespace
