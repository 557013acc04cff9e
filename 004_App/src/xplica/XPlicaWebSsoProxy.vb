' Serves one shared WCF service object that tests whether sites can be reached through an ADFS
' federated sign-in and remembers the latest outcome per site. IsActive performs a full connect
' and IsAlive checks an existing persistent session. Each builds a new HttpRequestManager with the
' default network credentials and the decrypted license, then writes an Active or NonSPSite
' SiteActivity into one in-memory dictionary keyed by the lowercased URL. GetSiteActivity,
' GetAllSiteActivities and the delete methods read or clear that same dictionary, so a URL has a
' record only after one of the two check methods has run for it. Close ends the hosting Windows
' Forms application.
Imports Pelvera.SharePoint.Remoting
Imports System.ServiceModel
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement


Namespace xplica
''' <summary>
''' Single instance mode sends every call, from any client, to the same object, which is what lets
''' m_SiteActivities persist between calls.
''' </summary>
<ServiceBehavior(InstanceContextMode:=System.ServiceModel.InstanceContextMode.Single)> _
Public Class xplicaWebSsoProxy
    Implements IXPlicaWebSsoProxy


#Region "Private attributes"
    ''' <summary>
    ''' Holds the latest check result per site, keyed by siteUrl.ToLower so that differently cased
    ''' URLs share one entry; each new check overwrites the entry rather than adding another.
    ''' </summary>
    Private m_SiteActivities As Dictionary(Of String, SiteActivity)
#End Region

#Region "Constructor"

    Public Sub New()
        m_SiteActivities = New Dictionary(Of String, SiteActivity)()

    End Sub

