' Members that a class of this part uses and that no file declares, written from their uses.

Namespace Pelvera.XPlica.UIManagement.Dialogs

    Partial Class LoadUsersFromSPDialog

        ''' <summary>The request manager through which the dialog connects to the site (its Connecting step).</summary>
        Private _requestManager As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager

    End Class

    ''' <summary>The plug-in's settings table, read for the error log's source name: its texts are placeholders.</summary>
    Friend NotInheritable Class General
        Friend NotInheritable Class Settings
            Public Const [PluginName] As String = NameOf([PluginName])
        End Class
    End Class

End Namespace
