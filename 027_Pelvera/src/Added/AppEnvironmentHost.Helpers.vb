' Joins and small written types for the SharePointConnection screens (DestinationNameForm, SharePointConnectDialog, UserImportForm).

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
    End Class
End Namespace

Namespace SharePointConnection
    ''' <summary>Written from its caller (UserImportForm, which marshals a message box to the UI thread): a call that returns a T.</summary>
    Public Delegate Function ResultDelegate(Of T)() As T
End Namespace
