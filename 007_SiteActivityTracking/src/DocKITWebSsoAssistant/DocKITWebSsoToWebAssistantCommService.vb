' Hosts a single-instance WCF service that a web front end calls to ask whether SharePoint sites
' can be reached, and it keeps an in-memory record of each site's last known state. IsActive and
' IsAlive probe a site with a new SharePointConnectionSet, built from the current Windows network
' credentials and a key from ConnectionKeyProvider. Each probe then overwrites that site's entry
' in the shared activity dictionary with Active or Inactive and the UTC time. The Get and Delete
' members read and prune the same dictionary, always keyed by the lower-cased site URL, so a
' lookup returns only the None default until a probe has run for that site.
Imports System.ServiceModel
Imports DocKITWebSsoAssistant
Imports DocKITWebSsoAssistant.SharePointConnectivity
Imports DocKITWebSsoAssistant.SharePointSessions
Imports Pelvera.DocKIT.UIManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

Namespace DocKITWebSsoAssistant
    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)> _
    Partial Public Class DocKITWebSsoToWebAssistantCommService
        Implements DocKITWebSsoToWebAssistantCommGateway

        ''' <summary>
        ''' Supplies the key string that both probe methods pass into SharePointConnectionSet.
        ''' </summary>
        Private Class ConnectionKeyProvider
            Friend Shared Function GetEncryptedKey() As String
                ' The key is rebuilt on every call from resource values and KeyIterations, so each
                ' probe repeats this encryption.
                Return Pelvera.Windows.Application.Text.Cryptographer.AesEncrypt(ResourceText.Text060, ResourceText.Text061, ResourceText.Text015, KeyIterations, ResourceText.Text063, 256)
            End Function
        End Class

        ''' <summary>
        ''' Starts empty; because ServiceBehavior sets InstanceContextMode.Single, this one instance
        ''' and its dictionary serve every client call for the host's lifetime.
        ''' </summary>
        Public Sub New()
            _siteActivities = New Dictionary(Of String, SiteActivity)()
        End Sub

        ''' <summary>
        ''' Always True, so a caller can use it as a cheap check that the endpoint answers at all.
        ''' </summary>
        Public Function IsMounted() As Boolean Implements DocKITWebSsoToWebAssistantCommGateway.IsMounted
            Return True
        End Function

        Public Function IsActive(siteUrl As String) As Boolean Implements DocKITWebSsoToWebAssistantCommGateway.IsActive
            'check if siteUrl is accessible
            Dim _siteAccessible As Boolean = False

            ' Null, empty or whitespace URLs skip the probe, but the Inactive write below still
            ' runs for any non-null value, so "  " ends up stored as an Inactive entry keyed "  ".
            If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
                Dim _scs As SharePointConnection = Nothing
                Try
                    'check if a web site
                    Dim _spcs As SharePointConnectionSet = New SharePointConnectionSet(System.Net.CredentialCache.DefaultNetworkCredentials, ConnectionKeyProvider.GetEncryptedKey(), SPAuthenticationMode.Saml, StsProvider.AdfsV1, Nothing)
                    Dim _message As String = ""
                    ' Success is judged only by whether Connect returns a connection; the message
                    ' variable handed to it is not read afterwards.
                    _scs = _spcs.Connect(siteUrl, _message, Nothing)
                    If (_scs IsNot Nothing) Then
                        _siteAccessible = True
                        _siteActivities(siteUrl.ToLower()) = New SiteActivity() With {
                            .Status = SiteStatus.Active,
                            .Time = DateTime.UtcNow,
                            .LoginUrl = siteUrl
                        }
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceText.Text073, ResourceText.Text074, _scs.Identity, ResourceText.Text075)
                    End If
                Catch ex As Exception
                    ' The exception is logged and swallowed, so the caller sees only False and the
                    ' Inactive entry recorded below.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceText.Text073, ResourceText.Text074, ResourceText.Text076, siteUrl, ex.Message)
                Finally
                    ' Disposing in Finally releases the connection even when the logging after a
                    ' successful connect throws.
                    If (_scs IsNot Nothing) Then
                        _scs.Dispose()
                        _scs = Nothing
                    End If
                End Try
            End If

            ' Replaces any earlier entry outright, so a LoginUrl saved by a previous success is
            ' lost, unlike in IsAlive, which keeps loginUrl on failure.
            If (Not _siteAccessible AndAlso siteUrl IsNot Nothing) Then
                'we will save last time state activity
                _siteActivities(siteUrl.ToLower()) = New SiteActivity() With {
                    .Status = SiteStatus.Inactive,
                    .Time = DateTime.UtcNow
                }
            End If

            Return _siteAccessible
        End Function

        ''' <summary>
        ''' Checks reachability by opening the login page instead of a full connection; loginUrl is
        ''' recorded in both the Active and the Inactive entry.
        ''' </summary>
        Public Function IsAlive(siteUrl As String, loginUrl As String) As Boolean Implements DocKITWebSsoToWebAssistantCommGateway.IsAlive
            Dim _loginPageAccessible As Boolean = False

            If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
                Dim _spcs As SharePointConnectionSet = Nothing
                Try
                    _spcs = New SharePointConnectionSet(System.Net.CredentialCache.DefaultNetworkCredentials, ConnectionKeyProvider.GetEncryptedKey(), SPAuthenticationMode.Saml, StsProvider.AdfsV1, Nothing)
                    If (_spcs.OpenLoginPage(siteUrl, loginUrl)) Then
                        _loginPageAccessible = True

                        'we will save last time state activity
                        _siteActivities(siteUrl.ToLower()) = New SiteActivity() With {
                            .Status = SiteStatus.Active,
                            .Time = DateTime.UtcNow,
                            .LoginUrl = loginUrl
                        }

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceText.Text073, ResourceText.Text077, siteUrl, ResourceText.Text059)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceText.Text073, ResourceText.Text077, ResourceText.Text076, siteUrl, ex.Message)
                End Try
            End If

            ' Runs after a False result from OpenLoginPage and after a caught exception alike, so
            ' every non-null URL leaves an entry with a fresh timestamp.
            If (Not _loginPageAccessible AndAlso siteUrl IsNot Nothing) Then
                'we will save last time state activity
                _siteActivities(siteUrl.ToLower()) = New SiteActivity() With {
                    .Status = SiteStatus.Inactive,
                    .Time = DateTime.UtcNow,
                    .LoginUrl = loginUrl
                }
            End If

            Return _loginPageAccessible
        End Function

        ''' <summary>
        ''' Returns True when Exit raises no exception; a True result does not prove the process has
        ''' already ended.
        ''' </summary>
        Public Function Close() As Boolean Implements DocKITWebSsoToWebAssistantCommGateway.Close
            Dim _closeStatus As Boolean = True

            Try
                'close utility
                System.Windows.Forms.Application.Exit()
            Catch ex As Exception
                _closeStatus = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceText.Text073, ResourceText.Text079, ResourceText.Text076, ex.Message)
            End Try

            Return _closeStatus
        End Function

        Public Function Greetings() As String Implements DocKITWebSsoToWebAssistantCommGateway.Greetings
            Return ResourceText.Text082
        End Function

