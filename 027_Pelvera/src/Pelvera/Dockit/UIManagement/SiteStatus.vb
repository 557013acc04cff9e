Imports System.Runtime.Serialization

Namespace Pelvera.DocKIT.UIManagement

    ''' <summary>
    '''  Specifies the status of SharePoint site within the ADSP Web service.
    ''' </summary>
    <DataContract()>
    Public Enum SiteStatus

        ''' <summary>
        ''' Status of SharePoint site is not yet verified.
        ''' </summary>
        <EnumMember()>
        NotYetVerified

        ''' <summary>
        ''' SharePoint site is active and maintains persistent connectivity to start monitoring content, calendar and permission changes.
        ''' </summary>
        <EnumMember()>
        PersistentConnectivity

        ''' <summary>
        ''' SharePoint site is inactive and no longer maintains persistent connectivity to stop monitoring content, calendar and permission changes.
        ''' </summary>
        <EnumMember()>
        Inactive

    End Enum

End Namespace
