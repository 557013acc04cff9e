' The library-list dialog's (SharePointLibraryLists) connection state and process names, which the first
' commit's half reads and no file declares: the web, its connection and the chosen list, and the names of
' its three background steps.
Namespace Pelvera.Dockit.AllList.UIManagement

    Partial Public Class SharePointLibraryLists

        Private Const ConnectingToSharePointWeb As String = NameOf(ConnectingToSharePointWeb)
        Private Const ConnectingSharpointList As String = NameOf(ConnectingSharpointList)
        Private Const LoadingFields As String = NameOf(LoadingFields)

        Private _web As Pelvera.SharePoint.Remoting.SPWeb = Nothing
        Private _requestManager As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager = Nothing
        Private _destinationList As Pelvera.SharePoint.Remoting.SPList = Nothing

    End Class

End Namespace
