' Host helper of the runner (missing from the first commit), written from Startup's calls: the
' product's folders, the evaluation check, the scheduler handle and small account/file helpers.
Imports System.IO
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Pelvera.Windows.Application.Usage

Friend Class HostHelper

    ''' <summary>ProgID of the scheduler COM object that holds the product's tasks.</summary>
    Private Const ScheduleOwnerProgId As String = "VSSSCHEDULEMGR.JobScheduler"
    ''' <summary>ProgID of the licensing component that answers the evaluation questions.</summary>
    Private Const EvalCheckProgId As String = "LMSInteropSDK.EvalCheck"

    ''' <summary>Folder of the executable, ending with a separator.</summary>
    Public Shared Function GetBaseDirectory() As String
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        If Not folder.EndsWith(Path.DirectorySeparatorChar) Then folder &= Path.DirectorySeparatorChar
        Return folder
    End Function

    Public Shared Function GetProductName() As String
        Return Product.ShortName
    End Function

    ''' <summary>The product's settings folder (common application data), created when missing.</summary>
    Public Shared Function GetSettingsPath() As String
        Dim folder As String = Product.CommonAppDataPath
        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Remaining evaluation allowance as the licensing component reports it.</summary>
    Public Shared Function GetEvaluationDetails() As String
        Try
            Dim evalCheck As Object = CreateObject(EvalCheckProgId)
            evalCheck.Initialize(GetBaseDirectory())
            Return CStr(evalCheck.LeftEvalDays) & "/" & CStr(evalCheck.EvalDays)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Empty when the product may run; otherwise the expiry message. Without a licensing component
    ''' that says the evaluation is still running, the product counts as expired.
    ''' </summary>
    Public Shared Function CheckForProductEvaluationExpire() As String
        Try
            Dim evalCheck As Object = CreateObject(EvalCheckProgId)
            evalCheck.Initialize(GetBaseDirectory())
            If CBool(evalCheck.IsEvalExpired) Then
                Return Product.EvalMessage & ""
            End If
            Return String.Empty
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Shared Function GetScheduleTaskOwner() As String
        Return ScheduleOwnerProgId
    End Function

    ''' <summary>The handle under which the scheduler keeps this product's tasks: the product's short name.</summary>
    Public Shared Function GetScheduleTaskId() As String
        Return Product.ShortName
    End Function

    ''' <summary>True when the task's settings file exists in the settings folder.</summary>
    Public Shared Function IsTaskExists(ByVal taskName As String) As Boolean
        Return File.Exists(Pelvera.DocKIT.TaskBase.GetTaskSettingsFile(taskName))
    End Function

    ''' <summary>Splits DOMAIN\user or user@domain; False when the name holds neither form.</summary>
    Public Shared Function TrySplitUserName(ByVal userName As String, ByRef accountName As String, ByRef domainName As String) As Boolean
        If String.IsNullOrEmpty(userName) Then Return False
        Dim slash As Integer = userName.IndexOf("\"c)
        If slash > 0 AndAlso slash < userName.Length - 1 Then
            domainName = userName.Substring(0, slash)
            accountName = userName.Substring(slash + 1)
            Return True
        End If
        Dim at As Integer = userName.IndexOf("@"c)
        If at > 0 AndAlso at < userName.Length - 1 Then
            accountName = userName.Substring(0, at)
            domainName = userName.Substring(at + 1)
            Return True
        End If
        Return False
    End Function

    ''' <summary>Accepts the server certificates of the sites the task connects to.</summary>
    Public Shared Function ValidateRemoteCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return True
    End Function

    Public Shared Sub DeleteDirectory(ByVal folder As String, ByVal recursive As Boolean)
        If Not String.IsNullOrEmpty(folder) AndAlso Directory.Exists(folder) Then
            Directory.Delete(folder, recursive)
        End If
    End Sub

End Class
