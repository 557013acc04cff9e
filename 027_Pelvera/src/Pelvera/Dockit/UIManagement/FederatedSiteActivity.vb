Namespace Pelvera.Dockit.UIManagement
''' <summary>
''' Serialized by data contract, so only the DataMember properties are stored, each under its
''' property name.
''' </summary>
<Runtime.Serialization.DataContract()> _
Public Class FederatedSiteActivity
    ''' <summary>
    ''' Get or set the VerifiedTimeUtc
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Property VerifiedTimeUtc As Date

    ''' <summary>
    ''' Get or set the IsActive
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Property IsActive As SiteStatus

    ''' <summary>
    ''' Get or set the Login URL.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Property LoginUrl As String
End Class

End Namespace
