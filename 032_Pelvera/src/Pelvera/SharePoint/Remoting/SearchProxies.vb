' SOAP proxies of SharePoint's search web service (/_vti_bin/search.asmx), standard and
' enterprise, the client side that the files call and do not hold.
Imports System.Web.Services.Protocols

Namespace Pelvera.SharePoint.Remoting.EnterpriseSearchManagement

    Public Delegate Sub QueryCompletedEventHandler(ByVal sender As Object, ByVal e As QueryCompletedEventArgs)

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="QueryServiceSoap", [Namespace]:="urn:Microsoft.Search")>
    Public Class QueryService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private QueryOperationCompleted As System.Threading.SendOrPostCallback

        Public Event QueryCompleted As QueryCompletedEventHandler

        Public Sub New()
            MyBase.New()
        End Sub

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/Query", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Query(ByVal queryXml As String) As String
            Dim results() As Object = Me.Invoke("Query", New Object() {queryXml})
            Return CType(results(0), String)
        End Function

        Public Overloads Sub QueryAsync(ByVal queryXml As String)
            Me.QueryAsync(queryXml, Nothing)
        End Sub

        Public Overloads Sub QueryAsync(ByVal queryXml As String, ByVal userState As Object)
            If (Me.QueryOperationCompleted Is Nothing) Then
                Me.QueryOperationCompleted = AddressOf Me.OnQueryOperationCompleted
            End If
            Me.InvokeAsync("Query", New Object() {queryXml}, Me.QueryOperationCompleted, userState)
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Sub OnQueryOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As InvokeCompletedEventArgs = CType(arg, InvokeCompletedEventArgs)
            RaiseEvent QueryCompleted(Me, New QueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/QueryEx", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function QueryEx(ByVal queryXml As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("QueryEx", New Object() {queryXml})
            Return CType(results(0), System.Data.DataSet)
        End Function

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/Registration", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Registration(ByVal registrationXml As String) As String
            Dim results() As Object = Me.Invoke("Registration", New Object() {registrationXml})
            Return CType(results(0), String)
        End Function

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/Status", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Status() As String
            Dim results() As Object = Me.Invoke("Status", New Object(-1) {})
            Return CType(results(0), String)
        End Function

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/GetSearchMetadata", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetSearchMetadata() As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetSearchMetadata", New Object(-1) {})
            Return CType(results(0), System.Data.DataSet)
        End Function

    End Class

End Namespace

Namespace Pelvera.SharePoint.Remoting.StandardSearchManagement

    Public Delegate Sub QueryCompletedEventHandler(ByVal sender As Object, ByVal e As QueryCompletedEventArgs)

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="QueryServiceSoap", [Namespace]:="urn:Microsoft.Search")>
    Public Class QueryService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private QueryOperationCompleted As System.Threading.SendOrPostCallback

        Public Event QueryCompleted As QueryCompletedEventHandler

        Public Sub New()
            MyBase.New()
        End Sub

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/Query", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Query(ByVal queryXml As String) As String
            Dim results() As Object = Me.Invoke("Query", New Object() {queryXml})
            Return CType(results(0), String)
        End Function

        Public Overloads Sub QueryAsync(ByVal queryXml As String)
            Me.QueryAsync(queryXml, Nothing)
        End Sub

        Public Overloads Sub QueryAsync(ByVal queryXml As String, ByVal userState As Object)
            If (Me.QueryOperationCompleted Is Nothing) Then
                Me.QueryOperationCompleted = AddressOf Me.OnQueryOperationCompleted
            End If
            Me.InvokeAsync("Query", New Object() {queryXml}, Me.QueryOperationCompleted, userState)
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Sub OnQueryOperationCompleted(ByVal arg As Object)
            Dim invokeArgs As InvokeCompletedEventArgs = CType(arg, InvokeCompletedEventArgs)
            RaiseEvent QueryCompleted(Me, New QueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End Sub

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/QueryEx", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function QueryEx(ByVal queryXml As String) As System.Data.DataSet
            Dim results() As Object = Me.Invoke("QueryEx", New Object() {queryXml})
            Return CType(results(0), System.Data.DataSet)
        End Function

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/Registration", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Registration(ByVal registrationXml As String) As String
            Dim results() As Object = Me.Invoke("Registration", New Object() {registrationXml})
            Return CType(results(0), String)
        End Function

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/Status", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function Status() As String
            Dim results() As Object = Me.Invoke("Status", New Object(-1) {})
            Return CType(results(0), String)
        End Function

        <SoapDocumentMethodAttribute("urn:Microsoft.Search/GetSearchMetadata", RequestNamespace:="urn:Microsoft.Search", ResponseNamespace:="urn:Microsoft.Search", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetSearchMetadata() As System.Data.DataSet
            Dim results() As Object = Me.Invoke("GetSearchMetadata", New Object(-1) {})
            Return CType(results(0), System.Data.DataSet)
        End Function

    End Class

End Namespace
