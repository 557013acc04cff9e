' XML-serializable enums that choose whether a proxy is used and whether its credentials come from
' the default cache or a profile.
Imports System.Xml.Serialization

Namespace Pelvera.XPlica.UIManagement.Common

    <XmlType("ProxyCredentialKind")> _
    Public Enum ProxyCredentialKind
        UseDefaultNetworkCredentialCache
        UseProfile
    End Enum

    <XmlType("ProxyKind")> _
    Public Enum ProxyKind
        DoNotUseProxy
        UseBrowserSettings
        UseCustom
    End Enum

End Namespace
