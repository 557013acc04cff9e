' Provides the completion arguments for four asynchronous search-service calls, each wrapping the
' results array handed over by the proxy. Three expose a string at index 0 and one exposes a
' DataSet there. Every getter calls RaiseExceptionIfNecessary before indexing, so errors and
' cancellations throw on read.
#Region "Imports"

Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.StandardSearchManagement.Proxy

#End Region

Namespace Pelvera.SharePoint.Remoting.StandardSearchManagement

	''' <summary>
	''' The string at index 0 is handed back unparsed; nothing here interprets its content.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.ComponentModel.DesignerCategory("code")>
	Public Class QueryCompletedEventArgs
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
	''' Returns the DataSet object stored in slot 0 itself, so edits made by one reader are visible
	''' to the next. CType throws InvalidCastException for any other type and passes Nothing
	''' through.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class QueryExCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Data.DataSet
			Get
				' Throws before the cast when Error is set or the call was cancelled, so the
				' DataSet is only read from a finished call.
				Me.RaiseExceptionIfNecessary()
				Return CType(Me.results(0), System.Data.DataSet)
			End Get
		End Property
	End Class

	''' <summary>
	''' Friend constructor: only the assembly builds these, with the results array it received for
	''' the call.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class RegistrationCompletedEventArgs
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

	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.ComponentModel.DesignerCategory("code")>
	Public Class StatusCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		''' <summary>
		''' Stores the array reference as given; a Nothing array only causes a failure once Result
		''' is read on a successful call.
		''' </summary>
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

End Namespace
