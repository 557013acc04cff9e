' Defines completion arguments for four asynchronous version-history calls: listing, restoring,
' deleting one and deleting all versions. Each keeps the proxy's results array and returns slot 0
' as an XmlNode. Each calls RaiseExceptionIfNecessary first, so a failed or cancelled call throws
' instead of returning a value.
#Region "Imports"

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.VersionManagement.Proxy

#End Region

Namespace Pelvera.SharePoint.Remoting.VersionManagement

	''' <summary>
	''' Result returns the XmlNode at index 0 as stored; a Nothing there comes back as Nothing.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetVersionsCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				' Throws InvalidCastException if slot 0 holds anything that is not an XmlNode or a
				' derived type.
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

	''' <summary>
	''' The restore result is also reported as an XmlNode, so callers read outcome details from the
	''' node rather than from a typed value.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class RestoreVersionCompletedEventArgs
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
	''' Single-version delete; a cancelled call makes Result throw InvalidOperationException.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class DeleteVersionCompletedEventArgs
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
	''' Delete-all result at index 0; only the array reference is stored, so its contents are read
	''' when Result is called, not at construction.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class DeleteAllVersionsCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				' Rechecked on each read; Error and Cancelled never change after construction, so
				' the outcome is the same every time.
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

End Namespace
