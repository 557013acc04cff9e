Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.AuthenticationManagement
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum AuthenticationMode

        '''<remarks/>
        None

        '''<remarks/>
        Windows

        '''<remarks/>
        Passport

        '''<remarks/>
        Forms
    End Enum

End Namespace
