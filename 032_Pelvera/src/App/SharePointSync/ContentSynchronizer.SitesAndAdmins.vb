' Manages SharePoint sites and users through the client object model: it finds child webs by
' title, reads the current user's personal URL and identity, checks and changes site collection
' admin rights, reads the root web and usage data, recreates a site, and creates a site
' collection. Most methods get a ClientContext for a URL from the shared _contextProvider.
' GetSiteUrl and GetSiteUsage instead use the SharePointWeb's own SiteConnection. Each method
' queues Load calls and reads properties only after ExecuteQuery. Most methods log failures and
' return False, Nothing or an empty string. FindSubWeb logs and rethrows, and CreateSite lets
' exceptions reach its caller.
Imports System.Net
Imports Microsoft.SharePoint.Client
Imports Microsoft.SharePoint.Client.UserProfiles
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports SiteManagement

Namespace App.SharePointSync
Partial Public Class ContentSynchronizer

    Friend Function FindSubWeb(ByVal site As SharePointWeb, ByVal webTitle As String) As SharePointWeb
        Dim ctx As ClientContext = Me._contextProvider.GetClientContext(site.SiteUrl)
        Dim objWeb As Web = Nothing

        Try
            objWeb = ctx.Web()
            ctx.Load(objWeb)
            ' The Webs collection must be loaded in the same batch as the web before the loop
            ' enumerates it, because client collections can only be read after they are loaded.
            ctx.Load(objWeb.Webs)
            ctx.Load(objWeb, Function(s) s.HasUniqueRoleAssignments)
            ctx.ExecuteQuery()
            For Each childWeb As Web In objWeb.Webs()
                If String.Equals(childWeb.Title, webTitle, StringComparison.InvariantCultureIgnoreCase) Then

                    Dim tid = site.SiteUrl
                    ' The authority comes from the unescaped parent URL. ServerRelativeUrl already
                    ' starts with "/", so appending it to the authority gives an absolute URL.
                    tid = SharePointConnection.SafeUnescapeUrl(site.SiteUrl)
                    Dim uri = New Uri(tid)
                    Dim tAuthority As String = uri.GetLeftPart(UriPartial.Authority)
                    Dim tweb As SharePointWeb = New SharePointWeb(childWeb, Me._contextProvider, String.Concat(tAuthority, childWeb.ServerRelativeUrl))
                    Return tweb

                End If
            Next

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ekd(), ex.Message)
            ' Unlike the other methods here, this one rethrows after logging, so callers see the
            ' failure.
            Throw ex
        Finally
            If Not objWeb Is Nothing Then
                objWeb = Nothing
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Works in two stages, each with its own handler: load the current user, then read that user's
    ''' profile PersonalUrl through PeopleManager. If either stage fails, the result stays the empty
    ''' string. The first ExecuteQuery sits outside any Try, so errors there reach the caller.
    ''' </summary>
    Friend Function GetPersonalUrl(ByVal site As SharePointWeb) As String
        Dim personal As String = String.Empty

        Dim manager As PeopleManager = Nothing
        Dim props As PersonProperties = Nothing
        Dim usr As User = Nothing
        Dim web As Web = Nothing
        web = site.ClientContext.Web
        site.ClientContext.Load(web)
        site.ClientContext.Load(web, Function(s) s.HasUniqueRoleAssignments)
        site.ClientContext.ExecuteQuery()
        If (Not web Is Nothing) Then
            Try
                usr = web.CurrentUser
                site.ClientContext.Load(usr)
                site.ClientContext.ExecuteQuery()
            Catch ex2 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ekb(), ex2.Message)
            End Try
        End If
        If (Not usr Is Nothing) Then
            Try
                manager = New PeopleManager(site.ClientContext)
                props = manager.GetPropertiesFor(usr.LoginName)
                ' Only PersonalUrl is requested, so the profile round trip carries just that one
                ' property.
                site.ClientContext.Load(props, Function(s) s.PersonalUrl)
                site.ClientContext.ExecuteQuery()
                personal = props.PersonalUrl
            Catch ex3 As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ekb(), ResourceStrings.LogMessages.ekc(), ex3.Message)
            End Try
        End If
        Return personal
    End Function

    ''' <summary>
    ''' Makes the user as a site collection administrator
    ''' </summary>
    Friend Function MakeSiteAdmin(ByVal siteUrl As String, ByVal siteCollectionUrl As String, ByVal isAdmin As Boolean) As Boolean
        ' The login name depends on the provider type. When ArbiPZ is Federated, the current
        ' user's email is used, falling back to LoginName when the email is empty or Nothing.
        ' Otherwise the user name comes from the NetworkCredential. If Credentials is not a
        ' NetworkCredential, CType throws, and the error is logged and returns False.
        Dim IsSet = False
        Try
            Dim loginName = String.Empty
            Dim ctx As ClientContext = Me._contextProvider.GetClientContext(siteUrl)
            If Me._contextProvider.ArbiPZ = StsProvider.Federated Then
                loginName = Me.GetCurrentUserId(siteUrl, UserIDQueryType.Email)
                If String.IsNullOrEmpty(loginName) Then
                    loginName = Me.GetCurrentUserId(siteUrl, UserIDQueryType.LoginName)
                End If
            Else
                Dim credentials As NetworkCredential = CType(Me._contextProvider.Credentials, NetworkCredential)
                loginName = credentials.UserName
            End If

            ' The Tenant is built on the context opened for siteUrl, while siteCollectionUrl names
            ' the collection whose admin list changes.
            Dim tenant As Microsoft.Online.SharePoint.TenantAdministration.Tenant = New Microsoft.Online.SharePoint.TenantAdministration.Tenant(ctx)
            ' Passing True for isAdmin grants admin rights and False removes them. The change
            ' takes effect only when ExecuteQuery runs next.
            tenant.SetSiteAdmin(siteCollectionUrl, loginName, isAdmin)
            ctx.ExecuteQuery()
            IsSet = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.eka(), ex.Message)
            IsSet = False
        End Try
        Return IsSet
    End Function

    ''' <summary>
    ''' Gets the User ID based on the specified UserIDQueryType
    ''' </summary>
    Friend Function GetCurrentUserId(ByVal siteUrl As String, ByVal queryType As UserIDQueryType) As String
        ' Loads the web and its current user in one round trip, then maps the query type to a user
        ' property. Automatic and LoginName both return LoginName, and ID returns the integer Id
        ' converted to a string. Any other value gives "". If an exception is logged, the function
        ' ends without a Return and yields Nothing, which the IsNullOrEmpty check in MakeSiteAdmin
        ' treats like an empty result.
        Try
            Dim ctx As ClientContext = Me._contextProvider.GetClientContext(siteUrl)
            Dim web As Web = Nothing
            Try
                web = ctx.Web()
                ctx.Load(web)
                ctx.Load(web.CurrentUser)
                ctx.ExecuteQuery()
                Dim user As User = web.CurrentUser()
                Select Case queryType
                    Case UserIDQueryType.Automatic
                        Return user.LoginName
                    Case UserIDQueryType.DisplayName
                        Return user.Title
                    Case UserIDQueryType.Email
                        Return user.Email
                    Case UserIDQueryType.ID
                        Return user.Id
                    Case UserIDQueryType.LoginName
                        Return user.LoginName
                    Case Else
                        Return ""
                End Select
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ejy(), ex.Message)
            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ejz(), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' With no login name, the current user is checked. Otherwise EnsureUser resolves the login and
    ''' adds that user to the web if it is not already there. Any failure gives False, so False can
    ''' mean either "not an admin" or "lookup failed".
    ''' </summary>
    Friend Function IsSiteAdmin(ByVal siteUrl As String, Optional ByVal loginName As String = "") As Boolean
        Dim isAdmin = False
        Try
            Using ctx = Me._contextProvider.GetClientContext(siteUrl)
                Dim user As User = Nothing
                If String.IsNullOrEmpty(loginName) Then
                    user = ctx.Web.CurrentUser
                Else
                    user = ctx.Web.EnsureUser(loginName)
                End If
                ctx.Load(user)
                ctx.ExecuteQuery()
                If user.IsSiteAdmin Then
                    isAdmin = True
                Else
                    isAdmin = False
                End If
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ejx(), ex.Message)
            isAdmin = False
        End Try
        Return isAdmin
    End Function


    ''' <summary>
    ''' Returns the root web of the site collection that contains siteUrl, wrapped with Site.Url as
    ''' its URL. Site is loaded in the same batch so its Url can be read after the single
    ''' ExecuteQuery. Errors are logged and give Nothing.
    ''' </summary>
    Friend Function GetRootWebSite(ByVal siteUrl As String) As Object
        Dim newValue As SharePointWeb
        Try
            Using ctx = Me._contextProvider.GetClientContext(siteUrl)
                Dim web As Web = ctx.Site.RootWeb
                ctx.Load(web)
                ctx.Load(web, Function(s) s.HasUniqueRoleAssignments)
                ctx.Load(ctx.Site)
                ctx.ExecuteQuery()
                Dim url = ctx.Site.Url
                newValue = New SharePointWeb(web, Me._contextProvider, url)
                Return newValue
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ejw(), ex.Message)
        End Try
        Return Nothing
    End Function

    Friend Function GetSiteUrl(ByVal site As SharePointWeb) As Object
        Dim result As Object = Nothing
        Try
            ' Like GetSiteUsage, this opens its context through the SharePointWeb's own
            ' SiteConnection rather than _contextProvider.
            Using ctx = site.SiteConnection.GetClientContext(site.SiteUrl)
                ctx.Load(ctx.Site, Function(o) o.Url)
                ctx.ExecuteQuery()
                Return Nothing
            End Using
        Catch ex As Exception
        End Try
        Return result
    End Function

    Friend Function GetSiteUsage(ByVal site As SharePointWeb) As UsageInfo
        Dim siteInfo As UsageInfo
        Dim usage As Site
        Try
            Using ctx = site.SiteConnection.GetClientContext(site.SiteUrl)
                ' usage refers to the same client object that the following Load fills, so after
                ' ExecuteQuery usage.Usage holds the loaded value.
                usage = ctx.Site
                ctx.Load(ctx.Site, Function(o) o.Usage)
                ctx.ExecuteQuery()
                siteInfo = usage.Usage
                Return siteInfo
            End Using
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.eju(), ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' DeleteWebTree must succeed first, or nothing else runs and the method returns False. After
    ''' tm runs, success depends only on errorMessage still being empty. The log entry is written
    ''' whether or not errorMessage was filled.
    ''' </summary>
    Friend Function ExecuteSiteAction(ByVal site As SharePointWeb, ByVal templateName As String, ByVal description As String) As Boolean
        Try
            If Me.DeleteWebTree(site) Then
                Dim errorMessage As String = ""
                Me.tm(site.RootWeb, site._serverPath, site.SiteName, site.SiteUrl, templateName, site.MaxItemCount, site.IsVisible, description, errorMessage)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ejq(), ResourceStrings.LogMessages.ejr(), errorMessage)
                If String.IsNullOrEmpty(errorMessage) Then
                    Return True
                End If
                Return False
            End If
            ' This path is reached only when DeleteWebTree returns False, and it is logged
            ' separately.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ejq(), ResourceStrings.LogMessages.ejs())
            Return False
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogMessages.ead(), ResourceStrings.LogMessages.ejq(), ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Requests a new site collection with fixed quotas of 100 for storage and 50 for user code,
    ''' then blocks the calling thread until the operation reports completion. It polls every 30
    ''' seconds: for example, an operation that finishes after 70 seconds takes three sleeps, or
    ''' about 90 seconds in total. There is no Catch, so errors reach the caller.
    ''' </summary>
    Friend Function CreateSite(ByVal adminUrl As String, ByVal title As String, ByVal owner As String, ByVal siteUrl As String, ByVal template As String, ByVal timeZoneId As Integer, ByRef errorMessage As String) As String

        Using ctx As ClientContext = Me._contextProvider.GetClientContext(adminUrl)
            Dim tenant As Microsoft.Online.SharePoint.TenantAdministration.Tenant = New Microsoft.Online.SharePoint.TenantAdministration.Tenant(ctx)
            Dim siteCreateInfo As Microsoft.Online.SharePoint.TenantAdministration.SiteCreationProperties = New Microsoft.Online.SharePoint.TenantAdministration.SiteCreationProperties()
            siteCreateInfo.Url = siteUrl
            siteCreateInfo.Title = title
            siteCreateInfo.Owner = owner
            siteCreateInfo.Template = template
            siteCreateInfo.StorageMaximumLevel = 100
            siteCreateInfo.UserCodeMaximumLevel = 50
            siteCreateInfo.TimeZoneId = timeZoneId
            Dim sdo As Microsoft.Online.SharePoint.TenantAdministration.SpoOperation = tenant.CreateSite(siteCreateInfo)
            ctx.Load(tenant)
            ' Only IsComplete is loaded on the operation, and each RefreshLoad re-requests those
            ' same properties for the next ExecuteQuery.
            ctx.Load(sdo, Function(s) s.IsComplete)
            ctx.ExecuteQuery()
            While Not sdo.IsComplete
                System.Threading.Thread.Sleep(30000)
                sdo.RefreshLoad()
                ctx.ExecuteQuery()
            End While

            Return True
        End Using
    End Function

End Class
End Namespace
