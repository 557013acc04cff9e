' The connection of the App\Export\Ui wizard's site pages (SiteCredentialPage, DestinationSitePage), another version's
' remote model that no file holds, written from those pages: SiteServices.SiteClient is 032's HttpRequestManager opened
' with the page's account and the request parity (ReferenceSelection.ContextFactory = RequestParityProvider); the site
' it opens is 032's SPWeb (SiteConnection), read through SiteUrl/VersionInfo.
Imports System.Net
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace SiteServices

    Public Class SiteClient
        Inherits HttpRequestManager

        Public Sub New(ByVal credentials As ICredentials, ByVal requestParity As String)
            MyBase.New(credentials, requestParity, StsProvider.Default, Nothing)
        End Sub

        Public Function OpenSite(ByVal url As String, ByVal fileUrl As String) As SPWeb
            Return Connect(url, fileUrl)
        End Function

    End Class

End Namespace

Namespace ReferenceSelection

    ''' <summary>The request parity the site pages open their connection with.</summary>
    Partial Public NotInheritable Class ContextFactory

        Private Sub New()
        End Sub

        Public Shared Function Create() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

        Public Shared Function GetEncoding() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

    End Class

    ''' <summary>The sites the App\Export\Ui site pages hand their navigator.</summary>
    Partial Public Interface ExportWizardContext
        Property SiteSession() As SiteConnection
        Property DestinationSession() As SiteConnection
        Property DestinationServicesInstalled() As Boolean
    End Interface

End Namespace

Partial Public Module SiteConnectionValues

    <Extension()>
    Public Function SiteUrl(ByVal web As SPWeb) As String
        Return web.Url
    End Function

    <Extension()>
    Public Function VersionInfo(ByVal web As SPWeb) As SPVersion
        Return web.Version
    End Function

End Module

Namespace App.Export.Ui

    ''' <summary>The signed-in Windows account the site pages show first (ExportWizard.SessionContext).</summary>
    Public NotInheritable Class UserSession

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property CurrentUser() As ExportWizard.SessionContext
            Get
                Return ExportWizard.SessionContext.Current
            End Get
        End Property

    End Class

End Namespace
