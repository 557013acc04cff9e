' Carries a federated site's last verified time in UTC, its status and its login URL as a data
' contract.
Imports System.Web.Services
Imports Pelvera.XPlica
Imports Pelvera.XPlica.UIManagement.Wizards
Imports Pelvera.Dockit.UIManagement
Imports System.Runtime.Serialization

Namespace Pelvera.XPlica.UIManagement

    <DataContract()>
    Public Class FederatedSiteActivity
        <DataMember()>
        Public Property VerifiedTimeUtc As Date

        <DataMember()>
        Public Property IsActive As SiteStatus

        <DataMember()>
        Public Property LoginUrl As String

    End Class

End Namespace