#Region "Activity Tracking"

        ''' <summary>
        ''' The default result uses Status None and Date.MinValue, so callers can tell a site that
        ''' was never probed from one that was probed and found Inactive.
        ''' </summary>
        Public Function GetSiteActivity(siteUrl As String) As SiteActivity Implements DocKITWebSsoToWebAssistantCommGateway.GetSiteActivity
            Dim _siteActivity As New SiteActivity() With {
                .Status = SiteStatus.None,
                .Time = Date.MinValue
            }

            If (String.IsNullOrWhiteSpace(siteUrl)) Then
                Return _siteActivity
            End If

            Try
                ' Applies the same lower-casing as the probes; without it, mixed-case URLs would
                ' miss their stored entries.
                Dim _key As String = siteUrl.ToLower()
                If (_siteActivities.ContainsKey(_key)) Then
                    ' Returns the stored object itself, not a copy built for this call.
                    _siteActivity = _siteActivities(_key)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceText.Text073, ResourceText.Text081, siteUrl, ex.Message)
            End Try

            Return _siteActivity
        End Function

        Public Function GetAllSiteActivities() As Dictionary(Of String, SiteActivity) Implements DocKITWebSsoToWebAssistantCommGateway.GetAllSiteActivities
            ' Returns the tracking dictionary itself rather than building a new one.
            Return _siteActivities
        End Function

        Public Function DeleteSiteActivity(siteUrl As String) As Boolean Implements DocKITWebSsoToWebAssistantCommGateway.DeleteSiteActivity
            Dim _deleteStatus As Boolean = False
            If (String.IsNullOrWhiteSpace(siteUrl)) Then
                Return _deleteStatus
            End If

            Try
                Dim _key As String = siteUrl.ToLower()
                ' Remove returns False when the key is absent, so deleting an untracked URL
                ' reports False without logging anything.
                _deleteStatus = _siteActivities.Remove(_key)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceText.Text073, ResourceText.Text081, siteUrl, ex.Message)
            End Try

            Return _deleteStatus
        End Function

        Public Function DeleteAllSiteActivities() As Boolean Implements DocKITWebSsoToWebAssistantCommGateway.DeleteAllSiteActivities
            ' Starts at True, so clearing an already empty dictionary still reports success.
            Dim _deleteStatus As Boolean = True
            Try
                If (_siteActivities IsNot Nothing) Then
                    _siteActivities.Clear()
                End If
            Catch ex As Exception
                _deleteStatus = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceText.Text073, ResourceText.Text080, ex.Message)
            End Try

            Return _deleteStatus
        End Function

#End Region
    End Class
End Namespace
