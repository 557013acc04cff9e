' Supplies completion arguments for four asynchronous taxonomy calls, each keeping the proxy's
' results array and reading typed values from fixed slots. Only the term-set call exposes two
' values, at index 0 and index 1; the rest expose one string at index 0. Every getter checks
' RaiseExceptionIfNecessary first.
#Region "Imports"

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.TaxonomyManagement.Proxy

#End Region

Namespace Pelvera.SharePoint.Remoting.TaxonomyManagement

	''' <summary>
	''' Two-slot layout: Result reads index 0 and serverTermSetTimeStampXml reads index 1, both as
	''' strings. An array shorter than two throws IndexOutOfRangeException only on the second
	''' property.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetTermSetsCompletedEventArgs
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

		Public ReadOnly Property serverTermSetTimeStampXml() As String
			Get
				' Rechecked separately because either property may be read on its own, so both
				' throw the same error for a failed call.
				Me.RaiseExceptionIfNecessary()
				' A Nothing in slot 1 comes back as Nothing, which CType to String allows.
				Return CType(Me.results(1), String)
			End Get
		End Property
	End Class

	<System.Diagnostics.DebuggerStepThrough()>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetTermsByLabelCompletedEventArgs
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
	''' One-slot layout; the string returned at index 0 is passed through without parsing.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class AddTermsCompletedEventArgs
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
	''' Same one-slot string layout as the other single-result classes here, read only after the
	''' error check.
	''' </summary>
	<System.ComponentModel.DesignerCategory("code")>
	<System.Diagnostics.DebuggerStepThrough()>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	Public Class GetKeywordTermsByGuidsCompletedEventArgs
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

End Namespace
