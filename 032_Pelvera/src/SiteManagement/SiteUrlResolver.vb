' Resolves SharePoint URLs through the SOAP web service proxies and probes whether a site answers
' the area service. Every method follows one sequence: create a proxy, point it at the endpoint
' from SharePointConnection.BuildServiceUrl, copy the connection's credentials, apply SOAP
' authentication, make the call, and dispose the proxy in Finally whatever the outcome. IsAreaSite
' chains onto GetSiteUrl to find the site root before it queries templates and then the area
' service. Failures surface as SharePointException, except in the area probe, where any failure
' yields False.
Imports System.Web.Services.Protocols

Imports Pelvera.SharePoint.Remoting

Imports Pelvera.Windows.Application.Logging

Imports Microsoft.SharePoint.Client

Imports App.SharePointSync

Imports SharePointDefinition

Namespace SiteManagement
Public Class SiteUrlResolver
    ''' <summary>
    ''' Asks the Webs service which web contains the page. On failure the SharePointException keeps
    ''' the original exception as its inner exception.
    ''' </summary>
    Public Shared Function ResolveWebUrl(ByVal sPageUrl As String, ByVal objConnection As SharePointConnection) As String
        Dim objWebs As WebManagement.Webs = Nothing
        Try
            objWebs = New WebManagement.Webs()
            objWebs.Url = SharePointConnection.BuildServiceUrl(sPageUrl, SharePointConnection.ManagementType.Web)
            objWebs.Credentials = objConnection.Credentials
            objConnection.ApplySoapAuthentication(objWebs, sPageUrl)
            Return objWebs.WebUrlFromPageUrl(sPageUrl)
        Catch ex As Exception
            Throw New SharePointException(ResourceStrings.guq(), ex)
        Finally
            If (objWebs IsNot Nothing) Then
                objWebs.Dispose()
                objWebs = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns the first output of GetSiteAndWeb for the given URL and logs that URL before the
    ''' call. On failure it logs the message and throws a SharePointException that carries only the
    ''' message text, not the original exception.
    ''' </summary>
    Public Shared Function GetSiteUrl(ByVal sSiteUrl As String, ByVal objConnection As SharePointConnection) As String
        Dim objSiteData As SiteDataManagement.SiteData = Nothing
        Dim sWebUrl As String = String.Empty
        Try
            objSiteData = New SiteDataManagement.SiteData()
            objSiteData.Url = SharePointConnection.BuildServiceUrl(sSiteUrl, SharePointConnection.ManagementType.SiteData)
            objSiteData.Credentials = objConnection.Credentials
            objConnection.ApplySoapAuthentication(objSiteData, sSiteUrl)
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.jws(), ResourceStrings.guo(), sSiteUrl)
            Dim sZone As String = String.Empty
            objSiteData.GetSiteAndWeb(sSiteUrl, sWebUrl, sZone)
        Catch ex As Exception
            sWebUrl = sSiteUrl
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.jws(), ResourceStrings.gup(), ex.Message)
            Throw New SharePointException(ex.Message)
        Finally
            If (objSiteData IsNot Nothing) Then
                objSiteData.Dispose()
                objSiteData = Nothing
            End If
        End Try
        Return sWebUrl
    End Function

    Public Shared Function GetWebRelativePath(ByVal sSiteUrl As String, ByVal objConnection As SharePointConnection) As String
        Dim objSiteData As SiteDataManagement.SiteData = Nothing
        Dim sWebURL As String = String.Empty
        Dim sRelativeWebURL As String = String.Empty
        Try
            objSiteData = New SiteDataManagement.SiteData()
            objSiteData.Url = SharePointConnection.BuildServiceUrl(sSiteUrl, SharePointConnection.ManagementType.SiteData)
            objSiteData.Credentials = objConnection.Credentials
            objConnection.ApplySoapAuthentication(objSiteData, sSiteUrl)
            Dim _strZone As String = String.Empty
            objSiteData.GetSiteAndWeb(sSiteUrl, sWebURL, _strZone)
            If _strZone.Length >= sWebURL.Length AndAlso _strZone.StartsWith(sWebURL, StringComparison.InvariantCultureIgnoreCase) Then
                sRelativeWebURL = _strZone.Remove(0, sWebURL.Length)
                If sRelativeWebURL = String.Empty Then
                    Return ResourceStrings.Ψ()
                Else
                    Return sRelativeWebURL
                End If
            End If
        Catch ex As Exception
            Throw New SharePointException(ex.Message)
        Finally
            If (objSiteData IsNot Nothing) Then
                objSiteData.Dispose()
                objSiteData = Nothing
            End If
        End Try
        Return sWebURL
    End Function

    ''' <summary>
    ''' Returns True only when the site offers a template whose name starts with the resource prefix
    ''' and the area service then answers both GetHomeAreaID and GetAreaData without throwing.
    ''' </summary>
    Public Shared Function IsAreaSite(ByVal strUrl As String, ByVal objConnection As SharePointConnection) As Boolean
        Dim _IsAnalytical As Boolean = False
        Dim _objSites As Pelvera.SharePoint.Remoting.SiteManagement.Sites = Nothing
        Dim _arrTemplates As Pelvera.SharePoint.Remoting.SiteManagement.Template() = Nothing

        Dim _isExcelServices As Boolean = False

        Dim strSiteUrl As String
        Try
            ' A failed root lookup is logged and tolerated by falling back to the URL passed in,
            ' so the template query still runs.
            Try
                strSiteUrl = GetSiteUrl(strUrl, objConnection)
            Catch outerEx As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.jws(), ResourceStrings.guj(), outerEx.Message, strSiteUrl, strUrl)
                strSiteUrl = strUrl
            End Try

            _objSites = New Pelvera.SharePoint.Remoting.SiteManagement.Sites()
            _objSites.Url = SharePointConnection.BuildServiceUrl(strSiteUrl, SharePointConnection.ManagementType.Site)
            _objSites.Credentials = objConnection.Credentials
            objConnection.ApplySoapAuthentication(_objSites, strSiteUrl)
            ' GetSiteTemplates fills the array through its second argument. If the array comes
            ' back Nothing, the method logs this and returns False instead of throwing.
            _objSites.GetSiteTemplates(Convert.ToUInt32(1033), _arrTemplates)
            If _arrTemplates IsNot Nothing Then
                For Each _objTemplate As Pelvera.SharePoint.Remoting.SiteManagement.Template In _arrTemplates
                    If _objTemplate.Name.StartsWith(ResourceStrings.guk()) Then
                        _isExcelServices = True
                        Exit For
                    End If
                Next
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.jws(), ResourceStrings.gul(), ResourceStrings.gum())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.jws(), ResourceStrings.gul(), ex.Message)
            ' Errors from the template query propagate as a wrapped exception, unlike errors in
            ' the area probe below.
            Throw New SharePointException(ResourceStrings.gun(), ex)
        Finally
            If (_objSites IsNot Nothing) Then
                _objSites.Dispose()
                _objSites = Nothing
            End If
        End Try

        ' The area calls run only after a matching template is found. Any exception from them is
        ' swallowed and makes the result False.
        If _isExcelServices Then
            Dim objAreas As AreaManagement.AreaService = Nothing
            Try
                objAreas = New AreaManagement.AreaService()
                objAreas.Url = SharePointConnection.BuildServiceUrl(strSiteUrl, SharePointConnection.ManagementType.Area)
                objAreas.Credentials = objConnection.Credentials
                objConnection.ApplySoapAuthentication(objAreas, strSiteUrl)
                Dim _HomeArea As Guid = objAreas.GetHomeAreaID()
                Dim _areaData As AreaManagement.AreaData = objAreas.GetAreaData(_HomeArea)
                _IsAnalytical = True
            Catch ex As Exception
                _IsAnalytical = False
            Finally
                If (objAreas IsNot Nothing) Then
                    objAreas.Dispose()
                    objAreas = Nothing
                End If
            End Try
        End If
        Return _IsAnalytical
    End Function

End Class
End Namespace
