' Builds in-memory models of SharePoint groups and their user entries, filled either from XML
' returned by the UserGroup remoting service or from client-object-model Group and RoleAssignment
' objects. GroupEntry and UserPermissionEntry load role bindings in the same two ways. When the
' context's iaf.hzb value is SharePoint2013 or later, they search the cached RoleAssignment list
' in ibc. Otherwise they call the UserGroup web service and parse its XML reply. GroupEntry fills
' a UserEntryCollection with UserPermissionEntry objects, and that collection also sends role
' additions and removals back through the service. Each service call creates, configures and
' disposes its own service instance, and failures inside those calls are caught and logged, so
' callers get Nothing or partly filled objects instead of exceptions.
Namespace GroupAccess

#Region "Classes"

#Region "Group"

    Partial Public Class GroupEntry

#Region "Declarations"

        ''' <summary>
        ''' Shared with every collection and RoleItem this entry creates. It also supplies the site
        ''' URL, credentials and cached role assignments that the lookups below use.
        ''' </summary>
        Private a_SP_Context As SiteContext
        Private z_GroupID As String
        Private z_LoginName As String
        ''' <summary>
        ''' Set only by the two constructors that take a client Group; the XML constructor leaves it
        ''' Nothing.
        ''' </summary>
        Private l_Title As String
        ''' <summary>
        ''' Set only from XML, so DisplayName returns Nothing for entries built from a client Group
        ''' or from another GroupEntry.
        ''' </summary>
        Private z_DisplayName As String
        Private b_OwnerIsUser As Boolean
        Private e_GroupValue As Xml.XmlElement
        Private zz_OwnerID As String
        Private b_UserEntries As UserEntryCollection
        ''' <summary>
        ''' Read by InitializeFromXml, so it has to be assigned before that method runs.
        ''' </summary>
        Private h_GetRoles As Boolean
        Private n_RoleBindings As RoleBindingList
        ''' <summary>
        ''' Holds the client Group only for entries built by the second and third constructors;
        ''' XML-built entries keep Nothing here.
        ''' </summary>
        Private p_Group As Microsoft.SharePoint.Client.Group

#End Region

#Region "Constructors"

        Public Sub New(ByVal spContext As SiteContext, ByVal groupElement As Xml.XmlElement, Optional ByVal getRoles As Boolean = True)
            Me.a_SP_Context = spContext
            ' Stored before InitializeFromXml because that method reads h_GetRoles to decide
            ' whether to load roles; reversing the two lines would always skip the role lookup.
            Me.h_GetRoles = getRoles
            Me.InitializeFromXml(groupElement)
        End Sub

        ''' <summary>
        ''' Reads Id, LoginName, Title and Owner from spGroup without a Try, so those properties
        ''' must already be loaded on the client object; an unloaded property or missing owner
        ''' throws straight to the caller.
        ''' </summary>
        Public Sub New(ByVal spContext As SiteContext, ByVal spGroup As Microsoft.SharePoint.Client.Group, ByVal getRoles As Boolean)
            Me.a_SP_Context = spContext
            Me.z_GroupID = spGroup.Id.ToString()
            Me.z_LoginName = spGroup.LoginName
            Me.l_Title = spGroup.Title
            Me.zz_OwnerID = spGroup.Owner.Id.ToString()
            Me.p_Group = spGroup
            ' Any other principal type, such as a SharePoint group acting as owner, leaves
            ' OwnerIsUser False.
            If spGroup.Owner.PrincipalType = Microsoft.SharePoint.Client.Utilities.PrincipalType.User Then
                Me.b_OwnerIsUser = True
            Else
                Me.b_OwnerIsUser = False
            End If

            ' z_LoginName and z_GroupID are assigned above first, because the role lookup matches
            ' assignments against both.
            If getRoles Then
                Me.n_RoleBindings = Me.GetRoleBindings(Me.z_LoginName)
            End If

            ' User entries come from ctCDn applied to the same client group, not from the
            ' UserGroup service used by the XML path.
            Me.b_UserEntries = Me.ctCDn(spGroup)
        End Sub

        ''' <summary>
        ''' Copies identity, owner and user entries from an existing entry and attaches a client
        ''' group, but reloads role bindings instead of copying them from the source.
        ''' </summary>
        Public Sub New(ByVal spContext As SiteContext, ByVal source As GroupEntry, ByVal spGroup As Microsoft.SharePoint.Client.Group, ByVal getRoles As Boolean)
            Me.a_SP_Context = spContext
            Me.z_GroupID = source.GroupId
            Me.z_LoginName = source.LoginName
            Me.l_Title = source.LoginName
            Me.zz_OwnerID = source.OwnerId
            Me.b_OwnerIsUser = source.OwnerIsUser
            Me.p_Group = spGroup

            If getRoles Then
                Me.n_RoleBindings = Me.GetRoleBindings(Me.z_LoginName)
            End If

            ' This assigns the same collection object, so adding or removing entries through
            ' either GroupEntry changes both.
            Me.b_UserEntries = source.UserEntries
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property Context() As SiteContext
            Get
                Return Me.a_SP_Context
            End Get
        End Property

        Public ReadOnly Property GroupId() As String
            Get
                Return Me.z_GroupID
            End Get
        End Property

        Public ReadOnly Property LoginName() As String
            Get
                Return Me.z_LoginName
            End Get
        End Property

        Public ReadOnly Property DisplayName() As String
            Get
                Return Me.z_DisplayName
            End Get
        End Property

        Public ReadOnly Property OwnerIsUser() As Boolean
            Get
                Return Me.b_OwnerIsUser
            End Get
        End Property

        Public ReadOnly Property OwnerId() As String
            Get
                Return Me.zz_OwnerID
            End Get
        End Property

        Public ReadOnly Property UserEntries() As UserEntryCollection
            Get
                Return Me.b_UserEntries
            End Get
        End Property

        ''' <summary>
        ''' Writable so callers can replace bindings loaded at construction; nothing here reloads
        ''' them afterwards.
        ''' </summary>
        Public Property RoleBindings() As RoleBindingList
            Get
                Return Me.n_RoleBindings
            End Get
            Set(ByVal value As RoleBindingList)
                Me.n_RoleBindings = value
            End Set
        End Property

        Public ReadOnly Property SharePointGroup() As Microsoft.SharePoint.Client.Group
            Get
                Return Me.p_Group
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Reads five attributes in order. A missing attribute makes the indexer return Nothing, so
        ''' .Value throws, and a non-boolean owner flag makes CBool throw. Either exception is
        ''' logged, and the fields not yet reached, including user entries and roles, stay at their
        ''' defaults.
        ''' </summary>
        Private Sub InitializeFromXml(ByVal groupElement As Xml.XmlElement)
            Try
                Me.z_GroupID = groupElement.Attributes(k.ij.Ѓ()).Value
                Me.z_LoginName = groupElement.Attributes(k.ij.duy()).Value
                Me.z_DisplayName = groupElement.Attributes(k.ij.fcm()).Value
                Me.b_OwnerIsUser = CBool(groupElement.Attributes(k.ij.gqf()).Value)
                Me.zz_OwnerID = groupElement.Attributes(k.ij.fgm()).Value

                ' User entries are loaded before roles. Both lookups use the login name read just
                ' above, and the role lookup also depends on z_GroupID being set.
                Me.b_UserEntries = Me.GetUserEntries(Me.z_LoginName)
                If Me.h_GetRoles Then
                    Me.n_RoleBindings = Me.GetRoleBindings(Me.z_LoginName)
                End If
            Catch ex As Exception
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpx(), k.ij.gpy(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Used to pick specific group user collection only
        ''' </summary>
        Private Function GetUserEntries(ByVal groupLogin As String) As UserEntryCollection
            ' The outer Try only logs. Every service failure is handled by the inner Try, which
            ' still reaches the Return below.
            Try
                Dim service As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                Dim userNodes As Xml.XmlNode = Nothing
                Dim message As String = String.Empty

                Try
                    service = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    ' The endpoint is built from the context's hzy URL for the UserGroup
                    ' management type. The credentials from Kvmqi and
                    ' AssociateCredentialConfiguration are both applied before the first call.
                    service.Url = i.ServiceUrls.GetServiceUrl(Me.a_SP_Context.hzy, i.ServiceUrls.ManagementType.UserGroup)
                    service.Credentials = Me.a_SP_Context.SiteConnection.Kvmqi
                    Me.a_SP_Context.SiteConnection.AssociateCredentialConfiguration(service, Me.a_SP_Context.hzy)

                    userNodes = service.GetUserCollectionFromGroup(groupLogin)
                    ' The collection is replaced only after the service call returns. A failing
                    ' call therefore leaves the previous value, which is Nothing during
                    ' construction, and that value is what gets returned.
                    Me.b_UserEntries = New UserEntryCollection(Me.a_SP_Context)

                    If Not userNodes Is Nothing Then
                        Dim userDocument As New Xml.XmlDocument
                        ' The reply is reloaded into its own document, so GetElementsByTagName
                        ' finds user elements at any depth of the reply.
                        userDocument.LoadXml(userNodes.OuterXml)

                        For Each userNode As Xml.XmlNode In userDocument.GetElementsByTagName(k.ij.dku())
                            ' getRoles is False, so building each user entry does not trigger a
                            ' separate role call per user.
                            Dim entry As New UserPermissionEntry(Me.a_SP_Context, userNode, False)
                            Me.b_UserEntries.AddEntry(entry)
                        Next
                    End If
                Catch ex As Exception
                    message = k.ij.fif() & Me.a_SP_Context.hzy & k.ij.μ()
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpl(), k.ij.gqe(), message, groupLogin, ex.Message)
                Finally
                    ' Runs on success and failure alike, so each call disposes its service
                    ' instance.
                    If Not service Is Nothing Then
                        service.Dispose()
                        service = Nothing
                    End If
                End Try
                ' Returns the field it just filled, so the assignment in InitializeFromXml stores
                ' the same object.
                Return Me.b_UserEntries
            Catch ex As Exception
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpl(), k.ij.gqe(), ex.Message)
            End Try
        End Function

        Private Function GetRoleBindings(ByVal groupLogin As String) As RoleBindingList
            ' On SharePoint2013 or later, the cached client assignments are searched and no web
            ' service is called.
            If Me.a_SP_Context.iaf.hzb >= Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013 Then
                ' When ibc is Nothing on this branch, the function reaches its end without a
                ' Return, so it yields Nothing and leaves n_RoleBindings untouched.
                If Me.a_SP_Context.ibc IsNot Nothing Then
                    Dim assignments As List(Of Microsoft.SharePoint.Client.RoleAssignment) = Me.a_SP_Context.ibc

                    For Each assignment As Microsoft.SharePoint.Client.RoleAssignment In assignments
                        Dim memberLogin As String = assignment.Member.LoginName

                        Try
                            ' An assignment matches on either login name or member ID. For
                            ' example, a member login that differs only in case from groupLogin
                            ' matches through InvariantCultureIgnoreCase. A member with a
                            ' different login still matches when its Id.ToString(), say "12",
                            ' equals z_GroupID "12".
                            If Not String.Equals(memberLogin, groupLogin, StringComparison.InvariantCultureIgnoreCase) Then
                                If Not String.Equals(Me.z_GroupID, assignment.Member.Id.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                                    Continue For
                                End If
                            End If
                            ' A fresh list is built only for the first matching assignment, and
                            ' Exit For stops the search. With no match, n_RoleBindings keeps its
                            ' earlier value, which is Nothing during construction.
                            Me.n_RoleBindings = New RoleBindingList(Me.a_SP_Context)
                            For Each definition As Microsoft.SharePoint.Client.RoleDefinition In assignment.RoleDefinitionBindings
                                Dim role As New RoleItem(Me.a_SP_Context, definition)
                                Me.n_RoleBindings.ajw(role)
                            Next
                            Exit For
                        Catch ex As Exception
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpl(), k.ij.gpu(), ex.Message, Me.z_LoginName)
                        End Try
                    Next
                    Return Me.n_RoleBindings
                End If
            Else
                Try
                    Dim service As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                    Dim roleNodes As Xml.XmlNode = Nothing
                    Dim message As String = String.Empty

                    Try
                        service = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                        service.Url = i.ServiceUrls.GetServiceUrl(Me.a_SP_Context.hzy, i.ServiceUrls.ManagementType.UserGroup)
                        service.Credentials = Me.a_SP_Context.SiteConnection.Kvmqi
                        Me.a_SP_Context.SiteConnection.AssociateCredentialConfiguration(service, Me.a_SP_Context.hzy)

                        ' On older versions, the group's roles come from the service. Every role
                        ' element in the reply becomes a RoleItem built from the XML node.
                        roleNodes = service.GetRoleCollectionFromGroup(groupLogin)
                        ' Created only after the service call succeeds, so a failed call returns
                        ' whatever n_RoleBindings held before.
                        Me.n_RoleBindings = New RoleBindingList(Me.Context)

                        If Not roleNodes Is Nothing Then
                            Dim roleDocument As New Xml.XmlDocument
                            roleDocument.LoadXml(roleNodes.OuterXml)

                            For Each roleNode As Xml.XmlNode In roleDocument.GetElementsByTagName(k.ij.fmb())
                                Dim role As New RoleItem(Me.a_SP_Context, roleNode, True)
                                Me.n_RoleBindings.ajw(role)
                            Next
                        End If
                    Catch ex As Exception
                        message = k.ij.gqd() & groupLogin & k.ij.μ()
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpl(), k.ij.gpw(), message, ex.Message)
                    Finally
                        If Not service Is Nothing Then
                            service.Dispose()
                            service = Nothing
                        End If
                    End Try
                    Return Me.n_RoleBindings
                Catch ex As Exception
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpl(), k.ij.gpw(), ex.Message)
                End Try
            End If
        End Function

#End Region

    End Class

    ''' <summary>
    ''' Represents one member entry of a group: ID, login, group name, title, description,
    ''' inheritance and read-only flags, optional role bindings, and rights values that only callers
    ''' set.
    ''' </summary>
    Public Class UserPermissionEntry

#Region "Declarations"

        Private b_SP_Context As SiteContext
        Private y_EntryID As String
        Private z_LoginName As String
        Private z_GroupName As String
        Private z_Title As String
        Private b_IsInherited As Boolean
        ''' <summary>
        ''' Keeps the source element only for entries built from XML.
        ''' </summary>
        Private l_EntryValue As Xml.XmlElement
        Private b_IsReadOnly As Boolean
        Private z_Description As String
        Private n_RoleBindings As RoleBindingList
        ''' <summary>
        ''' Read by InitializeFromXml, so the XML constructor sets it before calling that method.
        ''' </summary>
        Private b_GetUserRoles As Boolean
        Private o_Rights As Pelvera.SharePoint.Remoting.SPRights
        Private q_BasePermission As Pelvera.SharePoint.Remoting.SPBasePermission

#End Region

#Region "Constructors"

        Public Sub New(ByVal spContext As SiteContext, ByVal entryElement As Xml.XmlElement, Optional ByVal getRoles As Boolean = True)
            Me.b_SP_Context = spContext
            Me.l_EntryValue = entryElement
            ' Must come before InitializeFromXml, which reads b_GetUserRoles to decide whether to
            ' load roles.
            Me.b_GetUserRoles = getRoles
            Me.InitializeFromXml(Me.l_EntryValue)
        End Sub

        ''' <summary>
        ''' All fields are set before GetRoleBindings, because the 2013 branch compares z_GroupName
        ''' and y_EntryID. The return value is ignored here because the method stores the list it
        ''' builds in n_RoleBindings itself.
        ''' </summary>
        Public Sub New(ByVal spContext As SiteContext, ByVal entryIdValue As String, ByVal loginValue As String, ByVal groupValue As String, ByVal inheritedValue As Boolean, ByVal titleValue As String, ByVal descriptionValue As String, ByVal getRoles As Boolean)
            Me.b_SP_Context = spContext
            Me.z_LoginName = loginValue
            Me.z_GroupName = groupValue
            Me.z_Title = titleValue
            Me.z_Description = descriptionValue
            Me.b_IsInherited = inheritedValue
            Me.y_EntryID = entryIdValue

            If getRoles Then
                Me.GetRoleBindings(groupValue)
            End If
        End Sub

        ''' <summary>
        ''' The body is empty, so every field, the context included, keeps its default value.
        ''' </summary>
        Public Sub New(ByVal spContext As SiteContext)
        End Sub

#End Region

#Region "Properties"

        Public ReadOnly Property EntryId() As String
            Get
                Return Me.y_EntryID
            End Get
        End Property

        Public ReadOnly Property LoginName() As String
            Get
                Return Me.z_LoginName
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return Me.z_Description
            End Get
        End Property

        Public ReadOnly Property GroupName() As String
            Get
                Return Me.z_GroupName
            End Get
        End Property

        Public ReadOnly Property Title() As String
            Get
                Return Me.z_Title
            End Get
        End Property

        Public ReadOnly Property IsInherited() As Boolean
            Get
                Return Me.b_IsInherited
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean
            Get
                Return Me.b_IsReadOnly
            End Get
        End Property

        Public Property RoleBindings() As RoleBindingList
            Get
                Return Me.n_RoleBindings
            End Get
            Set(ByVal value As RoleBindingList)
                Me.n_RoleBindings = value
            End Set
        End Property

        'Added to save user rights and permissions.
        Public Property Rights() As Pelvera.SharePoint.Remoting.SPRights
            Get
                Return Me.o_Rights
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.SPRights)
                Me.o_Rights = value
            End Set
        End Property

        Public Property BasePermission() As Pelvera.SharePoint.Remoting.SPBasePermission
            Get
                Return Me.q_BasePermission
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.SPBasePermission)
                Me.q_BasePermission = value
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Reads seven attributes in order. A missing attribute or a non-boolean flag throws, the
        ''' exception is logged, and later fields and role bindings stay at their defaults.
        ''' </summary>
        Private Sub InitializeFromXml(ByVal entryElement As Xml.XmlElement)
            Try
                Me.y_EntryID = entryElement.Attributes(k.ij.Ѓ()).Value
                Me.z_LoginName = entryElement.Attributes(k.ij.duy()).Value
                Me.z_GroupName = entryElement.Attributes(k.ij.fgk()).Value
                Me.z_Title = entryElement.Attributes(k.ij.fid()).Value
                Me.b_IsInherited = CBool(entryElement.Attributes(k.ij.fhz()).Value)
                Me.b_IsReadOnly = CBool(entryElement.Attributes(k.ij.flg()).Value)
                Me.z_Description = entryElement.Attributes(k.ij.ewm()).Value

                If Me.b_GetUserRoles Then
                    ' The group name, not the login name, is what this passes as the lookup
                    ' argument.
                    Me.n_RoleBindings = Me.GetRoleBindings(Me.z_GroupName)
                End If
            Catch ex As Exception
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpx(), k.ij.gpy(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Used to pick specific role collection only
        ''' </summary>
        Private Function GetRoleBindings(ByVal userLogin As String) As RoleBindingList
            ' The 2013 branch matches against z_GroupName and y_EntryID rather than the argument.
            ' userLogin is used only by the service branch below.
            If Me.b_SP_Context.iaf.hzb >= Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013 Then
                If Me.b_SP_Context.ibc IsNot Nothing Then
                    Dim assignments As List(Of Microsoft.SharePoint.Client.RoleAssignment) = Me.b_SP_Context.ibc

                    For Each assignment As Microsoft.SharePoint.Client.RoleAssignment In assignments
                        Dim memberLogin As String = assignment.Member.LoginName
                        Try
                            ' Same rule as the group lookup. An assignment matches when its member
                            ' login equals z_GroupName ignoring case, or when its member ID text
                            ' equals y_EntryID.
                            If Not String.Equals(memberLogin, Me.z_GroupName, StringComparison.InvariantCultureIgnoreCase) Then
                                If Not String.Equals(Me.y_EntryID, assignment.Member.Id.ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                                    Continue For
                                End If
                            End If
                            Me.n_RoleBindings = New RoleBindingList(Me.b_SP_Context)
                            For Each definition As Microsoft.SharePoint.Client.RoleDefinition In assignment.RoleDefinitionBindings
                                Dim role As New RoleItem(Me.b_SP_Context, definition)
                                Me.n_RoleBindings.ajw(role)
                            Next
                            Exit For
                        Catch ex As Exception
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpl(), k.ij.gpu(), ex.Message, Me.z_GroupName)
                        End Try
                    Next
                    Return Me.n_RoleBindings
                End If
            Else
                Try
                    Dim service As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                    Dim roleNodes As Xml.XmlNode = Nothing
                    Dim message As String = String.Empty

                    Try
                        service = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                        service.Url = i.ServiceUrls.GetServiceUrl(Me.b_SP_Context.hzy, i.ServiceUrls.ManagementType.UserGroup)
                        service.Credentials = Me.b_SP_Context.SiteConnection.Kvmqi
                        Me.b_SP_Context.SiteConnection.AssociateCredentialConfiguration(service, Me.b_SP_Context.hzy)

                        ' The reply is parsed like the group lookup, but roles are requested for
                        ' the given login.
                        roleNodes = service.GetRoleCollectionFromUser(userLogin)

                        ' Created only after the service call succeeds. A failed call therefore
                        ' returns the earlier n_RoleBindings, which is Nothing during
                        ' construction.
                        Me.n_RoleBindings = New RoleBindingList(Me.b_SP_Context)

                        If Not roleNodes Is Nothing Then
                            Dim roleDocument As New Xml.XmlDocument
                            roleDocument.LoadXml(roleNodes.OuterXml)
                            For Each roleNode As Xml.XmlNode In roleDocument.GetElementsByTagName(k.ij.fmb())
                                ' For the SharePoint2003 family, each role is rebuilt from the
                                ' record that RnC8G returns for the node's attribute under
                                ' k.ij.duy(), the same attribute name read as LoginName above.
                                ' Other families build the RoleItem from the XML node directly.
                                If Me.b_SP_Context.iaf.hzb = Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2003 Then
                                    Dim recordInfo As i.RoleRecord = Me.b_SP_Context.SiteConnection.hmc.RnC8G(Me.b_SP_Context.hzy, roleNode.Attributes(k.ij.duy()).Value, Me.b_SP_Context)
                                    Dim recordRole As New RoleItem(Me.b_SP_Context, recordInfo)
                                    Me.n_RoleBindings.ajw(recordRole)
                                Else
                                    Dim nodeRole As New RoleItem(Me.b_SP_Context, roleNode, True)
                                    Me.n_RoleBindings.ajw(nodeRole)
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        message = k.ij.gpv() & userLogin & k.ij.μ()
                        LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpr(), k.ij.gpw(), message, ex.Message)
                    Finally
                        If Not service Is Nothing Then
                            service.Dispose()
                            service = Nothing
                        End If
                    End Try
                    Return Me.n_RoleBindings
                Catch ex As Exception
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpr(), k.ij.gpw(), ex.Message)
                End Try
            End If

        End Function

#End Region

    End Class

#End Region

#Region "Collections"

    ''' <summary>
    ''' A typed wrapper over CollectionBase that stores UserPermissionEntry objects and offers
    ''' lookup by group short name or by numeric ID.
    ''' </summary>
    Public Class UserEntryCollection
        Inherits CollectionBase

#Region "Constructor"

        Private c_SP_Context As SiteContext

        Public Sub New(ByVal spContext As SiteContext)
            Me.c_SP_Context = spContext
        End Sub

#End Region

#Region "methods"

        ''' <summary>
        ''' Performs no duplicate or Nothing check, so the same entry can be stored twice.
        ''' </summary>
        Public Sub AddEntry(ByVal entry As UserPermissionEntry)
            Me.InnerList.Add(entry)
        End Sub

        Public Sub RemoveEntry(ByVal entry As UserPermissionEntry)
            ' Removes the first stored entry that Equals the argument. UserPermissionEntry defines
            ' no Equals of its own, so this matches by reference, and an entry that is absent
            ' leaves the list unchanged.
            Me.InnerList.Remove(entry)
        End Sub

#End Region

#Region "Properties"

        Private ReadOnly Property Context() As SiteContext
            Get
                Return Me.c_SP_Context
            End Get
        End Property

        ''' <summary>
        ''' Returns the first entry whose group short name matches, or Nothing when none does.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As UserPermissionEntry
            Get
                Try
                    Dim found As UserPermissionEntry = Nothing
                    For Each entry As UserPermissionEntry In Me.InnerList
                        Dim shortName As String
                        'Property name is case-insensitive
                        shortName = entry.GroupName
                        ' Keeps only the text after the last separator. With no separator present,
                        ' LastIndexOf gives -1, so Substring(0) keeps the whole name.
                        shortName = shortName.Substring(shortName.LastIndexOf(k.ij.doz()) + 1)
                        ' Uses the current culture, unlike the invariant comparisons in the role
                        ' lookups, and the first match wins.
                        If String.Compare(shortName, name, StringComparison.CurrentCultureIgnoreCase) = 0 Then
                            found = entry
                            Exit For
                        End If
                    Next
                    Return found
                Catch ex As Exception
                    ' Any exception, such as a Nothing GroupName failing in LastIndexOf, gives the
                    ' same Nothing result as "not found".
                    Return Nothing
                End Try

            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal id As Integer) As UserPermissionEntry
            Get
                Try
                    Dim found As UserPermissionEntry = Nothing
                    For Each entry As UserPermissionEntry In Me.InnerList
                        ' This is a culture-sensitive, case-sensitive text comparison. For
                        ' example, id 7 matches EntryId "7" but not "07" or " 7".
                        If String.Compare(entry.EntryId, CStr(id)) = 0 Then
                            found = entry
                            Exit For
                        End If
                    Next
                    Return found
                Catch ex As Exception
                    Return Nothing
                End Try
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Adds the resolved principal to each role in roles through the service. message comes
        ''' back empty on full success; otherwise it holds the text of the last failure.
        ''' </summary>
        Public Sub AddUserToRoles(ByVal roles As RoleBindingList, ByVal userLogin As String, ByRef message As String)
            Try
                Dim service As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                message = String.Empty

                Try
                    Dim siteUrl As String = Me.c_SP_Context.hzy
                    ' Uses iaz's URL instead of this context's own URL when iag is False and iaz
                    ' is present.
                    If Not Me.Context.iag AndAlso Me.Context.iaz IsNot Nothing Then
                        siteUrl = Me.Context.iaz.hzy
                    End If
                    service = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    service.Url = i.ServiceUrls.GetServiceUrl(siteUrl, i.ServiceUrls.ManagementType.UserGroup)
                    service.Credentials = Me.c_SP_Context.SiteConnection.Kvmqi
                    Me.c_SP_Context.SiteConnection.AssociateCredentialConfiguration(service, siteUrl)

                    ' When q7kwi returns Nothing, no role is added and message stays empty, so the
                    ' caller cannot tell this apart from success.
                    Dim principal As Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo = Me.c_SP_Context.q7kwi(userLogin)
                    If Not principal Is Nothing Then
                        For Each role As RoleItem In roles
                            Try
                                ' Roles with hqg True are skipped. For each other role, hqd is
                                ' passed as the first argument, along with the principal's display
                                ' name, account and email.
                                If Not role.hqg Then
                                    service.AddUserToRole(role.hqd, principal.DisplayName, principal.AccountName, principal.Email, "")
                                End If
                            Catch ex As Exception
                                ' A failure on one role overwrites message and the loop continues,
                                ' so only the last failed role is reported.
                                message = k.ij.gpp() & role.hqd & k.ij.gpq() & principal.AccountName & k.ij.μ()
                                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpr(), k.ij.gps(), message, ex.Message)
                            End Try
                        Next
                    End If
                    ' Exit Sub inside Try still runs the Finally block, so the service is disposed
                    ' on both exit paths.
                    Exit Sub
                Catch ex As Exception
                    message = k.ij.gpt() & userLogin & k.ij.μ()
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpr(), k.ij.gps(), message, ex.Message)
                    Exit Sub
                Finally
                    If Not service Is Nothing Then
                        service.Dispose()
                        service = Nothing
                    End If
                End Try
            Catch ex As Exception
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpl(), k.ij.gps(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Removes the user from every role the service reports for that login, and returns True
        ''' only when the whole pass finishes without an exception.
        ''' </summary>
        Public Function RemoveUserFromRoles(ByVal userLogin As String) As Boolean
            Dim removed As Boolean = False

            Try
                Dim service As Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup = Nothing
                Dim message As String = String.Empty

                Try
                    Dim siteUrl As String = Me.c_SP_Context.hzy
                    ' Uses the same site URL choice as AddUserToRoles, so additions and removals
                    ' go to the same endpoint.
                    If Not Me.Context.iag AndAlso Me.Context.iaz IsNot Nothing Then
                        siteUrl = Me.Context.iaz.hzy
                    End If
                    service = New Pelvera.SharePoint.Remoting.UserGroupManagement.UserGroup
                    service.Url = i.ServiceUrls.GetServiceUrl(siteUrl, i.ServiceUrls.ManagementType.UserGroup)
                    service.Credentials = Me.c_SP_Context.SiteConnection.Kvmqi
                    Me.c_SP_Context.SiteConnection.AssociateCredentialConfiguration(service, siteUrl)

                    ' Role elements are read as children of the reply's first child. A Nothing
                    ' reply or a missing first child throws, so the method returns False. Each
                    ' role name comes from the node's attribute under k.ij.duy().
                    For Each roleNode As Xml.XmlNode In service.GetRoleCollectionFromUser(userLogin).FirstChild.ChildNodes
                        service.RemoveUserFromRole(roleNode.Attributes(k.ij.duy()).Value, userLogin)
                    Next
                    ' Reached only if every removal succeeded. A failure partway leaves the
                    ' earlier removals in place and still returns False.
                    removed = True
                Catch ex As Exception
                    message = k.ij.gpf() & userLogin & k.ij.μ()
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpn(), k.ij.gpo(), message, ex.Message)
                Finally
                    If Not service Is Nothing Then
                        service.Dispose()
                        service = Nothing
                    End If
                End Try
            Catch ex As Exception
                LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(k.ij.gpn(), k.ij.gpo(), ex.Message)
            End Try
            Return removed
        End Function

#End Region

    End Class

#End Region

#End Region

End Namespace
