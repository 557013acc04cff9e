Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.AreaManagement

    '''<remarks/>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/"), _
     Serializable(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")> _
    Public Enum ListingType

        '''<remarks/>
        Keyword

        '''<remarks/>
        Site

        '''<remarks/>
        TeamSite

        '''<remarks/>
        News

        '''<remarks/>
        ExternalUrl

        '''<remarks/>
        Person
    End Enum

    '''<remarks/>
    <Serializable(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")> _
    Public Enum ListingStatus

        '''<remarks/>
        Pending

        '''<remarks/>
        Approved

        '''<remarks/>
        Rejected

        '''<remarks/>
        Archived
    End Enum
End Namespace
