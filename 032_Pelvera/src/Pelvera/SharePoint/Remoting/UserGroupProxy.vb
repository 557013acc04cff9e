' SOAP proxy of SharePoint's UserGroup web service (/_vti_bin/UserGroup.asmx), the client side
' that the files call and do not hold, in the form of the other proxies of this folder.
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace Pelvera.SharePoint.Remoting.UserGroupManagement

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="UserGroupSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/directory/")>
    Public Class UserGroup
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration

        Private includeFormsAuthAcceptedHeaderField As Boolean

        Public Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Function GetWebRequest(ByVal uri As System.Uri) As System.Net.WebRequest
            Dim request As System.Net.WebRequest = MyBase.GetWebRequest(uri)
            request.Headers.Add("X-FORMS_BASED_AUTH_ACCEPTED", If(Me.includeFormsAuthAcceptedHeaderField, "t", "f"))
            Return request
        End Function

        Public WriteOnly Property IncludeFormsAuthAcceptedHeader() As Boolean Implements Pelvera.SharePoint.Remoting.RequestManagement.IHttpWebRequestConfiguration.IncludeFormsAuthAcceptedHeader
            Set(ByVal value As Boolean)
                Me.includeFormsAuthAcceptedHeaderField = value
            End Set
        End Property
        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub AddGroup(ByVal groupName As String, ByVal ownerIdentifier As String, ByVal ownerType As String, ByVal defaultUserLoginName As String, ByVal description As String)
            Me.Invoke("AddGroup", New Object() {groupName, ownerIdentifier, ownerType, defaultUserLoginName, description})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/UpdateGroupInfo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub UpdateGroupInfo(ByVal oldGroupName As String, ByVal groupName As String, ByVal ownerIdentifier As String, ByVal ownerType As String, ByVal description As String)
            Me.Invoke("UpdateGroupInfo", New Object() {oldGroupName, groupName, ownerIdentifier, ownerType, description})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/RemoveGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub RemoveGroup(ByVal groupName As String)
            Me.Invoke("RemoveGroup", New Object() {groupName})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddGroupToRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub AddGroupToRole(ByVal roleName As String, ByVal groupName As String)
            Me.Invoke("AddGroupToRole", New Object() {roleName, groupName})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/RemoveGroupFromRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub RemoveGroupFromRole(ByVal roleName As String, ByVal groupName As String)
            Me.Invoke("RemoveGroupFromRole", New Object() {roleName, groupName})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddRoleDef", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub AddRoleDef(ByVal roleName As String, ByVal description As String, ByVal permissionMask As ULong)
            Me.Invoke("AddRoleDef", New Object() {roleName, description, permissionMask})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/UpdateRoleDefInfo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub UpdateRoleDefInfo(ByVal oldRoleName As String, ByVal roleName As String, ByVal description As String, ByVal permissionMask As ULong)
            Me.Invoke("UpdateRoleDefInfo", New Object() {oldRoleName, roleName, description, permissionMask})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/RemoveRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub RemoveRole(ByVal roleName As String)
            Me.Invoke("RemoveRole", New Object() {roleName})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddUserCollectionToGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub AddUserCollectionToGroup(ByVal groupName As String, ByVal usersInfoXml As System.Xml.XmlNode)
            Me.Invoke("AddUserCollectionToGroup", New Object() {groupName, usersInfoXml})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/RemoveUserCollectionFromGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub RemoveUserCollectionFromGroup(ByVal groupName As String, ByVal userLoginNamesXml As System.Xml.XmlNode)
            Me.Invoke("RemoveUserCollectionFromGroup", New Object() {groupName, userLoginNamesXml})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddUserCollectionToRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub AddUserCollectionToRole(ByVal roleName As String, ByVal usersInfoXml As System.Xml.XmlNode)
            Me.Invoke("AddUserCollectionToRole", New Object() {roleName, usersInfoXml})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddUserToRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub AddUserToRole(ByVal roleName As String, ByVal userName As String, ByVal userLoginName As String, ByVal userEmail As String, ByVal userNotes As String)
            Me.Invoke("AddUserToRole", New Object() {roleName, userName, userLoginName, userEmail, userNotes})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/RemoveUserFromRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub RemoveUserFromRole(ByVal roleName As String, ByVal userLoginName As String)
            Me.Invoke("RemoveUserFromRole", New Object() {roleName, userLoginName})
        End Sub

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleCollectionFromWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetRoleCollectionFromWeb() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRoleCollectionFromWeb", New Object(-1) {})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleCollectionFromGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetRoleCollectionFromGroup(ByVal groupName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRoleCollectionFromGroup", New Object() {groupName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleCollectionFromUser", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetRoleCollectionFromUser(ByVal userLoginName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRoleCollectionFromUser", New Object() {userLoginName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRoleInfo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetRoleInfo(ByVal roleName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRoleInfo", New Object() {roleName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRolesAndPermissionsForSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetRolesAndPermissionsForSite() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRolesAndPermissionsForSite", New Object(-1) {})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetRolesAndPermissionsForCurrentUser", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetRolesAndPermissionsForCurrentUser() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetRolesAndPermissionsForCurrentUser", New Object(-1) {})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetUserCollectionFromSite() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromSite", New Object(-1) {})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetUserCollectionFromWeb() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromWeb", New Object(-1) {})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetAllUserCollectionFromWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetAllUserCollectionFromWeb() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetAllUserCollectionFromWeb", New Object(-1) {})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetUserCollectionFromGroup(ByVal groupName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromGroup", New Object() {groupName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserCollectionFromRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetUserCollectionFromRole(ByVal roleName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserCollectionFromRole", New Object() {roleName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserInfo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetUserInfo(ByVal userLoginName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserInfo", New Object() {userLoginName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromSite", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetGroupCollectionFromSite() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetGroupCollectionFromSite", New Object(-1) {})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromWeb", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetGroupCollectionFromWeb() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetGroupCollectionFromWeb", New Object(-1) {})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromRole", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetGroupCollectionFromRole(ByVal roleName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetGroupCollectionFromRole", New Object() {roleName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupCollectionFromUser", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetGroupCollectionFromUser(ByVal userLoginName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetGroupCollectionFromUser", New Object() {userLoginName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetGroupInfo", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetGroupInfo(ByVal groupName As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetGroupInfo", New Object() {groupName})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/GetUserLoginFromEmail", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetUserLoginFromEmail(ByVal emailXml As System.Xml.XmlNode) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetUserLoginFromEmail", New Object() {emailXml})
            Return CType(results(0), System.Xml.XmlNode)
        End Function

        <SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/directory/AddUserToGroup", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/directory/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub AddUserToGroup(ByVal groupName As String, ByVal userName As String, ByVal userLoginName As String, ByVal userEmail As String, ByVal userNotes As String)
            Me.Invoke("AddUserToGroup", New Object() {groupName, userName, userLoginName, userEmail, userNotes})
        End Sub

    End Class

End Namespace
