' Resolves SharePoint users to ids, account names, login names and e-mail addresses using the
' People and UserGroup SOAP services, Active Directory, and the web's property dictionaries, and
' hands item processing, URL collection and web creation or update to the connection. Most
' dictionary lookups first call PopulateObject(False), then read a ReadProperties* dictionary and
' take one key from it. Failures are logged and turned into empty strings, sentinels or the input
' itself rather than thrown. ResolveUserId records names that came back with no match in
' _memberLogins, so later calls for them skip the service. The phased ApplyUpdate adds to the
' shared counters _errorCount, _groupCount and _batchSize across this web's lists and, depending
' on the phase, its sub-webs. Option Compare Text makes the string operators here
' case-insensitive, including the phase Select Case.
Option Compare Text

#Region "Imports"

Imports System.Net
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Web.Services.Protocols
Imports System.DirectoryServices.AccountManagement
Imports System.DirectoryServices.ActiveDirectory

Imports Pelvera.Windows.Application.Utility
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.UserGroupManagement

Imports App.SharePointSync

#End Region

Namespace SiteManagement

    Partial Public Class SharePointWeb

#Region "Functions"

#Region "GetUserId"

        ''' <summary>
        ''' Get the User Id from User name
        ''' </summary>
        ''' <param name="psUserName">User Name</param>
        ''' <param name="ps_account_name">Account name of the resolved user</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function ResolveUserId(ByVal psUserName As String, Optional ByRef ps_account_name As String = "") As String

            ' Returns the resolved principal's UserInfoID as text, "-1" when nothing resolved or a
            ' call failed, "-2" when the name was ambiguous, and gc_NULL_STRING for a name already
            ' known to have no match. The ByRef account name is set from the first resolved
            ' principal.
            Dim loPeople As Pelvera.SharePoint.Remoting.PeopleManagement.People = Nothing
            Dim loPrincipals As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo()
            Dim loPricipal As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo
            Dim lsInnerText As String
            Dim liUserId As Integer
            Dim regexMatch As Regex

            ' Sentinel state for the loop below: -1 means nothing taken yet, -2 means ambiguous.
            ' For example, two resolved principals give the first id (say 15) and then -2, so "-2"
            ' is returned.
            liUserId = -1

            lsInnerText = String.Empty

            ' changes for validating username
            regexMatch = New Regex(Resources2.MessageStrings.strValidEmailExpression())

            ' A name that earlier produced "-1" is answered from the cache without a service call,
            ' but with gc_NULL_STRING rather than "-1", so callers see two different not-found
            ' values.
            If _memberLogins.Contains(psUserName) Then Return Resources2.MessageStrings.gc_NULL_STRING()

            Try

                loPeople = New Pelvera.SharePoint.Remoting.PeopleManagement.People()
                ' The service URL is the site URL plus a resource path, whereas FindPrincipal2
                ' builds it with SharePointConnection.BuildServiceUrl.
                loPeople.Url = _siteUrl + Resources2.MessageStrings.strPeopleWSPath()
                loPeople.Credentials = Connection.Credentials
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strResolvePrincipalsMethodIsGettingCalledVia(), psUserName)
                ' Credentials are assigned before ApplySoapAuthentication, and both happen before
                ' the first call on the proxy.
                Connection.ApplySoapAuthentication(loPeople, _siteUrl)

                ' Only one key is sent, so the array normally holds the matches for this single
                ' name; all principal types are allowed.
                loPrincipals = loPeople.ResolvePrincipals(New String() {psUserName}, Pelvera.SharePoint.Remoting.PeopleManagement.SPPrincipalType.All, True)

                If loPrincipals IsNot Nothing Then

                    For Each loPricipal In loPrincipals

                        If loPricipal.IsResolved Then

                            ' The first resolved principal supplies the id and account name; a
                            ' second resolved one marks the name ambiguous and ends the loop.
                            If liUserId = -1 Then

                                liUserId = loPricipal.UserInfoID
                                ' ps_account_name keeps this value even if a later entry turns the
                                ' result into -2.
                                ps_account_name = loPricipal.AccountName
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strResolvePrincipalsMethodGetCalledVia(), psUserName, liUserId)
                            Else
                                liUserId = -2
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strGeneralMessage(), Resources2.MessageStrings.AmbiguousUserResolved())
                                Exit For
                            End If

                        Else
                            ' An unresolved entry counts as ambiguous only with two or more
                            ' candidate matches; a single candidate leaves the result unchanged.
                            ' Once -2 is set, a later resolved entry takes the else branch above
                            ' and keeps -2.
                            If loPricipal.MoreMatches IsNot Nothing AndAlso loPricipal.MoreMatches.Length > 1 Then
                                liUserId = -2
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strGeneralMessage(), Resources2.MessageStrings.AmbiguousUserNotResolved())
                            End If
                        End If
                    Next

                End If

                ' Only a clean miss is cached; ambiguous results and exceptions leave
                ' _memberLogins unchanged, so those names are retried on the next call.
                If liUserId = -1 Then
                    _memberLogins.Add(psUserName)
                End If

                loPrincipals = Nothing
                ' The Finally block below still disposes the proxy after this return.
                Return liUserId.ToString

            Catch loException As SoapException
                liUserId = -1
                ' SOAP faults log the fault detail text; all other exceptions log their message.
                ' Both fall through to return "-1".
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strExceptionOccuredInFunc(), Resources2.MessageStrings.strGeneralMessage(), psUserName, loException.Detail.InnerText)

            Catch loGenException As Exception
                liUserId = -1
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strExceptionOccuredInFunc(), Resources2.MessageStrings.strGeneralMessage(), psUserName, loGenException.Message)

            Finally
                If loPeople IsNot Nothing Then
                    loPeople.Dispose()
                    loPeople = Nothing
                End If
            End Try
            ' Reached only after one of the catch blocks, so it always returns "-1".
            Return liUserId.ToString
        End Function
#End Region


        ''' <summary>
        ''' Classifies an identifier against Active Directory, trying SAM account name, then Name,
        ''' then an exact e-mail search. Valid means one of these found a single user; Invalid means
        ''' none did or the e-mail matched several; ErrorOccurred means a directory call failed.
        ''' </summary>
        Friend Function CheckUserStatus(ByVal psEmailId As String) As UserStatus

            ' Connection.Credentials must be a NetworkCredential. The cast and the Domain read sit
            ' before the Try, so another credential type or Nothing raises to the caller instead
            ' of returning ErrorOccurred.
            Dim oNetCredentials As NetworkCredential = CType(Connection.Credentials, NetworkCredential)
            Dim lsDomainName As String
            Dim lsSid As String = String.Empty
            Dim lsDcName As String
            lsDomainName = oNetCredentials.Domain
            lsDcName = String.Empty
            Dim oNetworkUtility As New Network

            ' The domain name, user and password all come from the connection's credentials.
            ' Failing to find the domain, or a domain with no controllers, throws into the catch
            ' and yields ErrorOccurred.
            Try
                ' Build a Context for the particular domain
                Dim ctxDomain As New DirectoryContext(DirectoryContextType.Domain, lsDomainName, oNetCredentials.UserName, oNetCredentials.Password)

                ' Find the Domain
                Dim d As Domain = Domain.GetDomain(ctxDomain)

                ' Get the Domain Controller
                lsDcName = d.DomainControllers.Item(0).Name

                If String.IsNullOrEmpty(lsSid) Then
                    ' The principal context binds to the first listed domain controller with the
                    ' same credentials, and the Using block disposes it on every return path
                    ' below.
                    Using ctxAD As New PrincipalContext(ContextType.Domain, lsDcName, oNetCredentials.UserName, oNetCredentials.Password)
                        Dim domainUser As UserPrincipal
                        domainUser = UserPrincipal.FindByIdentity(ctxAD, IdentityType.SamAccountName, psEmailId)
                        If domainUser Is Nothing Then
                            domainUser = UserPrincipal.FindByIdentity(ctxAD, IdentityType.Name, psEmailId)
                        Else
                            ' A SAM account name match is accepted at once without the other
                            ' lookups.
                            Return UserStatus.Valid
                        End If

                        If domainUser Is Nothing Then
                            ' A new UserPrincipal with only EmailAddress set acts as a
                            ' query-by-example filter for PrincipalSearcher.
                            domainUser = New UserPrincipal(ctxAD)
                            domainUser.EmailAddress = psEmailId
                            Using domainUser
                                Using searcher As New PrincipalSearcher(domainUser), results As PrincipalSearchResult(Of Principal) = searcher.FindAll()

                                    ' Exactly one hit is Valid. Zero hits, or two accounts sharing
                                    ' the address, give Invalid.
                                    If results.Count() = 1 Then
                                        Return UserStatus.Valid
                                    Else
                                        Return UserStatus.Invalid
                                    End If
                                End Using
                            End Using
                        Else
                            Return UserStatus.Valid
                        End If
                    End Using
                Else
                    Return UserStatus.ErrorOccurred
                End If
            Catch ex As Exception
                ' Any directory exception is logged and reported as ErrorOccurred instead of being
                ' rethrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strExceptionOccuredInFunc(), Resources2.MessageStrings.strGeneralMessage(), Resources2.MessageStrings.strResolveEmailMethodGettingCalled(), ex.Message)
                Return UserStatus.ErrorOccurred
            End Try

            Return UserStatus.Invalid
        End Function

