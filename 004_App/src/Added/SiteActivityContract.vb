' Members of the site-activity service that its file calls and no file holds (missing from the first commit).
' Its WCF contract is 027's ActivityExport.ISiteActivityService, with 027's FederatedSiteActivity and SiteStatus
' as the entry it keeps per site.
Namespace App.SiteActivity

    ''' <summary>The service's log writer: the helper's error log.</summary>
    Friend NotInheritable Class Logger
        Public Shared Function GetInstance() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function
    End Class

    Partial Public Class SiteActivityService
        ''' <summary>Iterations of the key derivation for the sign-in key (the value is not known from the first commit).</summary>
        Private Const DefaultIterations As Integer = 2
    End Class

End Namespace
