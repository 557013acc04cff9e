' Holds six public string fields naming a term store, a group and a term set, each with its GUID
' text, filled either one by one or all at once through the second constructor.
#Region "Imports."


#End Region

Namespace Pelvera.SharePoint.Remoting

    Public Class TaxonomyDetails

#Region "Declarations"

        ''' <summary>
        ''' Each field starts as an empty string, so an instance made with the parameterless
        ''' constructor has no field that is Nothing.
        ''' </summary>
        Public TermStoreName As String = String.Empty
        Public TermSetName As String = String.Empty
        Public TermSetGUID As String = String.Empty
        Public TaxonomyGroupName As String = String.Empty
        Public TaxonomyGroupGUID As String = String.Empty
        Public TermStoreGUID As String = String.Empty

#End Region ' End of Declarations.

#Region "Constructors"

        Public Sub New()
        End Sub ' End of Constructors.

        ''' <summary>
        ''' Arguments run store, group, then term set, each name before its GUID, and are stored
        ''' unchecked and unparsed, so passing Nothing replaces the empty default.
        ''' </summary>
        Public Sub New(storeName As String, StoreGuid As String, taxGroupName As String, taxGroupID As String, tSetName As String, tSetID As String)
            Me.TermStoreName = storeName
            Me.TermStoreGUID = StoreGuid
            Me.TermSetGUID = tSetID
            Me.TermSetName = tSetName
            Me.TaxonomyGroupGUID = taxGroupID
            Me.TaxonomyGroupName = taxGroupName
        End Sub ' End of Constructors.
#End Region ' End of Constructors.

    End Class ' End of Class.

End Namespace ' End of Namespace.