#Region "Helper_Functions"

        ''' <summary>
        ''' Get the User from the People web service. Only the
        ''' first result is returned.
        ''' </summary>
        ''' <param name="psUserName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindPrincipal2(ByVal psUserName As String) As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo

            ' Works like ResolveUserId but returns the PrincipalInfo itself, does not consult or
            ' fill _memberLogins, and returns Nothing when the name did not resolve.
            Dim loPeople As Pelvera.SharePoint.Remoting.PeopleManagement.People = Nothing
            Dim loPrincipals As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo()
            Dim loPricipal As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo
            Dim liUserId As Integer

            liUserId = -1
            ' The function name is the return value. On an exception, whatever it holds at that
            ' point is returned, which is Nothing unless a principal was already taken.
            FindPrincipal2 = Nothing

            Try

                loPeople = New Pelvera.SharePoint.Remoting.PeopleManagement.People()
                ' Unlike ResolveUserId, the People service URL comes from
                ' SharePointConnection.BuildServiceUrl.
                loPeople.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.People)
                loPeople.Credentials = Connection.Credentials

                Connection.ApplySoapAuthentication(loPeople, SiteUrl)

                loPrincipals = loPeople.ResolvePrincipals(New String() {psUserName}, Pelvera.SharePoint.Remoting.PeopleManagement.SPPrincipalType.All, True)

                If loPrincipals IsNot Nothing Then

                    For Each loPricipal In loPrincipals

                        If loPricipal.IsResolved Then
                            If liUserId = -1 Then
                                liUserId = loPricipal.UserInfoID
                                ' The first resolved principal becomes the result.
                                FindPrincipal2 = loPricipal
                            Else
                                ' A second resolved principal stops the loop but leaves the first
                                ' one as the result; only the unresolved several-match case below
                                ' clears it.
                                liUserId = -2
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strGeneralMessage(), Resources2.MessageStrings.AmbiguousUserResolved())
                                Exit For
                            End If
                        Else
                            If loPricipal.MoreMatches IsNot Nothing AndAlso loPricipal.MoreMatches.Length > 1 Then
                                liUserId = -2
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strGeneralMessage(), Resources2.MessageStrings.AmbiguousUserNotResolved())
                                ' An unresolved entry with two or more candidates clears any
                                ' principal taken earlier, and -2 then stops any later resolved
                                ' entry from being taken.
                                FindPrincipal2 = Nothing
                            End If
                        End If

                    Next 'For Each loPricipal In loPrincipals

                Else
                    FindPrincipal2 = Nothing
                End If 'If Not loPrincipals Is Nothing Then

            Catch loException As SoapException
                liUserId = -1
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strGeneralMessage(), loException.Detail.InnerText)
            Catch loGenException As Exception
                liUserId = -1
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strGeneralMessage(), loGenException.Message)
            Finally
                If Not loPeople Is Nothing Then
                    loPeople.Dispose()
                    loPeople = Nothing
                End If
            End Try

        End Function

        ''' <summary>
        ''' Maps a numeric SharePoint user id to its UserKey value. Nothing gives an empty string,
        ''' and any non-numeric or empty input comes back unchanged. For example "42" reads
        ''' ReadPropertiesById(42), while "jdoe" returns "jdoe".
        ''' </summary>
        Public Function LookupAccountName(ByVal psUserName As String) As String

            Dim oDic As New Dictionary(Of String, String)
            Dim lsUserId As String = String.Empty
            Dim liUserId As Integer = -1

            If Not psUserName Is Nothing Then
                ' The id must pass both the empty and gc_NULL_STRING checks and parse as an Int32
                ' to be looked up; the comparisons ignore case because of Option Compare Text.
                If psUserName <> String.Empty AndAlso psUserName <> Resources2.MessageStrings.gc_NULL_STRING() AndAlso Int32.TryParse(psUserName, liUserId) Then
                    ' The properties are read even when _isCancelled is set; only the
                    ' PopulateObject refresh is skipped.
                    If _isCancelled = False Then
                        PopulateObject(False)
                    End If
                    Try
                        If psUserName <> Resources2.MessageStrings.gc_NULL_STRING() Then
                            oDic = ReadPropertiesById(Integer.Parse(psUserName))
                            ' Nothing or an empty dictionary leaves the empty result. A dictionary
                            ' without UserKey throws KeyNotFoundException, which the catch logs
                            ' and turns into an empty string.
                            If Not oDic Is Nothing AndAlso oDic.Count > 0 Then lsUserId = oDic.Item(Resources2.MessageStrings.UserKey()).ToString()
                        End If
                    Catch ex As Exception
                        lsUserId = String.Empty
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strFromTheDatabaseGettingCallWith(), Resources2.MessageStrings.strUserNameResolution(), psUserName, ex.Message)
                    End Try
                Else
                    lsUserId = psUserName
                End If
            End If
            Return lsUserId
        End Function

        ''' <summary>
        ''' Chooses the lookup by query type: display names go to the title and then the name
        ''' properties, e-mail addresses go to FindXmlEntry, and any other type falls back to the
        ''' numeric-id overload. Each branch returns the UserKey entry, or an empty string when
        ''' nothing is found or a call fails.
        ''' </summary>
        Public Function LookupAccountName(ByVal psUserName As String, ByVal pmUserAttributeType As Pelvera.SharePoint.Remoting.RequestManagement.UserNameQueryType) As String

            Dim oDic As New Dictionary(Of String, String)
            Dim lsUserId As String = String.Empty
            Dim liUserId As Integer = -1

            If pmUserAttributeType = UserNameQueryType.DisplayName Then

                ' Nothing or empty input is returned as given and never queried.
                If psUserName IsNot Nothing AndAlso psUserName <> String.Empty Then

                    If _isCancelled = False Then
                        PopulateObject(False)
                    End If
                    Try
                        ' A name containing the claim separator is resolved through the UserGroup
                        ' service instead, and GetUserGroupName returns the input itself when that
                        ' fails.
                        If psUserName.Contains(Resources2.MessageStrings.ClaimSeparator()) Then
                            lsUserId = GetUserGroupName(psUserName)
                            Return lsUserId
                        Else

                            ' Title is tried first; the name lookup runs only when the title
                            ' lookup yields Nothing or an empty dictionary.
                            oDic = ReadPropertiesByTitle(psUserName)
                            If Not oDic Is Nothing AndAlso oDic.Count > 0 Then
                                lsUserId = oDic.Item(Resources2.MessageStrings.UserKey()).ToString()
                            Else
                                oDic = ReadPropertiesByName(psUserName)
                                If Not oDic Is Nothing AndAlso oDic.Count > 0 Then lsUserId = oDic.Item(Resources2.MessageStrings.UserKey()).ToString()
                            End If
                        End If

                    Catch ex As Exception
                        lsUserId = String.Empty
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strFromTheDatabaseGettingCallWith(), Resources2.MessageStrings.strUserNameResolution(), pmUserAttributeType, psUserName, ex.Message)
                    End Try
                Else
                    lsUserId = psUserName
                End If

                Return lsUserId

            ElseIf pmUserAttributeType = UserNameQueryType.Email Then
                ' The e-mail branch has no Nothing or empty check, so such input goes straight to
                ' FindXmlEntry; any exception is logged and an empty string returned.
                If _isCancelled = False Then
                    PopulateObject(False)
                End If
                Try
                    oDic = FindXmlEntry(psUserName)
                    If Not oDic Is Nothing AndAlso oDic.Count > 0 Then
                        lsUserId = oDic.Item(Resources2.MessageStrings.UserKey()).ToString()
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strFromTheDatabaseGettingCallWith(), Resources2.MessageStrings.strUserNameResolution(), pmUserAttributeType, psUserName, ex.Message)
                End Try

                Return lsUserId
            Else
                ' For other query types psUserName is treated as a numeric id, so non-numeric text
                ' is returned unchanged.
                Return LookupAccountName(psUserName)
            End If

        End Function

        ''' <summary>
        ''' For display-name queries, returns the LoginName entry found by title, or by name when
        ''' the title lookup is empty. For every other query type it returns the UserKey value from
        ''' LookupAccountName, not a login name.
        ''' </summary>
        Public Function LookupDisplayName(ByVal psUserName As String, ByVal pmUserAttributeType As Pelvera.SharePoint.Remoting.RequestManagement.UserNameQueryType) As String

            Dim oDic As New Dictionary(Of String, String)
            Dim lsUserId As String = String.Empty
            Dim liUserId As Integer = -1
            If pmUserAttributeType = UserNameQueryType.DisplayName Then
                ' Nothing or empty input is returned as given without a lookup.
                If psUserName IsNot Nothing AndAlso psUserName <> String.Empty Then

                    If _isCancelled = False Then
                        PopulateObject(False)
                    End If
                    Try
                        oDic = ReadPropertiesByTitle(psUserName)
                        If Not oDic Is Nothing AndAlso oDic.Count > 0 Then
                            lsUserId = oDic.Item(Resources2.MessageStrings.LoginName())
                        Else
                            oDic = ReadPropertiesByName(psUserName)
                            If Not oDic Is Nothing AndAlso oDic.Count > 0 Then lsUserId = oDic.Item(Resources2.MessageStrings.LoginName()).ToString()
                        End If
                    Catch ex As Exception
                        lsUserId = String.Empty
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strFromTheDatabaseGettingCallWith(), Resources2.MessageStrings.strUserNameResolution(), pmUserAttributeType, psUserName, ex.Message)
                    End Try
                Else
                    lsUserId = psUserName
                End If
                Return lsUserId
            Else
                Return LookupAccountName(psUserName)
            End If
        End Function

        ''' <summary>
        ''' Looks the user up by name with the DomainName resource as the type. It returns the
        ''' EmailAddress entry and sets psUserName ByRef to the LoginName entry. With no match or on
        ''' error it returns gc_NULL_STRING and leaves psUserName unchanged.
        ''' </summary>
        Public Function QueryUserByName(ByVal psUser As String, ByRef psUserName As String) As String
            Dim lsUserId As String = Resources2.MessageStrings.gc_NULL_STRING()
            Dim oDic As New Dictionary(Of String, String)
            ' Unlike the lookups above, this refreshes with PopulateObject(False) regardless of
            ' _isCancelled.
            PopulateObject(False)
            Try
                oDic = ReadPropertiesByNameAndType(psUser, Resources2.MessageStrings.DomainName())
                If Not oDic Is Nothing AndAlso oDic.Count > 0 Then
                    lsUserId = oDic.Item(Resources2.MessageStrings.EmailAddress()) ' email address
                    psUserName = oDic.Item(Resources2.MessageStrings.LoginName())
                End If
            Catch ex As Exception
                lsUserId = Resources2.MessageStrings.gc_NULL_STRING()
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strUserLookupFailed(), Resources2.MessageStrings.strUserNameQuery(), ex.Message)
            End Try
            Return lsUserId
        End Function

        ''' <summary>
        ''' Asks the UserGroup service for the user's info and returns the LoginName attribute of
        ''' the named child element. If the reply has no children or any step fails, the input
        ''' string is returned unchanged.
        ''' </summary>
        Public Function GetUserGroupName(ByVal psUser As String) As String
            Dim lsUserId As String = psUser
            Dim loUserGroup As UserGroup = Nothing

            Try
                loUserGroup = New UserGroup()
                loUserGroup.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.UserGroup)
                loUserGroup.Credentials = Connection.Credentials
                Connection.ApplySoapAuthentication(loUserGroup, SiteUrl)
                Dim lxe As XmlNode = Nothing
                Dim loXmlNodeUserInfo As XmlElement = Nothing
                lxe = loUserGroup.GetUserInfo(psUser)
                If Not lxe Is Nothing AndAlso lxe.HasChildNodes Then
                    loXmlNodeUserInfo = lxe(Resources2.MessageStrings.UserXmlElement())
                    ' If the child element is missing, the indexer yields Nothing and this line
                    ' throws; the catch logs it and the original input is returned.
                    lsUserId = loXmlNodeUserInfo.Attributes(Resources2.MessageStrings.LoginName()).Value
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strUserGroupLookupFailed(), ex.Message)
            End Try

            Return lsUserId
        End Function

        ''' <summary>
        ''' Finds a group by Name in the caller's context and returns its distinguished name, or an
        ''' empty string when no group matches or the search throws. The caller owns poContext and
        ''' its disposal.
        ''' </summary>
        Public Function FindGroupDistinguishedName(ByVal psUser As String, ByVal poContext As PrincipalContext, ByRef psFullName As String) As String

            Dim grpName As String
            Dim GrpPrincipal As GroupPrincipal

            grpName = String.Empty

            Try
                Dim loNewGroup As GroupPrincipal = New GroupPrincipal(poContext)

                GrpPrincipal = GroupPrincipal.FindByIdentity(poContext, IdentityType.Name, psUser)

                If Not GrpPrincipal Is Nothing Then
                    grpName = GrpPrincipal.DistinguishedName.ToString()
                End If
            Catch ex As Exception
                grpName = String.Empty
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strSharepointGroupWhileGettingCall(), ex.Message)
            End Try

            Return grpName

        End Function

