' The web service check of another version (App.Levels.WebServiceVerifyForm: a site address and an account, Verify asks
' whether the XPlica services answer there – the built Dialogs.CheckWebServiceExistenceDialog does the same job with
' more rows). What it names and no file holds, written from the form:
' - App.Levels.ResourceStrings: its string table (placeholders, each member its own name; a class of the form's namespace,
'   so that the form does not read 039's global ResourceStrings);
' - r61hVZ.MVAtg: its message box caption (placeholder);
' - its connection fields ev (the request manager: SiteServices.SiteClient) and ey (the opened site: SiteConnection = 032's
'   SPWeb), declared in no half; SiteClient's open call and the site's address/version under their hashed names;
'   ReferenceSelection.ContextFactory.zy (= Create: the request parity);
' - AppHost.eWkNW (the active error log writer, as ApplicationServices.AppHost.eWkNW) and the stored profile's
'   credentials (CredentialStore.__n09be… = GetCredential) and names (__n9326… without the sort flag).
Imports System.Net
Imports System.Runtime.CompilerServices
Imports Pelvera.SharePoint.Remoting

Namespace App.Levels

    Friend NotInheritable Class ResourceStrings
        Public Shared ReadOnly Property [bbm] As String = NameOf([bbm])
        Public Shared ReadOnly Property [bcu] As String = NameOf([bcu])
        Public Shared ReadOnly Property [bcx] As String = NameOf([bcx])
        Public Shared ReadOnly Property [bfr] As String = NameOf([bfr])
        Public Shared ReadOnly Property [bfu] As String = NameOf([bfu])
        Public Shared ReadOnly Property [bfv] As String = NameOf([bfv])
        Public Shared ReadOnly Property [bfy] As String = NameOf([bfy])
        Public Shared ReadOnly Property [bfz] As String = NameOf([bfz])
        Public Shared ReadOnly Property [bgj] As String = NameOf([bgj])
        Public Shared ReadOnly Property [bgl] As String = NameOf([bgl])
        Public Shared ReadOnly Property [bgr] As String = NameOf([bgr])
        Public Shared ReadOnly Property [bgs] As String = NameOf([bgs])
        Public Shared ReadOnly Property [bgw] As String = NameOf([bgw])
        Public Shared ReadOnly Property [bgx] As String = NameOf([bgx])
        Public Shared ReadOnly Property [bgy] As String = NameOf([bgy])
        Public Shared ReadOnly Property [bgz] As String = NameOf([bgz])
        Public Shared ReadOnly Property [bmk] As String = NameOf([bmk])
        Public Shared ReadOnly Property [bmy] As String = NameOf([bmy])
        Public Shared ReadOnly Property [bwz] As String = NameOf([bwz])
        Public Shared ReadOnly Property [cxp] As String = NameOf([cxp])
        Public Shared ReadOnly Property [dgk] As String = NameOf([dgk])
        Public Shared ReadOnly Property [dln] As String = NameOf([dln])
        Public Shared ReadOnly Property [dlx] As String = NameOf([dlx])
        Public Shared ReadOnly Property [dlz] As String = NameOf([dlz])
        Public Shared ReadOnly Property [dqj] As String = NameOf([dqj])
        Public Shared ReadOnly Property [dqk] As String = NameOf([dqk])
        Public Shared ReadOnly Property [dql] As String = NameOf([dql])
        Public Shared ReadOnly Property [dqm] As String = NameOf([dqm])
        Public Shared ReadOnly Property [dqn] As String = NameOf([dqn])
        Public Shared ReadOnly Property [dqo] As String = NameOf([dqo])
        Public Shared ReadOnly Property [dqp] As String = NameOf([dqp])
        Public Shared ReadOnly Property [dqq] As String = NameOf([dqq])
        Public Shared ReadOnly Property [dqr] As String = NameOf([dqr])
        Public Shared ReadOnly Property [dqs] As String = NameOf([dqs])
        Public Shared ReadOnly Property [dqt] As String = NameOf([dqt])
        Public Shared ReadOnly Property [dqu] As String = NameOf([dqu])
        Public Shared ReadOnly Property [dqv] As String = NameOf([dqv])
        Public Shared ReadOnly Property [dqw] As String = NameOf([dqw])
        Public Shared ReadOnly Property [dqx] As String = NameOf([dqx])
        Public Shared ReadOnly Property [dqy] As String = NameOf([dqy])
        Public Shared ReadOnly Property [dqz] As String = NameOf([dqz])
        Public Shared ReadOnly Property [dra] As String = NameOf([dra])
        Public Shared ReadOnly Property [drb] As String = NameOf([drb])
        Public Shared ReadOnly Property [drc] As String = NameOf([drc])
        Public Shared ReadOnly Property [drd] As String = NameOf([drd])
        Public Shared ReadOnly Property [dre] As String = NameOf([dre])
        Public Shared ReadOnly Property [drf] As String = NameOf([drf])
        Public Shared ReadOnly Property [drg] As String = NameOf([drg])
        Public Shared ReadOnly Property [drh] As String = NameOf([drh])
        Public Shared ReadOnly Property [dri] As String = NameOf([dri])
        Public Shared ReadOnly Property [ªњ] As String = NameOf([ªњ])
        Public Shared ReadOnly Property [Κ] As String = NameOf([Κ])
        Public Shared ReadOnly Property [Ο] As String = NameOf([Ο])
        Public Shared ReadOnly Property [Σ] As String = NameOf([Σ])
        Public Shared ReadOnly Property [Ѕ] As String = NameOf([Ѕ])
        Public Shared ReadOnly Property [ґ] As String = NameOf([ґ])
    End Class

    Partial Public Class WebServiceVerifyForm

        Private ev As SiteServices.SiteClient
        Private ey As SiteConnection

    End Class

End Namespace

Namespace r61hVZ

    Friend NotInheritable Class MVAtg
        Public Shared ReadOnly Property [__n9090e6adfb0626e20f62d7f8] As String = NameOf([__n9090e6adfb0626e20f62d7f8])
    End Class

End Namespace

Namespace SiteServices

    Partial Public Class SiteClient

        Public Function __nf0aee4889e3db025d72c081c(ByVal url As String, ByVal fileUrl As String) As SPWeb
            Return OpenSite(url, fileUrl)
        End Function

    End Class

End Namespace

Namespace ReferenceSelection

    Partial Public NotInheritable Class ContextFactory

        Public Shared Function zy() As String
            Return Create()
        End Function

    End Class

End Namespace

Partial Public Module SiteConnectionValues

    <Extension()>
    Public Function __n35486bd99d56c30be7b46863(ByVal web As SPWeb) As String
        Return web.Url
    End Function

    <Extension()>
    Public Function __nb51a80b70327edd44be69cbd(ByVal web As SPWeb) As SPVersion
        Return web.Version
    End Function

End Module

Namespace AppHost

    Public Module HostLog

        Public Function eWkNW() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function

    End Module

    Partial Public Class CredentialStore

        Public Shared Function __n09be94e686474b4080022170(ByVal profileName As String) As ICredentials
            Return GetCredential(profileName)
        End Function

        Public Shared Function __n9326507cb5b36068b7c4efee() As String()
            Return __n9326507cb5b36068b7c4efee(False)
        End Function

    End Class

End Namespace
