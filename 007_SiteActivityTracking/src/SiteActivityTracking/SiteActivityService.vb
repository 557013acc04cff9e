' Tracks, in memory, whether remote sites passed an authentication or login-URL check, keyed by
' the lower-cased site URL. IsActive and IsAlive each build a SiteAuthClient from the current
' Windows network credentials and a key from AesKeyProvider. Each then writes a Live or Dead
' ActivityRecord stamped with UTC time. The query and delete methods read or prune the same
' dictionary, which every caller shares because the service runs as a single instance. Exceptions
' caught inside a method's Try block are logged and turned into a False or default result.
Imports System.ServiceModel
Imports Pelvera.DocKIT.UIManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

Namespace SiteActivityTracking

    ''' <summary>
    ''' InstanceContextMode.Single makes WCF route every call to one object, which is why
    ''' siteActivities keeps its entries between calls.
    ''' </summary>
    <ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)> _
    Public Class SiteActivityService
        Inherits SiteActivityBase

        Private siteActivities As Dictionary(Of String, ActivityRecord)

        Public Sub New()
            siteActivities = New Dictionary(Of String, ActivityRecord)
        End Sub

        Public Function IsMounted() As Boolean
            Return True
        End Function

        Public Function IsActive(ByVal siteUrl As String) As Boolean
            Dim siteActive As Boolean = False

            ' A null or blank URL skips the remote call and falls through to the Dead record
            ' below.
            If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
                Dim result As AuthenticationResult = Nothing

                Try
                    ' The casts pick SPAuthenticationMode and StsProvider members by numeric
                    ' value, and a new client and key are built on every check.
                    Dim client As New SiteAuthClient(System.Net.CredentialCache.DefaultNetworkCredentials, AesKeyProvider.BuildEncryptedKey(), CType(3, SPAuthenticationMode), CType(1, StsProvider), Nothing)

                    Dim dummy As String = ""
                    ' Any non-Nothing result counts as success, and the site id written to the log
                    ' comes from it.
                    result = client.DoAuth(siteUrl, dummy, Nothing)

                    If (result IsNot Nothing) Then
                        siteActive = True
                        siteActivities(siteUrl.ToLower()) = New ActivityRecord With {.Status = SiteStatus.Live, .LastPulse = DateTime.UtcNow, .SiteUrl = siteUrl}
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.GetTextAt908(), StringResources.GetTextAt390(), result.GetSiteId(), StringResources.GetTextAt196())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.GetTextAt908(), StringResources.GetTextAt390(), StringResources.GetTextAt842(), siteUrl, ex.Message)
                Finally
                    ' Dispose runs whether logging succeeded or threw, so the result never
                    ' outlives this call.
                    If (result IsNot Nothing) Then
                        result.Dispose()
                        result = Nothing
                    End If
                End Try
            End If

            ' Reached on blank input, a Nothing result or a caught exception; unlike the Live
            ' record, the Dead record carries no SiteUrl.
            If (Not siteActive) Then
                siteActivities(If(siteUrl, String.Empty).ToLower()) = New ActivityRecord With {.Status = SiteStatus.Dead, .LastPulse = DateTime.UtcNow}
            End If

            Return siteActive
        End Function

        Public Function IsAlive(ByVal siteUrl As String, ByVal loginUrl As String) As Boolean
            Dim siteActive As Boolean = False

            If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
                Try
                    Dim client As New SiteAuthClient(System.Net.CredentialCache.DefaultNetworkCredentials, AesKeyProvider.BuildEncryptedKey(), CType(3, SPAuthenticationMode), CType(1, StsProvider), Nothing)

                    ' Success here depends on IsValidLoginUrl rather than a full authentication,
                    ' and the stored SiteUrl is the login URL, not the site URL.
                    If (client.IsValidLoginUrl(siteUrl, loginUrl)) Then
                        siteActive = True
                        siteActivities(siteUrl.ToLower()) = New ActivityRecord With {.Status = SiteStatus.Live, .LastPulse = DateTime.UtcNow, .SiteUrl = loginUrl}
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.GetTextAt908(), StringResources.GetTextAt376(), siteUrl, StringResources.GetTextAt122())
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.GetTextAt908(), StringResources.GetTextAt376(), StringResources.GetTextAt842(), siteUrl, ex.Message)
                End Try
            End If

            ' Dead records here also keep the login URL, so the failing login address stays
            ' visible.
            If (Not siteActive) Then
                siteActivities(If(siteUrl, String.Empty).ToLower()) = New ActivityRecord With {.Status = SiteStatus.Dead, .LastPulse = DateTime.UtcNow, .SiteUrl = loginUrl}
            End If

            Return siteActive
        End Function

        Public Function Close() As Boolean
            Dim processed As Boolean = True

            Try
                ' True only means Application.Exit returned without throwing.
                System.Windows.Forms.Application.Exit()
            Catch ex As Exception
                processed = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.GetTextAt908(), StringResources.GetTextAt1264(), StringResources.GetTextAt842(), ex.Message)
            End Try

            Return processed
        End Function

        Public Function Greetings() As String
            Return StringResources.GetTextAt1050()
        End Function

        Public Function GetSiteActivity(ByVal siteUrl As String) As ActivityRecord
            ' Returned unchanged for blank or unknown URLs, so "never checked" (NoResponse,
            ' MinValue) stays distinct from a recorded Dead result.
            Dim status As ActivityRecord = New ActivityRecord With {.Status = SiteStatus.NoResponse, .LastPulse = DateTime.MinValue}

            If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
                Try
                    Dim siteUrlKey As String = siteUrl.ToLower()

                    If (siteActivities.ContainsKey(siteUrlKey)) Then
                        status = siteActivities(siteUrlKey)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.GetTextAt908(), StringResources.GetTextAt472(), siteUrl, ex.Message)
                End Try
            End If

            Return status
        End Function

        ''' <summary>
        ''' Returns the dictionary object itself, so anything the caller changes alters the
        ''' service's state directly.
        ''' </summary>
        Public Function GetAllSiteActivities() As Dictionary(Of String, ActivityRecord)
            Return siteActivities
        End Function

        Public Function DeleteSiteActivity(ByVal siteUrl As String) As Boolean
            Dim deleted As Boolean = False

            If (Not String.IsNullOrWhiteSpace(siteUrl)) Then
                Try
                    Dim siteUrlKey As String = siteUrl.ToLower()
                    ' Remove returns False when no entry exists, so deleting an unknown URL
                    ' reports False.
                    deleted = siteActivities.Remove(siteUrlKey)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.GetTextAt908(), StringResources.GetTextAt472(), siteUrl, ex.Message)
                End Try
            End If

            Return deleted
        End Function

        Public Function DeleteAllSiteActivities() As Boolean
            Dim processed As Boolean = True

            Try
                If (siteActivities IsNot Nothing) Then
                    siteActivities.Clear()
                End If
            Catch ex As Exception
                processed = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.GetTextAt908(), StringResources.GetTextAt76(), ex.Message)
            End Try

            Return processed
        End Function

        Private Class AesKeyProvider

            ''' <summary>
            ''' Builds the key string handed to every SiteAuthClient from resource texts,
            ''' EncryptionParameter and the argument 256; nothing caches it, so each check
            ''' recomputes it.
            ''' </summary>
            Friend Shared Function BuildEncryptedKey() As String
                Return Pelvera.Windows.Application.Text.Cryptographer.AesEncrypt(StringResources.GetTextAt582(), StringResources.GetTextAt502(), StringResources.GetTextAt300(), EncryptionParameter, StringResources.GetTextAt1232(), 256)
            End Function

        End Class

    End Class

End Namespace
