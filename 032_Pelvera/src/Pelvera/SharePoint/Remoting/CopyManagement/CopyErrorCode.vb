Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.CopyManagement
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18058"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum CopyErrorCode

        '''<remarks/>
        Success

        '''<remarks/>
        DestinationInvalid

        '''<remarks/>
        DestinationMWS

        '''<remarks/>
        SourceInvalid

        '''<remarks/>
        DestinationCheckedOut

        '''<remarks/>
        InvalidUrl

        '''<remarks/>
        Unknown
    End Enum

End Namespace
