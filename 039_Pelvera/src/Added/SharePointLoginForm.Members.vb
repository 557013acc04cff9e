' What the site sign-in dialog (MetadataViewer.SharePointLoginForm) calls and no file holds, written from the dialog:
'  - ResourceStrings.Strings2: the placeholder table ExportWizard.Strings2 under the global name the dialog reads it by
'    (039's own global ResourceStrings is found before 011's and 022's, which 039 also sees);
'  - the request manager of the dialog's account (siteNodeFilter) and its OpenSite (= Connect: the site's SPWeb, the
'    SiteConnection – project alias);
'  - the progress reporter's busy flag (ReportProgressChanged = the status dialog's marquee), the stored profile names
'    (CredentialStore.GetCredentialProfiles), and SiteModel's ProcessException (caught before ApplicationException;
'    the hashed namespace RemoteSiteModel is where the site pages name it; nothing throws it).
Friend NotInheritable Class ResourceStrings
    Friend NotInheritable Class Strings2
        Inherits ExportWizard.Strings2
    End Class
End Class

Namespace MetadataViewer

    Partial Public Class SharePointLoginForm

        ''' <summary>The request manager that reaches the site with the dialog's account.</summary>
        Private ReadOnly Property siteNodeFilter() As CollectionModel.NodeFilter
            Get
                Return New CollectionModel.NodeFilter(sharePointUserToken, ActivityLogExport.RemotingRequestBuilder.BuildRequestName(), authMode, ssoProvider, Me)
            End Get
        End Property

    End Class

End Namespace

Namespace CollectionModel

    Partial Public Class NodeFilter

        ''' <summary>Connects to the site (its SPWeb).</summary>
        Public Function OpenSite(ByVal url As String, ByRef errorMessage As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Pelvera.SharePoint.Remoting.SPWeb
            Return Connect(url, String.Empty, updater)
        End Function

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class ProgressReporter

        Public Sub ReportProgressChanged(ByVal busy As Boolean)
            ProgressMarquee = busy
        End Sub

    End Class

End Namespace

Namespace RemoteSiteModel

    Public Class ProcessException
        Inherits ApplicationException

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
