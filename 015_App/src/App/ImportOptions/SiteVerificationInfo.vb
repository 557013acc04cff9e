' Holds a serializable data-contract record of a site's verification time in UTC, its status value
' and its login URL.
Imports System.Runtime.Serialization

Namespace App.ImportOptions

<DataContract()> _
Public Class SiteVerificationInfo

    <DataMember()> _
    Public Property VerifiedTimeUtc As DateTime

    <DataMember()> _
    Public Property IsActive As Pelvera.SPListX.UIManagement.SiteStatus

    <DataMember()> _
    Public Property LoginUrl As String

End Class
End Namespace
