Imports System.Runtime.Serialization

Namespace Pelvera.SPListX.UIManagement

    ''' <summary>
    ''' Status of a SharePoint site as the site verification (SiteVerificationInfo.IsActive) records it.
    ''' </summary>
    <DataContract()>
    Public Enum SiteStatus
        <EnumMember()>
        NotYetVerified
        <EnumMember()>
        PersistentConnectivity
        <EnumMember()>
        Inactive
    End Enum

    ''' <summary>
    ''' What the settings copier dialog asks to do with the settings of the old data folder.
    ''' </summary>
    Public Enum SettingsCopierConfirmationType
        LeaveAsIs
        CopySettings
        MoveSettings
    End Enum

End Namespace

Namespace Pelvera.SPListX.UIManagement.Common

    ''' <summary>
    ''' Which proxy the HTTP requests go through (HttpProxySettings.Kind).
    ''' </summary>
    Public Enum ProxyKind
        DoNotUseProxy
        UseBrowserSettings
        UseCustom
    End Enum

    ''' <summary>
    ''' Which credentials the proxy is given (HttpProxySettings.CredentialKind).
    ''' </summary>
    Public Enum ProxyCredentialKind
        UseDefaultNetworkCredentialCache
        UseProfile
    End Enum

End Namespace

Namespace Pelvera.SPListX.Exporting.Model

    ''' <summary>
    ''' Where a field of an export rule comes from.
    ''' </summary>
    Public Enum FieldComeFrom
        MetadataFile = 0
        SharePointSystemFields = 1
        UserDefinedFields = 2
    End Enum

    ''' <summary>
    ''' Where a property of a search or export rule comes from.
    ''' </summary>
    Public Enum PropertyComeFrom
        SharePointSystemFields = 0
        UserDefinedFields
        MetadataColumn
        SharePointProperty
    End Enum

End Namespace
