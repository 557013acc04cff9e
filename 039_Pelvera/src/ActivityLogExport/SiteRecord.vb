' Holds one site's verification time in UTC, its status and its login URL as a serializable
' data-contract record.
Imports System.Runtime.Serialization

Namespace ActivityLogExport
<DataContract()> _
Public Class SiteRecord

    <DataMember()> _
    Public Property VerifiedTimeUtc As DateTime

    <DataMember()> _
    Public Property Status As Pelvera.XPlica.UIManagement.SiteStatus

    <DataMember()> _
    Public Property LoginUrl As String

End Class
End Namespace
