' Answers questions about a SharePoint URL by calling SharePoint web service proxies: which web
' contains a page, which site collection contains a web, a web's path within its site, and whether
' the site is a portal. Each call follows one pattern: create a proxy, point it at the management
' endpoint derived from the URL, copy the manager's credentials and let the manager associate its
' configuration, make the request, and dispose the proxy in Finally. Failures surface as
' RemotingException. InPortalSite chains GetTopSiteUrl, a template check and an area check, each
' depending on the previous result.
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting.AreaManagement
Imports Pelvera.SharePoint.Remoting.SiteDataManagement
Imports Pelvera.SharePoint.Remoting.SiteManagement
Imports Pelvera.SharePoint.Remoting.WebManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting
Public Class SPSite

    ''' <summary>
    ''' Asks the Webs service for the URL of the web that contains the page. Any failure, including
    ''' proxy setup, is wrapped with the original exception kept as the inner exception.
    ''' </summary>
    Public Shared Function GetWebUrl(ByVal pageUrl As String, ByVal manager As HttpRequestManager) As String
        Dim service As Webs = Nothing
        Try
            service = New Webs()
            service.Url = HttpRequestManager.GetManagementUrl(pageUrl, HttpRequestManager.SPWebServiceManagementName.Web)
            service.Credentials = manager.Credentials
            manager.AssociateCredentialConfiguration(service, pageUrl)
            Return service.WebUrlFromPageUrl(pageUrl)
        Catch ex As Exception
            Throw (New RemotingException("GetWebUrl failed", ex))
        Finally
            If service IsNot Nothing Then
                service.Dispose()
                service = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Get the top site url based on the webUrl
    ''' </summary>
    ''' <param name="webUrl">Sharepoint web url</param>
    ''' <returns>Top site url based on the web url</returns>
    Public Shared Function GetTopSiteUrl(ByVal webUrl As String, ByVal manager As HttpRequestManager) As String

        Dim siteDataService As SiteData = Nothing
        Dim parentUrl As String = String.Empty
        Try

            siteDataService = New SiteData()
            siteDataService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.SiteData)
            siteDataService.Credentials = manager.Credentials
            manager.AssociateCredentialConfiguration(siteDataService, webUrl)
            ' Logs the requested URL before the remote call, so the log shows the input even when
            ' the call fails.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPSite", "GetTopSiteUrl1", webUrl)
            Dim web As String = String.Empty
            ' The site collection URL arrives through the second output argument. The web URL
            ' output is not used here.
            siteDataService.GetSiteAndWeb(webUrl, parentUrl, web)

        Catch ex As Exception
            parentUrl = webUrl
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPSite", "GetTopSiteUrl", ex.Message)
            ' Only the message is carried over, so callers do not get the original exception as an
            ' inner exception, unlike GetWebUrl.
            Throw New RemotingException(ex.Message)
        Finally
            If siteDataService IsNot Nothing Then
                siteDataService.Dispose()
                siteDataService = Nothing
            End If
        End Try
        Return parentUrl
    End Function


    Public Shared Function GetSiteRelativeUrl(ByVal webUrl As String, ByVal manager As HttpRequestManager) As String
        Dim siteDataService As SiteData = Nothing
        Dim siteUrl As String = String.Empty
        Dim relativeUrl As String = String.Empty

        Try
            siteDataService = New SiteData()
            siteDataService.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.SPWebServiceManagementName.SiteData)
            siteDataService.Credentials = manager.Credentials
            manager.AssociateCredentialConfiguration(siteDataService, webUrl)
            Dim webLink As String = String.Empty
            ' Both the site URL and the web URL come from one call; the relative path is derived
            ' from them below.
            siteDataService.GetSiteAndWeb(webUrl, siteUrl, webLink)

            If webLink.Length >= siteUrl.Length AndAlso webLink.StartsWith(siteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                relativeUrl = webLink.Remove(0, siteUrl.Length)
                If relativeUrl = String.Empty Then Return "/"
                Return relativeUrl
            End If
        Catch ex As Exception
            Throw New RemotingException(ex.Message)
        Finally
            If Not (siteDataService Is Nothing) Then
                siteDataService.Dispose()
                siteDataService = Nothing
            End If
        End Try
        ' Reached only when the web URL does not begin with the site URL. The full site URL is
        ' then returned instead of a relative path.
        Return siteUrl
    End Function


    ''' <summary>
    ''' Returns True only when the top site offers a template whose name starts with "SPS" and its
    ''' home area data can also be read.
    ''' </summary>
    Public Shared Function InPortalSite(ByVal webUrl As String, ByVal manager As HttpRequestManager) As Boolean
        Dim portalSite As Boolean = False
        Dim siteService As Sites = Nothing
        Dim templates As Template() = Nothing
        Dim templateFound As Boolean = False
        Dim topWebUrl As String = Nothing

        Try
            ' A failure here is logged and rethrown, so the template lookup does not run.
            topWebUrl = GetTopSiteUrl(webUrl, manager)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPSite", "InPortalSite-exception", ex.Message, topWebUrl, webUrl)
            Throw (New RemotingException("IsPortalServer failed", ex))
        End Try

        Try
            siteService = New Sites()
            siteService.Url = HttpRequestManager.GetManagementUrl(topWebUrl, HttpRequestManager.SPWebServiceManagementName.Site)
            siteService.Credentials = manager.Credentials
            manager.AssociateCredentialConfiguration(siteService, topWebUrl)
            ' Templates are requested for locale 1033 on the top site, not on the original web.
            siteService.GetSiteTemplates(Convert.ToUInt32(1033), templates)
            If templates IsNot Nothing Then

                For Each template As Template In templates
                    ' The first matching name is enough, so the loop stops there.
                    If template.Name.StartsWith("SPS") Then
                        templateFound = True
                        Exit For
                    End If
                Next

            Else
                ' A null template array is only logged, so templateFound stays False and the
                ' method returns False without throwing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPSite", "InPortalSite", "Template is null")
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPSite", "InPortalSite", ex.Message)
            Throw (New RemotingException("IsPortalServer failed", ex))
        Finally
            If siteService IsNot Nothing Then
                siteService.Dispose()
                siteService = Nothing
            End If
        End Try

        If templateFound Then
            Dim areaService As AreaService = Nothing
            Try
                areaService = New AreaService()
                areaService.Url = HttpRequestManager.GetManagementUrl(topWebUrl, HttpRequestManager.SPWebServiceManagementName.Area)
                areaService.Credentials = manager.Credentials
                manager.AssociateCredentialConfiguration(areaService, topWebUrl)
                ' The area data is fetched but not used. Only the success of both calls sets True.
                Dim homeId As Guid = areaService.GetHomeAreaID()
                Dim area As AreaData = areaService.GetAreaData(homeId)
                portalSite = True
            Catch ex As Exception
                ' Unlike the earlier stages, an area failure is swallowed and just yields False.
                portalSite = False
            Finally
                If areaService IsNot Nothing Then
                    areaService.Dispose()
                    areaService = Nothing
                End If
            End Try

        End If
        Return portalSite
    End Function

End Class

End Namespace
