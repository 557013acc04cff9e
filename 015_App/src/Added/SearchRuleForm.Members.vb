' The search rule editor's (SearchRuleEditor.SearchRuleForm) names that no file holds: the search context it is opened
' with and the metadata web service it reads the site collections and metadata properties from (interfaces: its caller
' hands them in), their records, the names of the built-in properties and field types it offers (placeholders that
' return their own names), and its state that no file declares.
Namespace SearchRuleEditor

    ''' <summary>What the search rule editor is opened in: the searched site's metadata web service.</summary>
    Public Interface ISearchContext
        Function GetMetadataWebServices() As IMetadataWebServices
    End Interface

    ''' <summary>The site collections a search may be scoped to and the metadata properties it may test.</summary>
    Public Interface IMetadataWebServices
        Function GetSiteCollectionPath() As List(Of ScopeModels.ScopeEntry)
        Function GetMetadataPropertyCollection() As List(Of ScopeModels.ScopeItem)
    End Interface

    ''' <summary>The built-in properties and field types the editor offers.</summary>
    Public NotInheritable Class SPBuiltInFields

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Author As String = NameOf(Author)
        Public Shared ReadOnly Property [Boolean] As String = NameOf([Boolean])
        Public Shared ReadOnly Property Choice As String = NameOf(Choice)
        Public Shared ReadOnly Property ContentType As String = NameOf(ContentType)
        Public Shared ReadOnly Property Created As String = NameOf(Created)
        Public Shared ReadOnly Property DateTime As String = NameOf(DateTime)
        Public Shared ReadOnly Property FileExtension As String = NameOf(FileExtension)
        Public Shared ReadOnly Property InternalName As String = NameOf(InternalName)
        Public Shared ReadOnly Property ItemType As String = NameOf(ItemType)
        Public Shared ReadOnly Property Modified As String = NameOf(Modified)
        Public Shared ReadOnly Property ModifiedBy As String = NameOf(ModifiedBy)
        Public Shared ReadOnly Property Number As String = NameOf(Number)
        Public Shared ReadOnly Property Path As String = NameOf(Path)
        Public Shared ReadOnly Property Text As String = NameOf(Text)
        Public Shared ReadOnly Property Title As String = NameOf(Title)

    End Class

    Partial Public Class SearchRuleForm

        ''' <summary>The context the editor was opened in, its metadata service and what that service listed.</summary>
        Private mSearchContext As ISearchContext
        Private mISPFWebServices As IMetadataWebServices
        Private SiteCollectionNames As List(Of ScopeModels.ScopeEntry)
        Private mMetaList As List(Of ScopeModels.ScopeItem)

    End Class

End Namespace

Namespace ScopeModels

    ''' <summary>A site collection a search may be scoped to.</summary>
    Public Class ScopeEntry
        Public Property SiteName As String
    End Class

    ''' <summary>A metadata property a search rule may test (its title and internal name).</summary>
    Public Class ScopeItem
        Public Property MapTitle As String
        Public Property InternalName As String
    End Class

End Namespace
