' Collects the completion arguments for the asynchronous calls of a user-and-group SOAP client,
' covering users, groups, roles, login lookup by e-mail and role-and-permission queries. Every
' class follows the same pattern: the proxy passes its results array, the error, the cancel flag
' and the user state to a Friend constructor, and Result returns slot 0 cast to XmlNode. Each
' getter calls RaiseExceptionIfNecessary before touching the array. A caller must therefore either
' handle the thrown exception or check Error and Cancelled before reading Result.
#Region "Imports"

Imports System.Xml
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web.Compilation
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.UserGroupManagement.Proxy

#End Region

Namespace Pelvera.SharePoint.Remoting.UserGroupManagement

	''' <summary>
	''' Result hands back the XmlNode at index 0 as the same object on every read, so a caller that
	''' edits it changes what later reads see.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetUserCollectionFromSiteCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		''' <summary>
		''' Set once by the constructor and never reassigned in this class.
		''' </summary>
		Private results() As Object

		''' <summary>
		''' The base constructor records exception, cancelled and userState; userState is the token
		''' the caller passed when starting the call, which lets one handler tell concurrent calls
		''' apart.
		''' </summary>
		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				' CType performs a checked reference conversion: an XmlElement or XmlDocument
				' passes because both derive from XmlNode, while a string in the slot throws.
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Single XmlNode at index 0 for the web-level user list; nothing here copies or parses the
	''' node.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetUserCollectionFromWebCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			' Only the reference is stored, so the proxy must not reuse or clear the array after
			' raising the completed event.
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same shape as the other user-collection classes: one slot, read as XmlNode after the error
	''' check.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetAllUserCollectionFromWebCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				' Throws InvalidOperationException for a cancelled call, or a
				' TargetInvocationException whose InnerException is the call's error, instead of
				' returning a node.
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Result for the group-membership user query; the XmlNode cast throws InvalidCastException if
	''' slot 0 holds any other type.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetUserCollectionFromGroupCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Completion arguments for the role-based user query; a Nothing in slot 0 is returned as
	''' Nothing, so callers should not assume a node.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetUserCollectionFromRoleCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				' Called on every read, not cached, so Result always reflects the Error and
				' Cancelled state given to the constructor.
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Wraps the result of the general user-collection call; the same check-then-index order
	''' applies and must be kept if more slots are added.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetUserCollectionCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Holds the single-user lookup result at index 0 as an XmlNode; a call that completed normally
	''' but returned no node yields Nothing here, not an exception.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetUserInfoCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				' If the proxy fills slot 0 with Nothing, this returns Nothing rather than
				' throwing.
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' First of the group-query classes; each reads only index 0, so any extra values the proxy
	''' places in the array are ignored.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.ComponentModel.DesignerCategory("code")>
	Public Class GetGroupCollectionFromSiteCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Web-scoped group list; reading Result after a cancelled call throws rather than returning
	''' whatever the array holds.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetGroupCollectionFromWebCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				' Indexing a Nothing results array throws NullReferenceException; the preceding
				' check prevents that only when the call failed or was cancelled.
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Group list for a role; the constructor is Friend, so code outside the assembly cannot create
	''' instances.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	Public Class GetGroupCollectionFromRoleCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Result of the group-from-user call, as one XmlNode at index 0, read after the error check.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetGroupCollectionFromUserCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' General group-collection result; the node is returned as the proxy stored it, with no
	''' validation of its shape.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetGroupCollectionCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Single-group lookup result at index 0, retrieved with the same check-then-cast order as the
	''' collection classes.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetGroupInfoCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				' No caching: the cast runs each time Result is read, which is cheap for a
				' reference conversion.
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Role classes start here and keep the same one-slot XmlNode layout as the user and group
	''' classes.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	Public Class GetRoleCollectionFromWebCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Role list for a group; the cast at index 0 is the only place a wrong result type would show
	''' up, as InvalidCastException.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetRoleCollectionFromGroupCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Role list for a user; repeated reads each rerun RaiseExceptionIfNecessary and return the
	''' same node.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetRoleCollectionFromUserCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' General role-collection result from slot 0; an empty results array would throw
	''' IndexOutOfRangeException here even on success.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	Public Class GetRoleCollectionCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Single-role lookup, read as XmlNode at index 0 after the error check.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetRoleInfoCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Result of looking up logins by e-mail, kept as the raw XmlNode from slot 0 with no
	''' conversion to strings.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetUserLoginFromEmailCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Roles and permissions of the calling user as one XmlNode; as with every class here, Error
	''' and Cancelled can be checked first to avoid the exception Result would throw.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetRolesAndPermissionsForCurrentUserCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' Site-wide roles and permissions at index 0; the last of the single-slot XmlNode classes in
	''' this file.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetRolesAndPermissionsForSiteCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				' Returns the node object itself; callers that need an independent copy can call
				' CloneNode on it.
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

End Namespace
