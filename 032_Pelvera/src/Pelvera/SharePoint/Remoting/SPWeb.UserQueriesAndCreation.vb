Option Compare Text

Imports System.ComponentModel
Imports System.Xml
Imports System.Web.Services.Protocols
Imports System.DirectoryServices
Imports System.Security
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.ServiceManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema

Namespace Pelvera.SharePoint.Remoting

	Partial Public Class SPWeb
		Implements IDisposable
		Implements IRemoteObject
		Implements ICopyable(Of SPWeb, XWebCreate, XWebUpdate)

#Region " Private Members "

		Private _lists As SPListCollection
		Private _definitions As SPDefinitionManager
		''' <summary>
		''' Shared cache for all user and group lookups below. It is filled on first use.
		''' </summary>
		Private _siteUserGroupTable As SiteUserGroup.UserGroupDataTable

#End Region

#Region " Public Methods "

		' Check specified user resolved
		Friend Function CheckUser(ByVal userName As String) As UserStatus

			' The cast runs outside the Try, so credentials that are not a NetworkCredential throw
			' to the caller instead of returning ErrorOccurred.
			Dim credential As Net.NetworkCredential = CType(RequestManager.Credentials, Net.NetworkCredential)
			Dim userAlias As String = String.Empty
			Dim serverName As String
			Dim serverDomain As String

			serverName = credential.Domain
			serverDomain = String.Empty

			Dim nw As New Utility.Network
			Try
				' Resolve domain context
				Dim ctx As New DirectoryServices.ActiveDirectory.DirectoryContext(DirectoryServices.ActiveDirectory.DirectoryContextType.Domain, serverName, credential.UserName, credential.Password)
				Using domain As System.DirectoryServices.ActiveDirectory.Domain = DirectoryServices.ActiveDirectory.Domain.GetDomain(ctx)
					' Obtain domain server name 
					Using dc As DirectoryServices.ActiveDirectory.DomainController = domain.DomainControllers(0)
						serverDomain = dc.Name
					End Using
				End Using
				' Resolve principal object
				If (String.IsNullOrEmpty(userAlias) = True) Then

					Using pc As New DirectoryServices.AccountManagement.PrincipalContext(DirectoryServices.AccountManagement.ContextType.Domain, serverDomain, credential.UserName, credential.Password)
						' Lookups run from the narrowest identity to the widest: SAM account name,
						' then common name, then e-mail address.
						Dim userPrincipal As System.DirectoryServices.AccountManagement.UserPrincipal = DirectoryServices.AccountManagement.UserPrincipal.FindByIdentity(pc, DirectoryServices.AccountManagement.IdentityType.SamAccountName, userName)
						If (userPrincipal Is Nothing = True) Then
							userPrincipal = DirectoryServices.AccountManagement.UserPrincipal.FindByIdentity(pc, DirectoryServices.AccountManagement.IdentityType.Name, userName)
						Else
							' Return status
							Return UserStatus.Valid
						End If
						' Check principal object found
						If (userPrincipal Is Nothing = True) Then

							' This is a query-by-example filter: only EmailAddress is set, so the
							' search matches on e-mail alone.
							userPrincipal = New DirectoryServices.AccountManagement.UserPrincipal(pc)
							userPrincipal.EmailAddress = userName

							Using ps As New DirectoryServices.AccountManagement.PrincipalSearcher(userPrincipal)
								Using result As DirectoryServices.AccountManagement.PrincipalSearchResult(Of DirectoryServices.AccountManagement.Principal) = ps.FindAll()

									' Exactly one match counts as valid. No match or several matches fall
									' through to Invalid.
									If (result.Count() = 1) Then
										Return UserStatus.Valid
									End If
								End Using
							End Using
						Else
							' Return status
							Return UserStatus.Valid
						End If
					End Using
				Else
					Return UserStatus.ErrorOccurred
				End If
			Catch ex As Exception

				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPSite", "ResolvePrincipal", New Object() {"Check user status", ex.Message})
				' Any directory failure, including an unreachable domain, is reported as
				' ErrorOccurred rather than Invalid.
				Return UserStatus.ErrorOccurred

			End Try

			Return UserStatus.Invalid

		End Function

		''' <summary>
		''' Resolves principal information based on given login name.
		''' </summary>
		''' <param name="principal">Specifies the login name.</param>
		''' <returns>Returns principal information.</returns>
		Public Function ResolvePrincipalLoginName(ByVal principal As String) As PeopleManagement.PrincipalInfo

			Dim proxy As PeopleManagement.People = Nothing
			Dim principalId As Integer = -1
			Dim result As PeopleManagement.PrincipalInfo = Nothing

			Try

				proxy = New PeopleManagement.People()
				proxy.Url = HttpRequestManager.GetManagementUrl(Me.Url, HttpRequestManager.SPWebServiceManagementName.People)
				proxy.Credentials = Me.RequestManager.Credentials
				Me.RequestManager.AssociateCredentialConfiguration(proxy, Me.Url)

				Dim principals() As String = {principal}
				' The third argument asks the service to add resolved principals to the site's
				' user list. The call can therefore change the site, not only read it.
				Dim resolvedPrincipals As PeopleManagement.PrincipalInfo() = proxy.ResolvePrincipals(principals, PeopleManagement.SPPrincipalType.All, True)

				If (resolvedPrincipals IsNot Nothing) Then

					For Each item As PeopleManagement.PrincipalInfo In resolvedPrincipals

						If (item.IsResolved = True) Then

							' principalId acts as a state flag: -1 means nothing resolved yet, -2
							' means ambiguous.
							If (principalId = -1) Then

								principalId = item.UserInfoID
								result = item

							Else

								' -2 marks an ambiguous match. The loop stops at the second
								' resolved principal.
								principalId = -2
								' Log error message
								ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ResolvePrincipal", "More than one principal object are resolved")
								Exit For

							End If
						Else

							If (Not item.MoreMatches Is Nothing AndAlso item.MoreMatches.Length > 1) Then

								' An unresolved entry with several candidate matches clears any
								' result found so far. Later resolved entries then take the
								' ambiguous branch.
								principalId = -2
								' Log error message
								ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ResolvePrincipal", "More than one principal object are found, but unresolved")
								result = Nothing

							End If
						End If
					Next
				Else
					result = Nothing
				End If

			Catch ex As SoapException

				principalId = -1
				' The server's own error text is in the SOAP fault detail, not in Message.
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ResolvePrincipal", If(ex.Detail IsNot Nothing, ex.Detail.InnerText, ex.Message))

			Catch ex As Exception

				principalId = -1
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "ResolvePrincipal", ex.Message)

			Finally
				' The proxy is disposed on every path, including after errors.
				If (proxy IsNot Nothing) Then
					proxy.Dispose()
					proxy = Nothing
				End If
			End Try
			Return result

		End Function

		'''-----------------------------------------------------------------------------
		''' <summary>
		'''  Query personal name or sharepoint group name based on ID
		''' </summary>
		''' <param name="userID"> user id</param>
		''' <returns>If succeed, return peronal name or sharepoint group name based on ID</returns>
		'''-----------------------------------------------------------------------------
		Public Function QueryUserName(ByVal userID As String) As String

			' set default value
			Dim queriedData As System.Data.DataRow() = Nothing
			Dim result As String = String.Empty
			Dim id As Integer = -1

			If (userID Is Nothing = False) Then

				' Only a non-empty number other than "-1" is looked up. Any other text, such as a
				' name, is returned unchanged. Nothing yields an empty string.
				If (userID <> String.Empty _
				   AndAlso userID <> "-1" _
				   AndAlso Int32.TryParse(userID, id) = True) Then

					' check if site user group table is initialized
					If (Me._siteUserGroupTable Is Nothing = True) Then
						' The table is loaded lazily on first lookup. Once set, later calls reuse
						' it without reloading.
						Me.InitializeSiteUserGroupTable()
						Me.LoadSiteUserGroupTable(False)
					End If

					Try
						If (Me._siteUserGroupTable Is Nothing = False _
						   And userID <> "-1") Then

							' select row from site user group table
							queriedData = Me._siteUserGroupTable.Select("ID=" & Text.StringFormat.Quotes(userID))

							If (queriedData Is Nothing = False _
							   AndAlso queriedData.Length > 0) Then

								' return user name
								result = queriedData(0)("LoginName").ToString()
							End If
						End If
					Catch ex As Exception
						' return empty string
						result = String.Empty

						' log exception message
						ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QueryUserName", New Object() {"User name not found", userID, ex.Message})
					Finally
						queriedData = Nothing
					End Try

				Else
					' set to user id
					result = userID
				End If

			End If

			' return user name
			Return result

		End Function

		''' <summary>
		''' Query login name with display name.
		''' </summary>
		Public Function QueryUserName(ByVal user As String, ByVal queryType As UserNameQueryType) As String

			' set default value
			Dim queriedData As System.Data.DataRow() = Nothing
			Dim result As String = String.Empty
			Dim id As Integer = -1

			' DisplayName and Email are handled here. Any other query type is treated as an ID
			' lookup.
			If (queryType = UserNameQueryType.DisplayName) Then

				If (user IsNot Nothing AndAlso user <> String.Empty) Then

					' check if site user group table is initialized
					If (Me._siteUserGroupTable Is Nothing = True) Then
						Me.InitializeSiteUserGroupTable()
						Me.LoadSiteUserGroupTable(False)
					End If

					Try
						' Names containing a colon bypass the local table and go to the
						' GetUserInfo service.
						If (user.Contains(":") = True) Then

							result = QueryUserInfo(user)

						Else
							If (Me._siteUserGroupTable Is Nothing = False) Then

								' select row from site user group table
								queriedData = Me._siteUserGroupTable.Select("Name=" & Text.StringFormat.Quotes(user))

								If (queriedData Is Nothing = False AndAlso queriedData.Length > 0) Then

									' return user name
									result = queriedData(0)("LoginName").ToString()

								Else

									queriedData = Me._siteUserGroupTable.Select("LoginName LIKE" & Text.StringFormat.Quotes("*\" & Text.SqlText.EscapeWildcardUnquoted(user)))

									If (queriedData Is Nothing = False AndAlso queriedData.Length > 0) Then
										result = queriedData(0)("LoginName").ToString()

									End If

								End If
							End If

						End If

					Catch ex As Exception
						' return empty string
						result = String.Empty

						' log exception message
						ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QueryUserName", New Object() {"User name not found", queryType, user, ex.Message})
					Finally
						queriedData = Nothing
					End Try

				Else
					' set to user id
					result = user
				End If

				' return user name
				Return result

			ElseIf (queryType = UserNameQueryType.Email) Then

				' check if site user group table is initialized
				If (Me._siteUserGroupTable Is Nothing = True) Then
					Me.InitializeSiteUserGroupTable()
					Me.LoadSiteUserGroupTable(False)
				End If

				Try
					If (Me._siteUserGroupTable Is Nothing = False) Then

						' select row from site user group table
						queriedData = Me._siteUserGroupTable.Select("Email=" & Text.StringFormat.Quotes(user))

						If (queriedData Is Nothing = False AndAlso queriedData.Length > 0) Then

							' return user name
							result = queriedData(0)("LoginName").ToString()

						End If
					End If

				Catch ex As Exception
					' log exception message
					ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QueryUserName", New Object() {"User name not found", queryType, user, ex.Message})
				End Try

				Return result

			Else

				Return Me.QueryUserName(user)

			End If

		End Function

		Public Function QueryUserDisplayName(ByVal user As String, ByVal queryType As UserNameQueryType) As String

			' set default value
			Dim queriedData As System.Data.DataRow() = Nothing
			Dim result As String = String.Empty
			Dim id As Integer = -1

			If (queryType = UserNameQueryType.DisplayName) Then

				If (user IsNot Nothing AndAlso user <> String.Empty) Then

					' check if site user group table is initialized
					If (Me._siteUserGroupTable Is Nothing = True) Then
						Me.InitializeSiteUserGroupTable()
						Me.LoadSiteUserGroupTable(False)
					End If

					Try

						If (Me._siteUserGroupTable Is Nothing = False) Then

							' select row from site user group table
							queriedData = Me._siteUserGroupTable.Select("Name=" & Text.StringFormat.Quotes(user))

							If (queriedData Is Nothing = False AndAlso queriedData.Length > 0) Then

								' return user name
								result = queriedData(0)("Name").ToString()

							Else

								' Same backslash-suffix fallback as in QueryUserName, but this
								' returns the Name column, not the login name.
								queriedData = Me._siteUserGroupTable.Select("LoginName LIKE" & Text.StringFormat.Quotes("*\" & Text.SqlText.EscapeWildcardUnquoted(user)))

								If (queriedData Is Nothing = False AndAlso queriedData.Length > 0) Then
									result = queriedData(0)("Name").ToString()

								End If
							End If
						End If

					Catch ex As Exception
						' return empty string
						result = String.Empty

						' log exception message
						ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QueryUserName", New Object() {"User name not found", queryType, user, ex.Message})
					Finally
						queriedData = Nothing
					End Try

				Else
					' set to user id
					result = user
				End If

				' return user name
				Return result

			Else

				' Non-DisplayName types fall back to the ID lookup, which returns the login name,
				' not the display name.
				Return Me.QueryUserName(user)

			End If

		End Function

		''' <summary>
		''' Returns the identifier of SharePoint user group
		''' </summary>
		''' <param name="loginName">The login name of user group</param>
		Public Function QuerySharePointGroupID(ByVal queryValue As String, ByRef loginName As String) As String

			' set default value
			Dim result As String = "-1"
			Dim queriedData As System.Data.DataRow() = Nothing

			' check if site user group table is initialized
			If (Me._siteUserGroupTable Is Nothing = True) Then
				Me.InitializeSiteUserGroupTable()
				Me.LoadSiteUserGroupTable(False)
			End If

			Try
				If (Me._siteUserGroupTable Is Nothing = False) Then

					' select row from site user group table
					queriedData = Me._siteUserGroupTable.Select("Name=" & Text.StringFormat.Quotes(queryValue) & " AND [Type]=2")

					If (queriedData Is Nothing = False AndAlso queriedData.Length > 0) Then
						' return group ID
						result = queriedData(0)(0).ToString()
						loginName = queriedData(0)(2).ToString()

					End If
				End If

			Catch ex As Exception
				' return empty string
				result = "-1"

				' log exception message
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QuerySharePointGroupID", New Object() {"Group ID not found", ex.Message})
			Finally
				queriedData = Nothing
			End Try

			' return group id
			Return result

		End Function

		Public Function QueryUserInfo(ByVal loginName As String) As String

			Dim userName As String = loginName
			Dim proxy As UserGroupManagement.UserGroup = Nothing

			Try
				proxy = New UserGroupManagement.UserGroup()
				proxy.Url = HttpRequestManager.GetManagementUrl(Me.Url, HttpRequestManager.SPWebServiceManagementName.UserGroup)
				proxy.Credentials = Me.RequestManager.Credentials
				Me.RequestManager.AssociateCredentialConfiguration(proxy, Me.Url)

				Dim userNode As XmlNode = proxy.GetUserInfo(loginName)

				If (userNode IsNot Nothing AndAlso userNode.HasChildNodes = True) Then

					Dim xUser As XmlElement = CType(userNode.Item("User"), XmlElement)
					' Returns the Name attribute of the User element. If the service fails or
					' returns no children, the input login name comes back unchanged.
					userName = xUser.Attributes("Name").Value

				End If
			Catch ex As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QueryUserInfo", ex.Message)
			End Try

			Return userName
		End Function

		''' <summary>
		''' Check whether the security group is build based on the principal context
		''' </summary>
		''' <param name="groupName">Group Name.</param>
		''' <param name="context">Principal Context.</param>
		''' <param name="loginName">Login Name.</param>
		''' <exclude/>
		Public Function QuerySecurityGroupID(ByVal groupName As String, ByVal context As System.DirectoryServices.AccountManagement.PrincipalContext, ByRef loginName As String) As String

			Dim result As String = String.Empty
			Try
				' verify if the group is build based on principal context
				Dim directoryGroup As System.DirectoryServices.AccountManagement.GroupPrincipal = New System.DirectoryServices.AccountManagement.GroupPrincipal(context)
				' Query the corresponding group.
				directoryGroup = System.DirectoryServices.AccountManagement.GroupPrincipal.FindByIdentity(context, System.DirectoryServices.AccountManagement.IdentityType.Name, groupName)

				If (directoryGroup IsNot Nothing) Then
					' The distinguished name is returned, not a numeric ID. It is empty when no
					' group has that name or the lookup fails.
					result = directoryGroup.DistinguishedName.ToString()
				End If
			Catch ex As Exception
				result = String.Empty
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QuerySecurityGroupID", ex.Message)
			End Try

			Return result
		End Function

		Public Function QueryUserEmail(ByVal id As String) As String
			' set default value
			Dim result As String = String.Empty

			Dim queriedData As System.Data.DataRow() = Nothing

			' check if site user group table is initialized
			If (Me._siteUserGroupTable Is Nothing = True) Then
				Me.InitializeSiteUserGroupTable()
				Me.LoadSiteUserGroupTable(False)
			End If

			Try
				If (Me._siteUserGroupTable Is Nothing = False) Then
					' select row from site user group table
					queriedData = Me._siteUserGroupTable.Select("ID=" & Text.StringFormat.Quotes(id))
					If (queriedData Is Nothing = False) Then
						If queriedData.Length = 1 Then
							' Column 3 is read by position as the e-mail address. On an error the
							' literal text "exception" is returned instead of an empty string, so
							' a failure differs from a missing row.
							result = queriedData(0)(3).ToString()
						ElseIf queriedData.Length > 0 Then
							result = queriedData(0)(3).ToString()
						End If
					End If
				End If

			Catch ex As Exception
				' return empty string
				result = String.Empty

				result = "exception"
			Finally
				queriedData = Nothing
			End Try

			Return result
		End Function

		''' <summary>
		''' Query onfiguration information.
		''' </summary>
		''' <exclude/>
		Public Function QueryUserInformation(ByVal id As String, ByRef loginName As String, ByRef userEmail As String)
			' set default value
			Dim queriedData As System.Data.DataRow() = Nothing

			Dim userId As String = loginName

			' check if site user group table is initialized
			If (Me._siteUserGroupTable Is Nothing = True) Then
				Me.InitializeSiteUserGroupTable()
				Me.LoadSiteUserGroupTable(False)
			End If

			Try
				If (Me._siteUserGroupTable Is Nothing = False) Then
					' select row from site user group table
					queriedData = Me._siteUserGroupTable.Select("ID=" & Text.StringFormat.Quotes(id))
					If (queriedData Is Nothing = False) Then
						If queriedData.Length = 1 Then
							' Columns 2 and 3 are read by position. If no row matches, both ByRef
							' outputs keep their incoming values.
							loginName = queriedData(0)(2).ToString()
							userEmail = queriedData(0)(3).ToString()
						ElseIf queriedData.Length > 0 Then
							loginName = queriedData(0)(2).ToString()
							userEmail = queriedData(0)(3).ToString()
						End If
					Else
						Me.QueryUserInfo(userId, loginName)
					End If
				End If
			Catch ex As Exception
				' Log exception message.
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "QueryUserInformation", ex.Message)
			Finally
				queriedData = Nothing
			End Try
		End Function

		' Create list through remoting service and add list object to current sharepoint web
		''' <exclude/>
		Public Function CreateList(ByVal listSchema As ListCreateSchema, ByRef errorMessage As String) As SPList

			' Set initial variable to default value
			Dim createdList As SPList = Nothing
			Dim listNode As XmlNode = Nothing

			Try

				errorMessage = String.Empty

				listNode = Me.RequestManager.Soap.CreateList(Me.Url, listSchema.ListName, listSchema.Description, listSchema.TemplateID)
				If (listNode Is Nothing = False) Then

					createdList = New SPList(CType(listNode, XmlElement), Me)

					' Add new list into collection
					If (createdList Is Nothing = False AndAlso Me._lists Is Nothing = False) Then

						Dim lists As SPListCollection = Nothing
						Try
							' Initalize list collection
							lists = Me.Lists()
							' Add new list object into SharePoint web
							lists.Add(createdList)
						Catch ex As Exception
							' Dropping the cache after a failed add forces a full reload, so the
							' collection never holds a partial state.
							Me._lists = Nothing
							' Log message
							ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateList", New Object() {"Add new list into collection", ex.Message})
						Finally
							lists = Nothing
						End Try
					End If
				End If
			Catch ex As RemotingException

				' Remoting errors are passed back through errorMessage without being logged. All
				' other errors are both logged and returned.
				errorMessage = ex.Message

			Catch ex As Exception

				errorMessage = ex.Message
				' log error message
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateList", New Object() {ex.Message, listSchema.ListName, listSchema.Description, listSchema.TemplateID, Me.Url})

			Finally
				listNode = Nothing
			End Try

			Return createdList

		End Function

		' Create list by using Client Object Model
		''' <exclude/>
		Public Function CreateList(ByVal sourceList As SPList, ByVal mappedListTemplate As Integer, ByVal mappedDocTemplate As String, ByVal templateFeatureId As String) As String

			Dim createdListUrl As String = String.Empty
			Try

				' CSOM list creation is attempted only for version family above 1. Otherwise an
				' empty URL is returned and nothing is created.
				If (CInt(Me.Version.Family) > 1) Then
					createdListUrl = Me.RequestManager.CSOM.CreateList(sourceList, Me, mappedListTemplate, mappedDocTemplate, templateFeatureId)
				End If

			Catch ex As Exception
				createdListUrl = String.Empty
				' log error message
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateList", New Object() {sourceList.Title, ex.Message})

			End Try

			Return createdListUrl

		End Function

		''' <exclude/>
		Public Function CreateWeb(ByVal relativeUrl As String, ByVal createSchema As XWebCreate, ByRef errorMessage As String) As SPWeb

			Dim result As SPWeb = Nothing

			Try

				If (Me.Exists = True) Then

					If (createSchema IsNot Nothing = True) Then

						' Create sharepoint web
						relativeUrl = relativeUrl.Trim(CType("/", Char))
						Dim createStatus As Boolean = Me._definitions.CreateWeb(relativeUrl, createSchema)

						If (createStatus = True) Then
							' The new web is returned only when creation reports success.
							' errorMessage is set only when an exception occurs.
							result = Me.RequestManager.Connect(Me.Url & "/" & relativeUrl, String.Empty, Nothing)
						End If
					End If

				End If

			Catch ex As RemotingException

				errorMessage = ex.Message

			Catch ex As Exception

				errorMessage = ex.Message
				' log error message
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateWeb", New Object() {relativeUrl, ex.Message})

			End Try

			Return result

		End Function

		''' <exclude/>
		Public Function UpdateWeb(ByVal updateSchema As XWebUpdate, ByRef errorMessage As String) As Boolean

			' Starts as True, so a missing web or a Nothing schema reports success without any
			' change.
			Dim result As Boolean = True

			Dim web As SPWeb = Nothing

			Try

				If (Me.Exists = True) Then

					If (updateSchema Is Nothing = False) Then
						' Update sharepoint web
						result = Me._definitions.UpdateWeb(Me.ID, updateSchema)

					End If

				End If
			Catch ex As RemotingException

				result = False
				errorMessage = ex.Message

			Catch ex As Exception

				result = False
				errorMessage = ex.Message
				' log error message
				ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateWeb", New Object() {Me.ID, ex.Message})

			End Try

			Return result

		End Function

		' Create sub site through CSOM
		''' <exclude/>
		Public Function CreateSubWeb(ByVal title As String, ByVal description As String, _
									 ByVal webTemplate As String, ByVal url As String, _
									 ByVal language As Integer, ByVal doesInheritPermission As Boolean, _
									 ByRef errorMessage As String) As String

			Dim subWebUrl As String = String.Empty
			' No Try here: exceptions from the CSOM call reach the caller. errorMessage is passed
			' through for CSOM to fill in.
			If (CInt(Me.Version.Family) > 1) Then
				subWebUrl = Me.RequestManager.CSOM.CreateWeb(Me, title, description, url, webTemplate, language, doesInheritPermission, errorMessage)
			End If

			Return subWebUrl
		End Function

#End Region

	End Class
End Namespace
