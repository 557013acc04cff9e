' Keeps records of which SharePoint sites the current Windows user can reach and exposes checking,
' reading and deleting them as a WCF contract. InstanceContextMode.Single means one service object
' serves every call, so the dictionary is shared by all clients for the host's lifetime. IsActive
' and IsAlive probe a site through ClientOMProxy with the default network credentials and a
' KeyResolver key. They then store a PersistentConnectivity or Inactive entry under the lowercased
' URL, which GetSiteActivity and the delete methods read or remove.
Imports System.Net
Imports System.ServiceModel
Imports Pelvera.Web.SsoAssistant
Imports Pelvera.XPlica
Imports Pelvera.XPlica.UIManagement
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.ObjectModel
Imports Pelvera.Dockit.UIManagement
Imports SiteStatus = Pelvera.Dockit.UIManagement.SiteStatus

Namespace App.SiteActivity
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)> _
Public Class SiteActivityService
    Implements ISiteActivityService

    ''' <summary>
    ''' Keys are siteUrl.ToLower(), so URLs differing only in letter case share one entry, and each
    ''' new check overwrites the previous one.
    ''' </summary>
    Private _siteActivities As New Dictionary(Of String, FederatedSiteActivity)

    Public Function IsMounted() As Boolean Implements ISiteActivityService.IsMounted
        Return True
    End Function

    ''' <summary>
    ''' Success means an object model proxy was returned; LoginUrl then comes from that proxy's
    ''' context URL, not from the caller.
    ''' </summary>
    Public Function IsActive(ByVal siteUrl As String) As Boolean Implements ISiteActivityService.IsActive
        Dim loggedIn = False

        If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
            Dim objectModelProxy As ObjectModelProxy = Nothing
            Try
                Dim proxy As New ClientOMProxy(CredentialCache.DefaultNetworkCredentials, KeyResolver.ResolveKey(), SPAuthenticationMode.Windows, StsProvider.Adfs, Nothing)
                Dim message As String = ""
                objectModelProxy = proxy.GetSharePointObjectModelProxy(siteUrl, message, Nothing)

                If objectModelProxy IsNot Nothing Then
                    loggedIn = True

                    _siteActivities(siteUrl.ToLower()) = New FederatedSiteActivity() With
                      {
                         .IsActive = SiteStatus.PersistentConnectivity,
                         .VerifiedTimeUtc = DateTime.UtcNow,
                         .LoginUrl = objectModelProxy.GetContextUrl()
                      }
                    ' Every log call here passes LoadTextAt734 first and a per-method text second;
                    ' exception paths insert LoadTextAt488 before the URL or message.
                    Logger.GetInstance().WriteToLog(ResourceTable.LoadTextAt734(), ResourceTable.LoadTextAt250(), objectModelProxy.GetContextUrl(), ResourceTable.LoadTextAt1230())
                End If
            Catch ex As Exception
                Logger.GetInstance().WriteToLog(ResourceTable.LoadTextAt734(), ResourceTable.LoadTextAt250(), ResourceTable.LoadTextAt488(), siteUrl, ex.Message)
            Finally
                ' Disposing here releases the proxy even when the dictionary update or logging
                ' threw.
                If objectModelProxy IsNot Nothing Then
                    objectModelProxy.Dispose()
                    objectModelProxy = Nothing
                End If
            End Try
        End If

        ' Any failure records Inactive. A Nothing URL is stored under the empty key and a
        ' whitespace-only URL under itself; GetSiteActivity never looks up either key.
        If Not loggedIn Then
            _siteActivities(If(siteUrl, String.Empty).ToLower()) = New FederatedSiteActivity() With
            {
                .IsActive = SiteStatus.Inactive,
                .VerifiedTimeUtc = DateTime.UtcNow
            }
        End If

        Return loggedIn
    End Function

    ''' <summary>
    ''' Asks ClientOMProxy.IsLoggedIn directly instead of opening an object model proxy, and keeps
    ''' the caller's loginUrl for both outcomes.
    ''' </summary>
    Public Function IsAlive(ByVal siteUrl As String, ByVal loginUrl As String) As Boolean Implements ISiteActivityService.IsAlive
        Dim loggedIn = False

        If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
            Try
                Dim proxy As New ClientOMProxy(CredentialCache.DefaultNetworkCredentials, KeyResolver.ResolveKey(), SPAuthenticationMode.Windows, StsProvider.Adfs, Nothing)

                If proxy.IsLoggedIn(siteUrl, loginUrl) Then
                    loggedIn = True

                    _siteActivities(siteUrl.ToLower()) = New FederatedSiteActivity() With
                      {
                         .IsActive = SiteStatus.PersistentConnectivity,
                         .VerifiedTimeUtc = DateTime.UtcNow,
                         .LoginUrl = loginUrl
                      }
                    Logger.GetInstance().WriteToLog(ResourceTable.LoadTextAt734(), ResourceTable.LoadTextAt0(), siteUrl, ResourceTable.LoadTextAt4())
                End If
            Catch ex As Exception
                Logger.GetInstance().WriteToLog(ResourceTable.LoadTextAt734(), ResourceTable.LoadTextAt0(), ResourceTable.LoadTextAt488(), siteUrl, ex.Message)
            End Try
        End If

        If Not loggedIn Then
            _siteActivities(If(siteUrl, String.Empty).ToLower()) = New FederatedSiteActivity() With
            {
                .IsActive = SiteStatus.Inactive,
                .VerifiedTimeUtc = DateTime.UtcNow,
                .LoginUrl = loginUrl
            }
        End If

        Return loggedIn
    End Function

    ''' <summary>
    ''' Returns False only when Application.Exit throws, after logging the message.
    ''' </summary>
    Public Function Close() As Boolean Implements ISiteActivityService.Close
        Dim succeeded As Boolean = True

        Try
            Application.Exit()
        Catch ex As Exception
            succeeded = False
            Logger.GetInstance().WriteToLog(ResourceTable.LoadTextAt734(), ResourceTable.LoadTextAt1076(), ResourceTable.LoadTextAt488(), ex.Message)
        End Try

        Return succeeded
    End Function

    Public Function Greetings() As String Implements ISiteActivityService.Greetings
        Return ResourceTable.LoadTextAt926()
    End Function

    ''' <summary>
    ''' A blank URL or a URL with no entry gives NotYetVerified with VerifiedTimeUtc = Date.MinValue, never
    ''' Nothing. This lets callers tell "never checked" apart from Inactive.
    ''' </summary>
    Public Function GetSiteActivity(ByVal siteUrl As String) As FederatedSiteActivity Implements ISiteActivityService.GetSiteActivity
        Dim activity As New FederatedSiteActivity() With
        {
           .IsActive = SiteStatus.NotYetVerified,
           .VerifiedTimeUtc = Date.MinValue
        }

        If Not String.IsNullOrWhiteSpace(siteUrl) Then
            Try
                Dim key As String = siteUrl.ToLower()
                If _siteActivities.ContainsKey(key) Then
                    activity = _siteActivities(key)
                End If
            Catch ex As Exception
                Logger.GetInstance().WriteToLog(ResourceTable.LoadTextAt734(), ResourceTable.LoadTextAt312(), siteUrl, ex.Message)
            End Try
        End If

        Return activity
    End Function

    ''' <summary>
    ''' Returns the service's own Dictionary, not a copy, so in-process callers see later updates
    ''' and can change the stored entries.
    ''' </summary>
    Public Function GetAllSiteActivities() As Dictionary(Of String, FederatedSiteActivity) Implements ISiteActivityService.GetAllSiteActivities
        Return _siteActivities
    End Function

    ''' <summary>
    ''' Uses the same lowercased key as the checks, so any letter case deletes the entry; returns
    ''' False for blank URLs or absent keys.
    ''' </summary>
    Public Function DeleteSiteActivity(ByVal siteUrl As String) As Boolean Implements ISiteActivityService.DeleteSiteActivity
        Dim removed As Boolean = False

        If Not String.IsNullOrWhiteSpace(siteUrl) Then
            Try
                Dim key As String = siteUrl.ToLower()
                removed = _siteActivities.Remove(key)
            Catch ex As Exception
                Logger.GetInstance().WriteToLog(ResourceTable.LoadTextAt734(), ResourceTable.LoadTextAt312(), siteUrl, ex.Message)
            End Try
        End If

        Return removed
    End Function

    Public Function DeleteAllSiteActivities() As Boolean Implements ISiteActivityService.DeleteAllSiteActivities
        Dim succeeded = True

        Try
            If _siteActivities IsNot Nothing Then
                _siteActivities.Clear()
            End If
        Catch ex As Exception
            succeeded = False
            Logger.GetInstance().WriteToLog(ResourceTable.LoadTextAt734(), ResourceTable.LoadTextAt1108(), ex.Message)
        End Try

        Return succeeded
    End Function

    ''' <summary>
    ''' Encrypted anew on every call, as part 007's twin (ConnectionKeyProvider) does; nothing is cached.
    ''' </summary>
    Private Class KeyResolver
        ''' <summary>
        ''' Builds the key handed to every ClientOMProxy from fixed ResourceTable texts plus
        ''' DefaultIterations and 256, passed to Cryptographer.AesEncrypt.
        ''' </summary>
        Friend Shared Function ResolveKey() As String
            Return Pelvera.Windows.Application.Text.Cryptographer.AesEncrypt(ResourceTable.LoadTextAt512(), ResourceTable.LoadTextAt342(), ResourceTable.LoadTextAt1280(), DefaultIterations, ResourceTable.LoadTextAt1044(), 256)
        End Function
    End Class

End Class
End Namespace
