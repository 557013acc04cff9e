' Joins and small written types for the SharePointConnection screens (DestinationNameForm, SharePointConnectDialog, UserImportForm, SourceBrowserForm).

' AppEnvironmentHost.CharacterConverter is the other version's name of 020's character-mapping store
' (Pelvera.DocKIT.CharacterMapping, the naming-rules profiles): it inherits it and answers to the names its callers
' (SharePointConnection DestinationNameForm; RenameDocumentForm, still out, also NamedItem) use.
Namespace AppEnvironmentHost
    Public Class CharacterConverter
        Inherits Pelvera.DocKIT.CharacterMapping

        ''' <summary>The names of the stored mapping profiles.</summary>
        Public Function GetNames() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return Profiles()
        End Function

        ''' <summary>True when a mapping profile of that name is stored.</summary>
        Public Function NamedItem(ByVal name As String) As Boolean
            Return Exists(name)
        End Function
    End Class
End Namespace

Namespace AppEnvironmentHost
    ''' <summary>
    ''' The other version's name of 020's file and share rights reader (DocumentTools.FileRightsReader), which it
    ''' inherits; SharePointConnectDialog and UserImportForm create one.
    ''' </summary>
    Public Class AclHelper
        Inherits Global.DocumentTools.FileRightsReader

        ' The names SourceBrowserForm's permission listing calls; each is the reader's member of the same work.

        ''' <summary>The server that holds the path (this machine for a local path).</summary>
        Public Function GetPath(ByVal path As String) As String
            Return GetServerName(path)
        End Function

        ''' <summary>The path's NTFS access rules, keyed by SID.</summary>
        Public Function GetFileAdviceandOwner(ByVal path As String) As System.Security.AccessControl.AuthorizationRuleCollection
            Return GetAccessRuleCollection(path)
        End Function

        ''' <summary>The account name of a SID, as the server resolves it.</summary>
        Public Function GetPermissionUserName(ByVal serverName As String, ByVal sid As System.Security.Principal.SecurityIdentifier) As String
            Return GetAccountName(serverName, sid)
        End Function

        ''' <summary>True when the path lies in a share of the server; shareName is then that share.</summary>
        Public Function TryReadDescretionaryAcls(ByVal path As String, ByVal serverName As String, ByVal credential As System.Net.NetworkCredential, ByRef shareName As String) As Boolean
            Return IsShared(path, serverName, credential, shareName)
        End Function

        ''' <summary>The users and groups of the share's ACL; output is the status text of the read.</summary>
        Public Function GetListofUniquePermissionUsers(ByVal serverName As String, ByVal shareName As String, ByVal credential As System.Net.NetworkCredential, ByRef output As String) As Dictionary(Of String, String)
            Return GetSharePermissions(serverName, shareName, credential, output)
        End Function

        ''' <summary>The account's effective rights on the path.</summary>
        Public Function GetUserRights(ByVal account As String, ByVal path As String, ByVal includeDomain As Boolean) As System.Security.AccessControl.FileSystemRights
            Return GetEffectiveRights(account, path, includeDomain)
        End Function
    End Class
End Namespace

Namespace SharePointConnection
    ''' <summary>Written from its caller (UserImportForm, which marshals a message box to the UI thread): a call that returns a T.</summary>
    Public Delegate Function ResultDelegate(Of T)() As T
End Namespace
