' ActivityExport.MetadataMappingForm (the other version's mapping-templates window, beside the built
' MappingWizard.MappingWizardForm): what its files call and no file holds, written from its calls. Its contracts are
' the mapping wizard's under this version's names (IDesignerHost = MetadataMappingContracts.IMappingGrids,
' IDesignerState = IPermissionMapping: the same members), joined by inheritance so that either name's callers reach it.
Namespace AppEnvironmentHost

    ''' <summary>The domain and user mapping grids (MetadataMappingContracts.IMappingGrids under this version's name).</summary>
    Public Interface IDesignerHost
        Inherits MetadataMappingContracts.IMappingGrids
    End Interface

    ''' <summary>The permission mapping grid (MetadataMappingContracts.IPermissionMapping under this version's name).</summary>
    Public Interface IDesignerState
        Inherits MetadataMappingContracts.IPermissionMapping
    End Interface

End Namespace

' The other version's listing of a web's members, as MetadataMappingForm's ListViewLoader collects it (the same
' listing as the mapping wizard's ListingNamespace under this version's names): a handler gets each member in turn,
' a list member (its id, title and kind) or a sheet (its name).
Namespace SharePointClientHost

    Public Interface SPUpdateHandler
        Sub OnCollect(ByVal result As SPBrowserObject)
        ReadOnly Property Name As String
        ReadOnly Property Type As SPDefinitions.DefinitionType
        ReadOnly Property Family As Pelvera.SharePoint.Remoting.SPVersionFamily
        ReadOnly Property Url As String
    End Interface

    ''' <summary>One member the listing hands on.</summary>
    Public Class SPBrowserObject
    End Class

    ''' <summary>A member of a web: a list, a document library or another member (a user, a permission level).</summary>
    Public Class ListMemberBrowserObject
        Inherits SPBrowserObject

        Public Enum MemberType
            CustomList
            DocumentLibrary
            Other
        End Enum

        Private ReadOnly id As String
        Private ReadOnly title As String
        Private ReadOnly kind As MemberType

        Public Sub New(ByVal id As String, ByVal title As String, ByVal kind As MemberType)
            Me.id = id
            Me.title = title
            Me.kind = kind
        End Sub

        Public Function MemberId() As String
            Return id
        End Function

        Public Function DisplayText() As String
            Return title
        End Function

        Public Function GetMemberType() As MemberType
            Return kind
        End Function
    End Class

    ''' <summary>A member known by its name only.</summary>
    Public Class XLListMemberBrowserObject
        Inherits SPBrowserObject

        Private ReadOnly name As String

        Public Sub New(ByVal name As String)
            Me.name = name
        End Sub

        Public Function DisplayText() As String
            Return name
        End Function
    End Class

    Namespace SPDefinitions
        Public Enum DefinitionType
            [None]
            [User]
        End Enum
    End Namespace

End Namespace
