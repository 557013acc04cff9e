' Carries the result of an asynchronous permission-collection request. Result rethrows any stored
' error or cancellation through the base class, then returns slot 0 of the stored array as an
' XmlNode.
Namespace Pelvera.SharePoint.Remoting.PermissionManagement

    <System.ComponentModel.DesignerCategoryAttribute("code"), System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Class GetPermissionCollectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                Me.RaiseExceptionIfNecessary()
                ' Only slot 0 is read. A Nothing array raises NullReferenceException, and a value
                ' that is not an XmlNode raises InvalidCastException.
                Return CType(Me.results(0), System.Xml.XmlNode)
            End Get
        End Property
    End Class
End Namespace
