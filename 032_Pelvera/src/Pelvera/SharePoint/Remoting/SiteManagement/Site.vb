' Holds the data types a site-management SOAP client uses. Template maps one site template onto
' XML attributes in the SharePoint soap namespace, and four event-argument classes carry the
' outcome of asynchronous calls. Each of those classes keeps the raw results array the proxy
' passes to its Friend constructor and exposes typed views of fixed positions in it. Every typed
' getter first calls RaiseExceptionIfNecessary, so a failed or cancelled call surfaces as an
' exception on read rather than as a missing or wrong-typed value.
#Region "Imports"

Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.Security.Permissions
Imports System.Xml
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting.Utilities
Imports Pelvera.SharePoint.Remoting.Cache
Imports Pelvera.SharePoint.Remoting.Service
Imports Pelvera.SharePoint.Remoting.SiteManagement.Proxy
Imports System.Web.Compilation

#End Region

Namespace Pelvera.SharePoint.Remoting.SiteManagement

#Region "Template Class"

	''' <summary>
	''' Every property carries XmlAttribute, so a serialized template is a single element whose
	''' values are attributes, for example ID="1" Title="Team Site"; attribute names default to the
	''' property names.
	''' </summary>
	<System.Serializable()>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.0.30319.1")>
	<System.Xml.Serialization.XmlType([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>
	Public Class Template

		''' <summary>
		''' Backing fields start at the language defaults (0, Nothing or False) until the serializer
		''' or a caller sets them.
		''' </summary>
		Private idField As Integer
		Private titleField As String
		Private nameField As String
		Private isUniqueField As Boolean
		Private isHiddenField As Boolean
		Private descriptionField As String
		Private imageUrlField As String
		Private isCustomField As Boolean
		Private isSubWebOnlyField As Boolean
		Private isRootWebOnlyField As Boolean
		Private displayCategoryField As String
		Private filterCategoriesField As String
		Private hasProvisionClassField As Boolean

		''' <summary>
		''' XmlSerializer needs a public parameterless constructor to create the object before it
		''' fills in the attributes.
		''' </summary>
		<System.Diagnostics.DebuggerNonUserCode()>
		Public Sub New()
			MyBase.New()
		End Sub

		<System.Xml.Serialization.XmlAttribute()>
		Public Property ID() As Integer
			Get
				Return Me.idField
			End Get
			Set(ByVal value As Integer)
				Me.idField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property Title() As String
			Get
				Return Me.titleField
			End Get
			Set(ByVal value As String)
				Me.titleField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property Name() As String
			Get
				Return Me.nameField
			End Get
			Set(ByVal value As String)
				Me.nameField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property IsUnique() As Boolean
			Get
				Return Me.isUniqueField
			End Get
			Set(ByVal value As Boolean)
				Me.isUniqueField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property IsHidden() As Boolean
			Get
				Return Me.isHiddenField
			End Get
			Set(ByVal value As Boolean)
				Me.isHiddenField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property Description() As String
			Get
				Return Me.descriptionField
			End Get
			Set(ByVal value As String)
				Me.descriptionField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property ImageUrl() As String
			Get
				Return Me.imageUrlField
			End Get
			Set(ByVal value As String)
				Me.imageUrlField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property IsCustom() As Boolean
			Get
				Return Me.isCustomField
			End Get
			Set(ByVal value As Boolean)
				Me.isCustomField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property IsSubWebOnly() As Boolean
			Get
				Return Me.isSubWebOnlyField
			End Get
			Set(ByVal value As Boolean)
				Me.isSubWebOnlyField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property IsRootWebOnly() As Boolean
			Get
				Return Me.isRootWebOnlyField
			End Get
			Set(ByVal value As Boolean)
				Me.isRootWebOnlyField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property DisplayCategory() As String
			Get
				Return Me.displayCategoryField
			End Get
			Set(ByVal value As String)
				Me.displayCategoryField = value
			End Set
		End Property

		''' <summary>
		''' Kept as one raw string; any splitting into separate categories is left to whoever reads
		''' it.
		''' </summary>
		<System.Xml.Serialization.XmlAttribute()>
		Public Property FilterCategories() As String
			Get
				Return Me.filterCategoriesField
			End Get
			Set(ByVal value As String)
				Me.filterCategoriesField = value
			End Set
		End Property

		<System.Xml.Serialization.XmlAttribute()>
		Public Property HasProvisionClass() As Boolean
			Get
				Return Me.hasProvisionClassField
			End Get
			Set(ByVal value As Boolean)
				Me.hasProvisionClassField = value
			End Set
		End Property

	End Class

#End Region

	''' <summary>
	''' The proxy's results array for this call has two slots: index 0 is the unsigned result and
	''' index 1 is the template list.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetSiteTemplatesCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		''' <summary>
		''' Friend keeps construction inside the assembly; the base stores the error, the cancel
		''' flag and the user state that RaiseExceptionIfNecessary later checks.
		''' </summary>
		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As UInteger
			Get
				' Must stay before the index so the array is only read for a call that finished
				' normally. It throws a TargetInvocationException wrapping the error, or an
				' InvalidOperationException when the call was cancelled.
				Me.RaiseExceptionIfNecessary()
				' CType to UInteger throws InvalidCastException if slot 0 holds another type, and
				' turns Nothing into 0.
				Return CType(Me.results(0), UInteger)
			End Get
		End Property

		Public ReadOnly Property TemplateList() As Template()
			Get
				Me.RaiseExceptionIfNecessary()
				' Returns the array stored in slot 1 itself, so changes a caller makes to it are
				' seen by every later read of this property.
				Return CType(Me.results(1), Template())
			End Get
		End Property
	End Class

	''' <summary>
	''' Single-slot results: index 0 holds the string returned by the form-digest call.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetUpdatedFormDigestCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As String
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), String)
			End Get
		End Property
	End Class

	''' <summary>
	''' Index 0 holds an Integer; reading it twice rechecks the error state each time but returns
	''' the same value.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class ExportWebCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As Integer
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), Integer)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same layout as ExportWebCompletedEventArgs: one Integer at index 0, read only after the
	''' error check passes.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class ImportWebCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As Integer
			Get
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), Integer)
			End Get
		End Property
	End Class

End Namespace
