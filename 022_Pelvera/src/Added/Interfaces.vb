' Contracts that the list updater's dialogs implement and that no file of the first commit declares,
' written from their implementers. Each joins the contract that the built parts already call through.

Namespace App.CredentialPrompts

    ''' <summary>
    ''' Credential prompt (login dialog, credential controls): the remote request managers read it through
    ''' their ICredentialDialog; the dialogs also tell whether to store the credential and whether it changed.
    ''' Also read as ICredentialProvider and ICredentialControl (project imports).
    ''' </summary>
    Public Interface ICredentialDialog
        Inherits Global.Pelvera.SharePoint.Remoting.UI.Utilities.ICredentialDialog

        Property StoreCurrentUserCredential() As Boolean
        Property CredentialChanged() As Boolean

    End Interface

End Namespace

Namespace Pelvera.DMS

    ''' <summary>The task summary viewer contract under its older namespace: the same as Pelvera.DocKIT's.</summary>
    Public Interface ITaskSummaryViewer
        Inherits Global.Pelvera.DocKIT.ITaskSummaryViewer
    End Interface

End Namespace
