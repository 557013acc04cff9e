' The helper's folders, its instance name and its product-key check (missing from the first commit),
' written from AppHost's and ServiceHostController's calls. The key check asks the licensing component
' (COM ProgID LMSInteropSDK.EvalCheck); without a component that answers, the key counts as expired.
Imports System.IO
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Friend NotInheritable Class WebSsoOptionFileAccessLayer

    Public Shared Function GetLocalApplicationDataPath() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    End Function

    ''' <summary>Empty while the product key is valid; otherwise why it is not.</summary>
    Public Shared Function GetProductKeyExpiryMessage() As String
        Try
            Dim evalCheck As Object = CreateObject("LMSInteropSDK.EvalCheck")
            evalCheck.Initialize(GetInstallationPath())
            If CBool(evalCheck.IsEvalExpired) Then Return Pelvera.Windows.Application.Usage.Product.EvalMessage & ""
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>Folder of the executable, ending with a separator.</summary>
    Public Shared Function GetInstallationPath() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        If Not folder.EndsWith(Path.DirectorySeparatorChar) Then folder &= Path.DirectorySeparatorChar
        Return folder
    End Function

    ''' <summary>The helper's log folder under the user's local application data, created when missing.</summary>
    Public Shared Function GetLogDirectory() As String
        Dim folder As String = Path.Combine(GetLocalApplicationDataPath(), GetProductInstanceName())
        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>The product's instance name: its short name, or the executable's name before one is set.</summary>
    Public Shared Function GetProductInstanceName() As String
        Dim name As String = Pelvera.Windows.Application.Usage.Product.ShortName
        If String.IsNullOrEmpty(name) Then name = Path.GetFileNameWithoutExtension(Application.ExecutablePath)
        Return name
    End Function

    Public Shared Function ValidateRemoteCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return True
    End Function

End Class
