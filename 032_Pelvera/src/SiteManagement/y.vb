' Provides small principal types and collections for a SharePoint web. PrincipalCollection wraps
' CollectionBase with friend add and remove of PrincipalId items. GroupAddRequests extends it to
' send a group-add request through the web's legacy collector. PrincipalId carries an integer id,
' NamedPrincipal adds a name and a web, and DisposableCollection pairs a collection with a
' role-inheritance manager and a disposed flag.
Imports Pelvera.SharePoint.Remoting.Schema
Imports App.SharePointSync

Namespace SiteManagement

    Public Class GroupAddRequests
        Inherits PrincipalCollection

#Region "Private Variables"

        Private m_dsMgr As ListCollector

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The collector is taken from the web's service once, at construction, and reused for
        ''' every request.
        ''' </summary>
        Friend Sub New(ByVal web As SharePointWeb)
            MyBase.New(web)
            ' Get services interface.
            m_dsMgr = Me._context.Service.LegacyCollector

        End Sub

#End Region

#Region "Property"

        Public ReadOnly Property Context() As SharePointWeb
            Get
                Return Me._context
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Builds one XGroupAdd from the group name, role, the principal's id and the user's
        ''' IsSiteOwner flag, and sends it for the web's site URL. Nothing is added to the inner
        ''' list.
        ''' </summary>
        Public Sub AddGroupMember(ByVal shrGroup As String, ByVal group As PrincipalId, ByVal user As SiteUser, ByVal role As String)
            m_dsMgr.CreateGroup(Me._context.SiteUrl, New XGroupAdd(shrGroup, role, group.Id, user.IsSiteOwner))
        End Sub

#End Region

    End Class

    Public Class PrincipalCollection
        Inherits CollectionBase

        Protected _context As SharePointWeb = Nothing

        Friend Sub New(ByVal web As SharePointWeb)
            Me._context = web

        End Sub

        ''' <summary>
        ''' No duplicate or null checks, so the same item can be added twice.
        ''' </summary>
        Protected Friend Sub AddItem(ByVal itmBase As PrincipalId)
            Me.InnerList.Add(itmBase)
        End Sub

        ''' <summary>
        ''' Removes the first matching entry and does nothing if none matches.
        ''' </summary>
        Protected Friend Sub RemoveItem(ByVal itmBase As PrincipalId)
            Me.InnerList.Remove(itmBase)
        End Sub

    End Class

    Public Class PrincipalId
        Public Id As Int32

        Friend Sub New(ByVal id As Int32)
            Me.Id = id
        End Sub

        ''' <summary>
        ''' Only the id is taken from the binding.
        ''' </summary>
        Friend Sub New(ByVal item As RoleBinding)
            Me.Id = item.Id

        End Sub

    End Class

    Public Class NamedPrincipal
        Inherits PrincipalId

        Private m_name As String
        Private m_web As SharePointWeb

        Friend Sub New(ByVal name As String, ByVal iId As Integer, ByVal web As SharePointWeb)
            MyBase.New(iId)
            Me.m_name = name
            Me.m_web = web

        End Sub

#Region "Properties"

        Public ReadOnly Property Name() As String
            Get
                Return Me.m_name
            End Get
        End Property

        Public ReadOnly Property Context() As SharePointWeb
            Get
                Return m_web
            End Get
        End Property

#End Region

    End Class

    Public Class DisposableCollection
        Inherits CollectionBase
        Implements IDisposable

        Private m_dsMgr As IRoleInheritance = Nothing
        Private disposed As Boolean = False

        Friend Sub New(ByVal managementServicesMngr As IRoleInheritance)
            Me.m_dsMgr = managementServicesMngr

        End Sub

        ''' <summary>
        ''' Only records that disposal happened; the guard has no body, so repeated calls simply set
        ''' the flag again.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposed Then

            End If
            Me.disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Suppresses finalization after disposing, following the standard Dispose pattern.
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
