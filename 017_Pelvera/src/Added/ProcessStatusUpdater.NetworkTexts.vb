' The status texts that 027's SelectItemsDialog shows while it lists the network's domains, servers, shares and
' files (ProcessStatusUpdater.GettingDomains & name & Dot …): placeholders, their own names.
Namespace Pelvera.Windows.Application.UI
    Partial Public Class ProcessStatusUpdater
        Public Const GettingDomains As String = NameOf(GettingDomains)
        Public Const DomainProcessing As String = NameOf(DomainProcessing)
        Public Const ServerProcessing As String = NameOf(ServerProcessing)
        Public Const ShareProcessing As String = NameOf(ShareProcessing)
        Public Const FileProcessing As String = NameOf(FileProcessing)
        Public Const Dot As String = NameOf(Dot)
    End Class
End Namespace
