' Defines three named values serialized by XmlSerializer under the SharePoint SOAP namespace, and
' each member's name is its XML text, so renaming one breaks matching.
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.AuthenticationManagement
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum LoginErrorCode

        NoError

        NotInFormsAuthenticationMode

        PasswordNotMatch
    End Enum

End Namespace