#End Region

    ''' <summary>
    ''' Always True, so a caller learns that the service is mounted simply because the call returns.
    ''' </summary>
    Public Function IsMounted() As Boolean Implements IXPlicaWebSsoProxy.IsMounted
        Return True
    End Function

    ''' <summary>
    ''' Returns True only when Connect yields a web object; any exception is logged and treated as a
    ''' failure rather than rethrown.
    ''' </summary>
    Public Function IsActive(ByVal siteUrl As String) As Boolean Implements IXPlicaWebSsoProxy.IsActive
        Dim isSuccess As Boolean = False
        If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
            Dim web As SPWeb = Nothing
            Try
                Dim oHttpRequestManager As HttpRequestManager = New HttpRequestManager(CredentialCache.DefaultNetworkCredentials, _
                                                                                       XPlicaWebSsoConfiguration.XPlicaWebSsoLicense, _
                                                                                       StsProvider.ADFS, _
                                                                                       Nothing)
                ' Passed to Connect, but the login URL recorded below comes from FormsAuthLoginUrl
                ' rather than from this variable.
                Dim actualLoginUrl As String = ""
                web = oHttpRequestManager.Connect(siteUrl, actualLoginUrl)
                If (Not (web Is Nothing)) Then
                    isSuccess = True
                    'successfully connected, let's mark it as active
                    m_SiteActivities(siteUrl.ToLower) = New SiteActivity(Pelvera.XPlica.UIManagement.SiteStatus.Active, DateTime.UtcNow, oHttpRequestManager.FormsAuthLoginUrl)
                    LogManager.WriteToLog(AssemblyDetails.ProductName, _
                                          XPlicaFunctionNames.WSS_CONNECTION, _
                                          New Object() {web.Url, XPlicaSharedConstants.WasSuccess})
                End If
            Catch ex As Exception
                LogManager.WriteToLog(AssemblyDetails.ProductName, _
                                      XPlicaFunctionNames.WSS_CONNECTION, _
                                      New Object() {XPlicaSharedConstants.Error, _
                                                    siteUrl, _
                                                    ex.Message})
                'This is totally fine though, we are simply not able to connect to the specified site

            Finally
                ' Runs on both the success and the failure path, so the web object is released
                ' before the status is recorded and returned.
                If Not (web Is Nothing) Then
                    web.Dispose()
                    web = Nothing
                End If
            End Try
        End If
        ' A null URL leaves the dictionary untouched, but a whitespace-only URL skips the connect
        ' and still records NonSPSite; for example, "  " is stored under the key "  ". This
        ' failure record carries no login URL, unlike the success record.
        If (Not isSuccess) AndAlso (siteUrl IsNot Nothing) Then
            'this site is probably not on the right domain or has some other issue. It is either way an invalid site
            m_SiteActivities(siteUrl.ToLower) = New SiteActivity(Pelvera.XPlica.UIManagement.SiteStatus.NonSPSite, DateTime.UtcNow)
        End If
        Return isSuccess
    End Function

    ''' <summary>
    ''' Checks a persistent federated session for siteUrl against loginUrl instead of reconnecting;
    ''' the logging and null or blank URL rules match IsActive.
    ''' </summary>
    Public Function IsAlive(ByVal siteUrl As String, ByVal loginUrl As String) As Boolean Implements IXPlicaWebSsoProxy.IsAlive
        Dim isSuccess As Boolean = False
        If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
            Try
                Dim oHttpRequestManager As HttpRequestManager = New HttpRequestManager(CredentialCache.DefaultNetworkCredentials, _
                                                                                       XPlicaWebSsoConfiguration.XPlicaWebSsoLicense, _
                                                                                       StsProvider.ADFS, _
                                                                                       Nothing)

                isSuccess = oHttpRequestManager.CheckPeristentFederatedSession(siteUrl, loginUrl)
                If (isSuccess) Then
                    'the session is still valid, let's mark it as active
                    m_SiteActivities(siteUrl.ToLower) = New SiteActivity(Pelvera.XPlica.UIManagement.SiteStatus.Active, DateTime.UtcNow, loginUrl)
                    LogManager.WriteToLog(AssemblyDetails.ProductName, _
                                          XPlicaFunctionNames.WSS_CHECKCONNECTION, _
                                          New Object() {siteUrl, XPlicaSharedConstants.WasSuccess})
                End If
            Catch ex As Exception
                LogManager.WriteToLog(AssemblyDetails.ProductName, _
                                      XPlicaFunctionNames.WSS_CHECKCONNECTION, _
                                      New Object() {XPlicaSharedConstants.Error, _
                                                    siteUrl, _
                                                    ex.Message})
                'This is totally fine though, we are simply not able to connect to the specified site

            End Try
        End If
        ' Unlike IsActive, the failure record keeps the caller's loginUrl, so it stays readable
        ' through GetSiteActivity.
        If (Not isSuccess) AndAlso (siteUrl IsNot Nothing) Then
            'this site is not on the right domain. It is either way an invalid site
            m_SiteActivities(siteUrl.ToLower) = New SiteActivity(Pelvera.XPlica.UIManagement.SiteStatus.NonSPSite, DateTime.UtcNow, loginUrl)
        End If
        Return isSuccess
    End Function

    ''' <summary>
    ''' A True result means only that Application.Exit raised no exception.
    ''' </summary>
    Public Function Close() As Boolean Implements IXPlicaWebSsoProxy.Close
        Dim oRetVal As Boolean = True
        Try
            System.Windows.Forms.Application.Exit()

        Catch ex As Exception
            oRetVal = False
            LogManager.WriteToLog(AssemblyDetails.ProductName, _
                                  XPlicaFunctionNames.INTERNAL, _
                                  New Object() {XPlicaSharedConstants.Error, ex.Message})

        End Try
        Return oRetVal
    End Function


    Public Function Greetings() As String Implements IXPlicaWebSsoProxy.Greetings
        Return XPlicaFunctionNames.GREETING_MESSAGE
    End Function

    'Gets indication of the last successful connection & the status. Returns an unknown status in case the site was not checked
    Public Function GetSiteActivity(ByVal siteUrl As String) As SiteActivity Implements IXPlicaWebSsoProxy.GetSiteActivity
        ' Default for blank input, an unchecked site or a lookup error: status Unknown, with
        ' DateTime.MinValue as the time.
        Dim retVal As New SiteActivity(Pelvera.XPlica.UIManagement.SiteStatus.Unknown, DateTime.MinValue)
        If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
            Try
                ' Lowercased to match the keys written by IsActive and IsAlive.
                Dim key As String = siteUrl.ToLower
                If (m_SiteActivities.ContainsKey(key)) Then retVal = m_SiteActivities(key)
            Catch ex As Exception
                LogManager.WriteToLog(AssemblyDetails.ProductName, _
                                      XPlicaFunctionNames.GET_SITE_ACTIVITY, _
                                      New Object() {siteUrl, _
                                                    ex.Message})
            End Try
        End If
        Return retVal
    End Function


    Public Function GetAllSiteActivities() As System.Collections.Generic.Dictionary(Of String, SiteActivity) Implements IXPlicaWebSsoProxy.GetAllSiteActivities
        ' Returns the shared dictionary field itself, keyed by lowercased URL, rather than a
        ' separately built collection.
        Return m_SiteActivities
    End Function

    Public Function DeleteSiteActivity(ByVal siteUrl As String) As Boolean Implements IXPlicaWebSsoProxy.DeleteSiteActivity
        Dim isSucess As Boolean = False
        If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
            Try
                Dim key As String = siteUrl.ToLower
                ' Remove returns False when no entry exists, so a False result covers both an
                ' unknown site and blank input.
                isSucess = m_SiteActivities.Remove(key)
            Catch ex As Exception
                LogManager.WriteToLog(AssemblyDetails.ProductName, _
                                      XPlicaFunctionNames.DELETE_SITE_ACTIVITY, _
                                      New Object() {siteUrl, ex.Message})
            End Try
        End If
        Return isSucess
    End Function

    Public Function DeleteAllSiteActivities() As Boolean Implements IXPlicaWebSsoProxy.DeleteAllSiteActivities
        ' Starts as True, so clearing an already empty dictionary still reports success.
        Dim isSucess As Boolean = True
        Try
            If (Not m_SiteActivities Is Nothing) Then
                m_SiteActivities.Clear()
            End If
        Catch ex As Exception
            isSucess = False
            LogManager.WriteToLog(AssemblyDetails.ProductName, _
                                  XPlicaFunctionNames.DELETE_ALL_SITE_ACTIVITY, _
                                  ex.Message)
        End Try
        Return isSucess
    End Function

    Private Class XPlicaWebSsoConfiguration

        ''' <summary>
        ''' The license is decrypted on every call, so each HttpRequestManager built by IsActive or
        ''' IsAlive triggers a new decryption.
        ''' </summary>
        Friend Shared Function XPlicaWebSsoLicense() As String
            Return LicenseCipher.Decrypt("ENCRYPTED_LICENSE_PLACEHOLDER", _
                                         "SECRET_PLACEHOLDER_1", _
                                         "SECRET_PLACEHOLDER_2", _
                                         LicenseCipherSetting, _
                                         "SECRET_PLACEHOLDER_3", _
                                         256)
        End Function

    End Class

End Class
End Namespace