#End Region

        ''' <summary>
        ''' Parses the id and returns the ObjName entry from ReadPropertiesById. Non-numeric input
        ''' throws FormatException and returns strNotApplicable, while a numeric id with no entry
        ''' returns an empty string; for example "abc" gives strNotApplicable and an unknown "7"
        ''' gives "".
        ''' </summary>
        Public Function LookupNameById(ByVal psSiteGroupId As String) As String
            Dim lsName As String = String.Empty
            Dim oDic As New Dictionary(Of String, String)
            PopulateObject(False)
            Try
                oDic = ReadPropertiesById(Integer.Parse(psSiteGroupId))
                If Not oDic Is Nothing AndAlso oDic.Count > 0 Then lsName = oDic.Item(Resources2.MessageStrings.ObjName())
            Catch ex As Exception
                lsName = String.Empty
                lsName = Resources2.MessageStrings.strNotApplicable()
            Finally
                oDic = Nothing
            End Try
            Return lsName
        End Function

        ''' <summary>
        ''' Item processing is delegated to ModernCollector only when the server version converts to
        ''' an integer above 1. Otherwise it returns Nothing and leaves both ByRef strings
        ''' untouched; on failure psResult is cleared and psErrorMessage holds the exception text.
        ''' </summary>
        Public Function ProcessItem(ByVal poList As ListDefinition, ByVal piItemId As Integer, ByVal psFieldName As String, ByVal psValue As String, ByRef psErrorMessage As String, ByRef psResult As String) As ListDefinition
            Dim loProcessedList As ListDefinition = Nothing
            Try
                If CInt(Version.ServerVersion) > 1 Then
                    loProcessedList = Connection.ModernCollector.ProcessItem(poList, Me, piItemId, psFieldName, psValue, psResult)
                End If
            Catch ex As Exception
                psResult = String.Empty
                psErrorMessage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strProcessItemFailed(), poList.ListTitle, ex.Message)
            End Try
            Return loProcessedList
        End Function

#Region " ICopyable skeleton "

        ''' <summary>
        ''' Starts URL collection at this site's URL, passing the callback and the sub-web choice
        ''' straight through to ModernCollector.CollectUrls.
        ''' </summary>
        Public Sub ApplyUpdate(ByVal poCallback As IUrlCollectCallback, ByVal pbIncludeSubWebs As Boolean)
            Connection.ModernCollector.CollectUrls(poCallback, SiteUrl, True, pbIncludeSubWebs)
        End Sub

        ' to track the progress report incase of operations.
        Public Sub ApplyUpdate(ByVal p_oProcessStatusUpdater As ProcessStatusUpdater, ByVal p_szPhase As String, ByVal pbIncludeHidden As Boolean, ByVal pbIncludeOther As Boolean)

            Dim ldiList As ListDefinition

            ' The trimmed phase is matched case-insensitively because of Option Compare Text, and
            ' a phase matching none of the four cases changes nothing.
            Select Case p_szPhase.Trim

                Case Resources2.MessageStrings.PhaseStart()

                    ' Each phase call adds one to _errorCount, and the tally helpers add one per
                    ' sub-web they visit. A start call on a web with two sub-webs, each with one
                    ' child, adds 1 + 2 + 2 = 5.
                    _errorCount = _errorCount + 1

                    For Each ldiList In Lists
                        ' Lists with template type 117 are never counted. Others count when
                        ' visible, or when hidden with type 116 and pbIncludeHidden, or hidden
                        ' with type 123 and pbIncludeOther. A hidden type-116 list adds nothing
                        ' unless pbIncludeHidden is True, then one group and its ItemCount.
                        If ldiList.TemplateType <> 117 Then
                            If Not ldiList.IsHidden OrElse (ldiList.TemplateType = 116 AndAlso pbIncludeHidden) OrElse (ldiList.TemplateType = 123 AndAlso pbIncludeOther) Then
                                _groupCount = _groupCount + 1
                                ' Cancellation is checked after the group increment, so a cancel
                                ' leaves _groupCount one ahead of the lists whose items reached
                                ' _batchSize.
                                If p_oProcessStatusUpdater.IsCancelRequested Then Return
                                _batchSize = _batchSize + ldiList.ItemCount
                            End If
                        End If
                    Next

                    'multilevel updates.
                    TallyDescendants(Me, p_oProcessStatusUpdater, pbIncludeHidden, pbIncludeOther)

                Case Resources2.MessageStrings.PhaseEnd()

                    _errorCount = _errorCount + 1

                    ' The end phase counts only this web's own lists and does not descend into
                    ' sub-webs.
                    For Each ldiList In Lists
                        If ldiList.TemplateType <> 117 Then
                            If Not ldiList.IsHidden OrElse (ldiList.TemplateType = 116 AndAlso pbIncludeHidden) OrElse (ldiList.TemplateType = 123 AndAlso pbIncludeOther) Then
                                _groupCount = _groupCount + 1
                                If p_oProcessStatusUpdater.IsCancelRequested Then Return
                                _batchSize = _batchSize + ldiList.ItemCount
                            End If
                        End If
                    Next

                Case Resources2.MessageStrings.PhaseFail()
                    _errorCount = _errorCount + 1

                    ' The fail phase visits every sub-web at any depth but counts no lists.
                    Me.TallyChildren(Me, p_oProcessStatusUpdater)

                Case Resources2.MessageStrings.PhaseException()
                    _errorCount = _errorCount + 1

            End Select

        End Sub

        ''' <summary>
        ''' Depth-first walk of all sub-webs applying the same list filter as ApplyUpdate; the
        ''' totals accumulate in the shared counter fields and the Integer return stays zero. A
        ''' cancel inside a nested call returns only from that level, and each parent loop re-checks
        ''' IsCancelRequested before its next sub-web.
        ''' </summary>
        Private Function TallyDescendants(ByVal poWeb As SharePointWeb, ByVal poProcessStatusUpdater As ProcessStatusUpdater, ByVal pbIncludeHidden As Boolean, ByVal pbIncludeOther As Boolean) As Integer
            Dim liResult As Integer
            Dim loSubWeb As SharePointWeb
            Dim ldiList As ListDefinition

            For Each loSubWeb In poWeb.SubWebs
                If poProcessStatusUpdater.IsCancelRequested Then Return liResult

                _errorCount = _errorCount + 1

                For Each ldiList In loSubWeb.Lists
                    If ldiList.TemplateType <> 117 Then
                        If Not ldiList.IsHidden OrElse (ldiList.TemplateType = 116 AndAlso pbIncludeHidden) OrElse (ldiList.TemplateType = 123 AndAlso pbIncludeOther) Then
                            _groupCount = _groupCount + 1
                            If poProcessStatusUpdater.IsCancelRequested Then Return liResult
                            _batchSize = _batchSize + ldiList.ItemCount
                        End If
                    End If
                Next

                TallyDescendants(loSubWeb, poProcessStatusUpdater, pbIncludeHidden, pbIncludeOther)
            Next

            Return liResult
        End Function

        ''' <summary>
        ''' Adds one to _errorCount for every sub-web at every depth below poWeb, stopping when
        ''' cancellation is requested.
        ''' </summary>
        Private Function TallyChildren(ByVal poWeb As SharePointWeb, ByVal poProcessStatusUpdater As ProcessStatusUpdater) As Integer
            Dim liResult As Integer
            Dim loSubWeb As SharePointWeb

            For Each loSubWeb In poWeb.SubWebs
                If poProcessStatusUpdater.IsCancelRequested Then Return liResult

                _errorCount = _errorCount + 1
                TallyChildren(loSubWeb, poProcessStatusUpdater)
            Next

            Return liResult
        End Function

        ''' <summary>
        ''' Returns True only when the server version is 2 or higher and ModernCollector reports web
        ''' creation available; older servers and any exception give False.
        ''' </summary>
        Public Function HasAccess() As Boolean
            Dim lbIsCreateWebAvailable As Boolean = False
            Try
                If CInt(Version.ServerVersion) >= 2 Then
                    lbIsCreateWebAvailable = Connection.ModernCollector.IsCreateWebAvailable(Me)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strResultCreateWebFunCall(), ex.Message)
                lbIsCreateWebAvailable = False
            End Try
            Return lbIsCreateWebAvailable
        End Function


        ''' <summary>
        ''' Creates a sub-web and then fetches it by URL; it returns Nothing when the web is not
        ''' ready, no create object is given, creation returns False or a call throws.
        ''' </summary>
        Public Function CreateChild(ByVal psWebUrl As String, ByVal pCreateWebObj As Pelvera.SharePoint.Remoting.Schema.XWebCreate, ByRef psErrorMessage As String) As SharePointWeb

            Dim ldwCreatedweb As SharePointWeb = Nothing

            Try
                If IsWebReady = True AndAlso Not pCreateWebObj Is Nothing Then

                    ' Slashes are stripped from both ends so the separator is not doubled, for
                    ' example "/team/a/" becomes "team/a", giving SiteUrl + separator + "team/a".
                    psWebUrl = psWebUrl.Trim("/"c)

                    If _connectionHandle.CreateWebObject(psWebUrl, pCreateWebObj) Then
                        ldwCreatedweb = Connection.FetchSiteData(SiteUrl + Resources2.MessageStrings.strUrlSeparator() + psWebUrl, "", Nothing)
                    End If
                End If
            Catch ex As SharePointException
                ' SharePointException only fills psErrorMessage, while other exceptions are also
                ' written to the log.
                psErrorMessage = ex.Message
            Catch ex As Exception
                psErrorMessage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strCreateWebFunCallingOnURLWithException(), psWebUrl, ex.Message)
            End Try
            Return ldwCreatedweb

        End Function

        ''' <summary>
        ''' Overwrites _defaultDomain with the given value, with no check for Nothing or empty.
        ''' </summary>
        Public Sub SetDomain(ByVal psDomain As String)
            _defaultDomain = psDomain
        End Sub

        Public Function UpdateWeb(ByVal pUpdateObj As XWebUpdate, ByRef psErrorMessage As String) As Boolean
            ' The result starts True, so when the web is not ready or pUpdateObj is Nothing no
            ' update runs and True is still returned.
            Dim lbIsWebUpdated As Boolean = True
            Dim loDw As SharePointWeb = Nothing
            Try
                If IsWebReady = True AndAlso Not pUpdateObj Is Nothing Then
                    ' The update targets this web by WebId and returns whatever UpdateWebObject
                    ' reports. Any exception sets the result to False and copies its message into
                    ' psErrorMessage.
                    lbIsWebUpdated = _connectionHandle.UpdateWebObject(WebId, pUpdateObj)
                End If
            Catch ex As SharePointException
                lbIsWebUpdated = False
                psErrorMessage = ex.Message
            Catch ex As Exception
                lbIsWebUpdated = False
                psErrorMessage = ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.strSharePointCalled(), Resources2.MessageStrings.strCreateWebFunCallingOnURLWithException(), WebId, ex.Message)
            End Try
            Return lbIsWebUpdated
        End Function

#End Region

#End Region

    End Class

End Namespace
