' Models role definitions (permission levels) and their member bindings for site management. A
' RoleDefinitionItem is built from a collected RoleAssignmentInfo, an XML node, or a
' client-object-model RoleDefinition, and which fields get filled depends on the source.
' RoleDefinitionCollector is handed to the site connection so that collected RoleBinding results
' land in one item's Members list. RoleDefinitionCollection2 turns collected RoleAssignmentInfo
' results into items and forwards remove, ensure and update requests to the connection's
' ListCollector. Most failures are written to the error log and, for edit operations, returned
' through a ByRef msg string instead of being thrown.
Imports Microsoft.SharePoint.Client
Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging
Imports App.SharePointSync
Imports SharePointDefinition

Namespace SiteManagement
    ''' <summary>
    ''' Only the RoleAssignmentInfo constructor creates the members list and sets rights and IsUser.
    ''' Items built from XML or a RoleDefinition report Members as Nothing and keep the default
    ''' masks for the fields they do not set.
    ''' </summary>
    Public Class RoleDefinitionItem


        Private _context As SharePointWeb = Nothing

        Private _id As String = Nothing
        Private _name As String = Nothing
        Private _description As String = Nothing

        Private _basePermission As SPBasePermission = SPBasePermission.EmptyMask
        ''' <summary>
        ''' Holds the mask attribute text exactly as read; it is set only by the XML constructor
        ''' when names are not parsed.
        ''' </summary>
        Private _rawMask As String = Nothing

        Private _rights As SPRights = SPRights.EmptyMask
        Private _roleType As SPRoleType = SPRoleType.None

        Private _hidden As Boolean = False
        Private _members As List(Of RoleBinding)

        Private _isUser As Boolean = False

        ''' <summary>
        ''' The client-object-model permission value. It is given by the RoleDefinition constructor;
        ''' otherwise the BasePermissions property loads it on first read.
        ''' </summary>
        Private _basePermissions As Microsoft.SharePoint.Client.BasePermissions = Nothing

        Friend Sub New(ByVal web As SharePointWeb, ByVal info As RoleAssignmentInfo)
            _context = web
            _id = CStr(info.izm)
            _name = info.izn
            _roleType = info.izl
            _rights = info.ukKTV
            _basePermission = info.hUDSoZ
            _description = info.izo
            ' The list and _isUser must be set before CollectMembers runs, because that method
            ' reads _isUser and adds to _members.
            _members = New List(Of RoleBinding)()
            _isUser = info.izp
            ' Members are collected eagerly only for SharePoint2003-family webs without unique
            ' permissions. In every other case Members stays empty until AddMember is called.
            If _context.Version.jkm = SPVersionFamily.SharePoint2003 AndAlso Not _context.HasUniquePermissions Then
                CollectMembers()
            End If
        End Sub

        ''' <summary>
        ''' The name, id, role type and description attributes are required; a missing one throws,
        ''' because .Value is read on Nothing. The hidden attribute is optional, and Boolean.Parse
        ''' accepts only true/false text in any letter case.
        ''' </summary>
        Friend Sub New(ByVal web As SharePointWeb, ByVal node As XmlNode, Optional ByVal parseNames As Boolean = False)

            _context = web
            _name = node.Attributes(ResourceStrings.ekt).Value
            _id = node.Attributes(ResourceStrings.ebn).Value
            _roleType = ParseRoleType(node.Attributes(ResourceStrings.egy).Value)
            _description = node.Attributes(ResourceStrings.gch).Value
            If Not node.Attributes(ResourceStrings.egv) Is Nothing Then _hidden = Boolean.Parse(node.Attributes(ResourceStrings.egv).Value)

            ' The permission mask is read only when the web's version family compares greater than
            ' zero; otherwise both mask fields keep their defaults.
            If _context.Version.jkm > 0 Then
                If parseNames Then
                    ' With ignoreCase, Enum.TryParse accepts flag names (comma-separated for
                    ' several) or numeric text. On failure it leaves _basePermission at the enum's
                    ' zero value without raising an error.
                    [Enum].TryParse(node.Attributes(ResourceStrings.hxt).Value, True, _basePermission)
                Else


                    ' The numeric path: for example, text "3" becomes mask 3. Non-numeric text
                    ' throws InvalidCastException and negative text throws OverflowException, and
                    ' either escapes the constructor.
                    _basePermission = CULng(node.Attributes(ResourceStrings.hxt).Value)
                    _rawMask = node.Attributes(ResourceStrings.hxt).Value.ToString()
                End If
            End If

        End Sub

        ''' <summary>
        ''' The RoleDefinition's BasePermissions, Name, Id, Description, Hidden and RoleTypeKind
        ''' must already be loaded, since the client object model throws when an unloaded property
        ''' is read.
        ''' </summary>
        Friend Sub New(ByVal web As SharePointWeb, ByVal definition As RoleDefinition)

            _basePermissions = definition.BasePermissions
            _context = web
            _name = definition.Name
            _id = CStr(definition.Id)
            _description = definition.Description
            _hidden = definition.Hidden
            ' The enum is converted to its name so that it goes through the same name table as the
            ' XML role type. Any name not in that table yields None.
            _roleType = ParseRoleType(definition.RoleTypeKind.ToString())

        End Sub

        Public ReadOnly Property Id() As String
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                Return _description
            End Get
        End Property

        Public ReadOnly Property Rights() As SPRights
            Get
                Return _rights
            End Get
        End Property

        Public ReadOnly Property RoleType() As SPRoleType
            Get
                Return _roleType
            End Get
        End Property

        Public ReadOnly Property Context() As SharePointWeb
            Get
                Return _context
            End Get
        End Property

        Public ReadOnly Property BasePermission() As SPBasePermission
            Get
                Return _basePermission
            End Get
        End Property

        Public ReadOnly Property RawMask() As String
            Get
                Return _rawMask
            End Get
        End Property

        Public ReadOnly Property Hidden() As Boolean
            Get
                Return _hidden
            End Get
        End Property

        Public ReadOnly Property Members() As List(Of RoleBinding)
            Get
                Return _members
            End Get
        End Property

        Public ReadOnly Property IsUser() As Boolean
            Get
                Return _isUser
            End Get
        End Property

        Public ReadOnly Property BasePermissions() As Microsoft.SharePoint.Client.BasePermissions
            Get
                ' Lazy load: the first read fetches the definition by this item's name through the
                ' site connection and caches its BasePermissions. Later reads return the cached
                ' value without another request.
                If _basePermissions Is Nothing Then
                    Dim definition As RoleDefinition = _context.SiteConnection.iwu.jeh69Z(_context, Me._name)
                    _basePermissions = definition.BasePermissions
                End If
                Return _basePermissions
            End Get
        End Property

        ''' <summary>
        ''' Each role type accepts two spellings. Any other text, including Nothing, falls through
        ''' to None.
        ''' </summary>
        Public Function ParseRoleType(ByVal roleTypeName As String) As SPRoleType

            Select Case roleTypeName

                Case ResourceStrings.hxo, ResourceStrings.ghn
                    Return SPRoleType.Administrator
                Case ResourceStrings.hxp, ResourceStrings.gho
                    Return SPRoleType.WebDesigner
                Case ResourceStrings.hxq, ResourceStrings.jwe
                    Return SPRoleType.Guest
                Case ResourceStrings.hxr, ResourceStrings.fna
                    Return SPRoleType.Reader
                Case ResourceStrings.hxs, ResourceStrings.ghm
                    Return SPRoleType.Contributor
                Case Else
                    Return SPRoleType.None
            End Select

        End Function


        ''' <summary>
        ''' Exceptions here are logged and not rethrown, so a failed member lookup leaves the item
        ''' with whatever members were added before the failure.
        ''' </summary>
        Private Sub CollectMembers()
            Dim collector As RoleDefinitionCollector = Nothing

            Try

                ' In VB, a Nothing string equals String.Empty, so a Nothing name also skips
                ' collection.
                If Me._name <> String.Empty Then

                    If _isUser Then
                        ' A user assignment becomes a single User binding whose member id is this
                        ' item's id. CInt throws on a non-numeric id, and the Catch below logs it.
                        Dim member As New RoleBinding(CInt(Me._id), Me._name, RoleBinding.MemberType.User)
                        AddMember(member)
                    Else

                        ' For a group, results arrive asynchronously or synchronously through
                        ' RoleDefinitionCollector.OnCollect, which calls AddMember on this item.
                        collector = New RoleDefinitionCollector(_context.SiteUrl, _context, Me)
                        Me.Context.SiteConnection.xj(RequestManagement.RequestType.CollectMember, collector, True, "")

                    End If

                End If

            Catch ex As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hxk, ResourceStrings.hxn, ex.Message)

            Finally


            End Try
        End Sub

        ''' <summary>
        ''' No duplicate check is made. If Members is Nothing, as for items not built from
        ''' RoleAssignmentInfo, the resulting exception is logged and swallowed.
        ''' </summary>
        Public Sub AddMember(ByVal mbr As RoleBinding)
            Try
                _members.Add(mbr)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hxk, ResourceStrings.hxm, ex.Message)
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' Adapter passed to the site connection for member collection. The URL and version family are
    ''' captured when the collector is created; the name is read from the role on each access.
    ''' </summary>
    Public Class RoleDefinitionCollector

        Implements IDefinitionSource

        Private _url As String

        Private _family As SPVersionFamily

        Private _role As RoleDefinitionItem = Nothing

        Friend Sub New(ByVal siteUrl As String, ByVal web As SharePointWeb, ByVal role As RoleDefinitionItem)
            _url = siteUrl
            _family = web.Version.jkm
            _role = role
        End Sub

        Public Sub OnCollect(ByVal result As CollectResult2) Implements IDefinitionSource.OnCollect

            Try
                ' DirectCast throws if a result is not a RoleBinding. The Catch logs it, so one
                ' bad result does not stop the collection callbacks.
                Dim temp As RoleBinding = DirectCast(result, RoleBinding)
                _role.AddMember(temp)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hxk, ResourceStrings.hxl, ex.Message)
            End Try

        End Sub

        Public Sub OnPrepareCollect(ByVal total As Integer) Implements IDefinitionSource.OnPrepareCollect

        End Sub

        Public Sub OnEndCollect() Implements IDefinitionSource.OnEndCollect

        End Sub

        Public ReadOnly Property Name() As String Implements IDefinitionSource.Name
            Get
                Return _role.Name
            End Get
        End Property

        Public ReadOnly Property [Type]() As ListCollector.DefinitionType Implements IDefinitionSource.Type
            Get
                Return ListCollector.DefinitionType.RoleDefinition
            End Get
        End Property

        Public ReadOnly Property Family() As SPVersionFamily Implements IDefinitionSource.Family
            Get
                Return _family
            End Get
        End Property

        Public ReadOnly Property Url() As String Implements IDefinitionSource.Url
            Get
                Return _url
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The collection is filled by OnCollect during a collect request or by AddRoleDefinition. Its
    ''' server-side edit methods do not change the local list.
    ''' </summary>
    Public NotInheritable Class RoleDefinitionCollection2

        Inherits CollectionBase

        Implements IDisposable
        Implements ICollectTarget

        Private _context As SharePointWeb
        Private _disposed As Boolean = False

        Friend Sub New(ByVal web As SharePointWeb)
            _context = web
        End Sub

        Public ReadOnly Property Context() As SharePointWeb
            Get
                Return _context
            End Get
        End Property

        ''' <summary>
        ''' The lookup ignores case and returns the first match, or Nothing when no item has that
        ''' name.
        ''' </summary>
        Public ReadOnly Default Property Item(ByVal name As String) As RoleDefinitionItem
            Get
                Dim found As RoleDefinitionItem = Nothing

                For Each definition As RoleDefinitionItem In InnerList
                    If String.Compare(definition.Name, name, True) = 0 Then
                        found = definition
                        Exit For
                    End If
                Next

                Return found
            End Get
        End Property

        ''' <summary>
        ''' A Nothing item returns False with an empty msg. Success removes the definition on the
        ''' server only, so callers must also call RemoveByName to update the local list. The site
        ''' URL here comes from SiteUrlResolver, while the update methods use ResolvedUrl.
        ''' </summary>
        Public Function RemoveRole(ByVal wdobj As RoleDefinitionItem, ByRef msg As String) As Boolean

            Dim removed As Boolean = False
            Dim collector As ListCollector = Nothing
            Dim siteUrl As String = String.Empty

            msg = String.Empty

            If wdobj IsNot Nothing Then

                Try
                    collector = Me.Context.SiteConnection.iwv
                    siteUrl = SiteUrlResolver.GetSiteUrl(Me.Context.SiteUrl, Me.Context.SiteConnection)
                    collector.RemoveRoleDefinition(siteUrl, wdobj.Name)
                    removed = True

                Catch ex As Exception
                    removed = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hxd, ResourceStrings.hxj, ex.Message)
                    msg = ex.Message
                End Try

            End If

            Return removed
        End Function


        Public Sub AddRoleDefinition(ByVal rdobj As RoleDefinitionItem)
            InnerList.Add(rdobj)
        End Sub

        Public Sub RemoveByName(ByVal name As String)

            Try

                ' Exit For is required because removing from the list invalidates the For Each
                ' enumerator, and a further step would throw. Only the first item with the name is
                ' removed.
                For Each definition As RoleDefinitionItem In InnerList
                    If definition.Name = name Then
                        InnerList.Remove(definition)
                        Exit For
                    End If

                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hxh, ResourceStrings.hxi, ex.Message)
            End Try

        End Sub

        Public Sub UpdateRole(ByVal role As RoleDefinitionItem, ByRef msg As String)

            Try

                Dim collector As ListCollector
                Dim siteUrl As String = String.Empty
                msg = String.Empty
                collector = Me.Context.SiteConnection.iwv
                siteUrl = Me.Context.ResolvedUrl
                ' An item built from a RoleDefinition still has the default BasePermission, which
                ' is what gets sent here.
                collector.EnsureRoleDefinition(siteUrl, role.Name, role.Description, role.BasePermission)
            Catch ex As Exception

                ' The message is built as resource prefix + role name + separator + exception
                ' text, and it is also passed to the log.
                msg = ResourceStrings.hxf & role.Name & ResourceStrings.egb & ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hxd, ResourceStrings.Ћ, msg, ex.Message)
            End Try

        End Sub

        Public Sub UpdateRole(ByVal rdname As String, ByVal rddesc As String, ByVal rdpvmk As SPBasePermission, ByRef msg As String)

            Try
                Dim collector As ListCollector
                Dim siteUrl As String = String.Empty
                msg = String.Empty
                collector = Me.Context.SiteConnection.iwv
                siteUrl = Me.Context.ResolvedUrl
                collector.EnsureRoleDefinition(siteUrl, rdname, rddesc, rdpvmk)
            Catch ex As Exception
                msg = ResourceStrings.hxf & rdname & ResourceStrings.egb & ex.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hxd, ResourceStrings.hxg, msg, ex.Message)
            End Try

        End Sub

        Public Sub DeleteRole(ByVal rdobj As RoleDefinitionItem, ByRef msg As String)

            Context.SiteConnection.iwu.ul(Context, rdobj, msg)

        End Sub


        Public Sub SetBasePermissions(ByVal oldrdname As String, ByVal newrdname As String, ByVal newpvmk As SPBasePermission, ByRef msg As String)

            Dim collector As ListCollector
            Dim siteUrl As String
            Dim lastError As Exception

            Try

                siteUrl = String.Empty

                msg = String.Empty
                collector = Me.Context.SiteConnection.iwv
                siteUrl = Me.Context.ResolvedUrl
                ' The old name is passed twice, followed by the new name and the new mask.
                collector.UpdateRoleDefinition(siteUrl, oldrdname, oldrdname, newrdname, newpvmk)
            Catch lastError

                msg = ResourceStrings.hxc & oldrdname & ResourceStrings.egb & lastError.Message
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hxd, ResourceStrings.hxe, msg, lastError.Message)
            End Try

        End Sub

        Public Sub ApplyRole(ByVal role As RoleDefinitionItem, ByRef msg As String)
            Context.SiteConnection.iwu.suDFqZ(Context, role, msg)
        End Sub

        ''' <summary>
        ''' DirectCast throws out of this method if the result is not a RoleAssignmentInfo. Each new
        ''' item may start its own member-collection request on SharePoint2003-family webs.
        ''' </summary>
        Public Sub OnCollect(ByVal result As CollectResult2) Implements ICollectTarget.OnCollect

            InnerList.Add(New RoleDefinitionItem(_context, DirectCast(result, RoleAssignmentInfo)))

        End Sub

        Public ReadOnly Property Family() As SPVersionFamily Implements ICollectTarget.Family
            Get
                ' The family is read from the context on every access, unlike
                ' RoleDefinitionCollector, which snapshots it when created.
                Return _context.Version.jkm
            End Get
        End Property

        Public ReadOnly Property Url() As String Implements ICollectTarget.Url
            Get
                ' Reports SiteUrl, not the ResolvedUrl that the update methods send requests to.
                Return _context.SiteUrl
            End Get
        End Property

        Public Sub OnPrepareCollect(ByVal total As Integer) Implements ICollectTarget.OnPrepareCollect
        End Sub


        Public Sub OnEndCollect() Implements ICollectTarget.OnEndCollect
        End Sub

        Protected Sub DisposeResources(ByVal disposing As Boolean)
            If Not _disposed Then

            End If
            _disposed = True
        End Sub


        Public Sub Dispose() Implements IDisposable.Dispose
            DisposeResources(True)
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
