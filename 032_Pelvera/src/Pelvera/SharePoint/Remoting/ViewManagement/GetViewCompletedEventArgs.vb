' Carries the outcome of the asynchronous get-view call. The proxy's results array is kept as
' given, and Result returns slot 0 as an XmlNode after RaiseExceptionIfNecessary throws for an
' error or cancellation.
#Region "Imports"

Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.ViewManagement.Proxy

#End Region

Namespace Pelvera.SharePoint.Remoting.ViewManagement

	<System.ComponentModel.DesignerCategory("code")>
	<System.CodeDom.Compiler.GeneratedCode("System.Web.Services", "4.0.30319.1")>
	<System.Diagnostics.DebuggerStepThrough()>
	Public Class GetViewCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As System.Xml.XmlNode
			Get
				Me.RaiseExceptionIfNecessary()
				' A wrong type in slot 0 throws InvalidCastException; Nothing comes back as
				' Nothing.
				Return CType(Me.results(0), System.Xml.XmlNode)
			End Get
		End Property
	End Class

End Namespace
