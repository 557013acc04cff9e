' Wraps one SharePoint field definition held as an XML element, reached either from a web or from
' a list, and exposes its attributes as mostly read-only properties over private members. Both
' constructors set the parent references before passing the element to LoadFieldNode. The lookup
' and reference caching decisions are worked out lazily on first read, from the item counts and
' throttling limits of the target or containing list, and are then remembered for the life of the
' instance. The schema methods turn the field into create and update payloads for copying, while
' the Required setter and CreateAttribute change the underlying XML node.
Option Explicit On

Imports System.Xml
Imports System.Web
Imports System.Security.Principal
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.XMLFilters
Imports System.Text.RegularExpressions

Namespace Pelvera.SharePoint.Remoting
Partial Public Class SPField
    Implements ICloneable, IRemoteObject, ICopyable(Of SPField, Schema.FieldCreateSchema, Schema.FieldCreateSchema)

    ''' <summary>
    ''' Each Evaluated flag pairs with the Required flag below it. Once an Evaluated flag is True,
    ''' the matching caching property returns the stored answer without touching the lists again, so
    ''' a change in list size is not seen by this instance.
    ''' </summary>
    Private m_LookupCachingEvaluated As Boolean = False
    Private m_LookupCachingRequired As Boolean = False
    Private m_ReferenceCachingEvaluated As Boolean = False
    Private m_ReferenceCachingRequired As Boolean = False

    Private m_Title As String
    Private m_InternalName As String
    Private m_Type As String
    Private m_AuthoringInfo As String
    Private m_Description As String
    Private m_Group As String
    Private m_FieldRef As String
    Private m_ShowField As String
    Private m_ResultType As String
    Private m_ID As Guid = Guid.Empty

    Private m_CanToggleHidden As Boolean
    Private m_Hidden As Boolean
    Private m_FromBaseType As Boolean
    Private m_Filterable As Boolean
    Private m_ReadOnlyField As Boolean
    Private m_Reorderable As Boolean
    Private m_Required As Boolean
    Private m_Sealed As Boolean
    Private m_Sortable As Boolean
    Private m_FillInChoice As Boolean
    Private m_Indexed As Boolean
    Private m_RichText As Boolean
    Private m_Percentage As Boolean

    Private m_Min As String = String.Empty
    Private m_Max As String = String.Empty
    Private m_AllowChoiceValueAddition As Boolean
    Private m_Choices As System.Collections.Specialized.StringCollection = Nothing
    Private m_LookupListGuid As String = String.Empty
    Private m_LookupShowField As String = String.Empty

    ''' <summary>
    ''' Set only as a side effect of IsLookupCachingRequired, when the show field on the target
    ''' lookup list resolves; it stays Nothing until that property has been read.
    ''' </summary>
    Private m_LookupTargetField As SPField = Nothing

    Private m_SourceID As String = String.Empty
    Private m_StateFlag As Boolean = False
    Private m_LookupWebID As String = String.Empty
    Private m_DefaultValue As String = String.Empty
    ''' <summary>
    ''' CreateAttribute can swap this for an element from a new document, so it may stop being the
    ''' same object that was passed to the constructor.
    ''' </summary>
    Private m_FieldNode As XmlElement = Nothing
    Private m_ListNode As XmlElement = Nothing
    Private m_ParentWeb As SPWeb = Nothing
    Private m_ParentList As SPList = Nothing
    Private m_LobSystemInstance As String = String.Empty
    Private m_LobEntityName As String = String.Empty
    Private m_LobEntityNamespace As String = String.Empty
    Private m_BdcField As String = String.Empty
    Private m_RelatedField As String = String.Empty
    Private m_BdcSecondaryFields As Dictionary(Of String, String) = Nothing
    Private m_TermStoreID As String = String.Empty
    Private m_TaxonomySspID As String = String.Empty
    Private m_TermSetID As String = String.Empty
    ''' <summary>
    ''' Overwritten by the AllowTaxonomyFillInChoice getter whenever the parent list's append
    ''' setting is one of the two explicit values.
    ''' </summary>
    Private m_AllowTaxonomyFillInChoice As Boolean = False
    Private m_TaxonomyHiddenNoteFieldID As String = String.Empty
    Private m_TaxonomyHiddenNoteFieldInternalName As String = String.Empty
    ''' <summary>
    ''' Set only by the list constructor, like m_ParentList; a field built from a web leaves both as
    ''' Nothing, which the caching properties depend on.
    ''' </summary>
    Private m_ContainingList As SPList = Nothing
    Private m_AuxiliaryValue As String = String.Empty

    Private m_CacheProvider As LocalCacheProvider
    Private m_AuxiliaryText As String = String.Empty
    Private m_ReferenceCacheProvider As LocalCacheProvider
    Private m_TaxonomyConsumer As TaxonomyServiceConsumer

    ''' <summary>
    ''' Builds a field that belongs to a web rather than a list, so ParentList, ContainingList and
    ''' ListNode stay Nothing. Members that go through ParentList, such as RequestManager and
    ''' AllowTaxonomyFillInChoice, need the list constructor.
    ''' </summary>
    Friend Sub New(ByVal web As SPWeb, ByVal fieldElement As XmlElement)
        InitializeMembers()
        m_ParentWeb = web
        m_FieldNode = fieldElement
        m_ListNode = Nothing
        ' The element is loaded last, after the parent web and node references have been assigned.
        LoadFieldNode(fieldElement)
    End Sub

    Friend Sub New(ByVal list As SPList, ByVal fieldElement As XmlElement, ByVal listElement As XmlElement)
        InitializeMembers()
        m_ParentList = list
        m_ContainingList = list
        ' The web comes from the list, so a Nothing list fails here, before any XML is loaded.
        m_ParentWeb = m_ParentList.ParentWeb
        m_FieldNode = fieldElement
        m_ListNode = listElement
        LoadFieldNode(fieldElement)
    End Sub

    Public ReadOnly Property RequestManager() As HttpRequestManager Implements IRemoteObject.RequestManager

        Get
            ' Delegates to the parent list, so only a field made with the list constructor has a
            ' request manager.
            Return m_ParentList.RequestManager
        End Get

    End Property

    Public Function GetCreateSchema() As Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema Implements ICopyable(Of SPField, Schema.FieldCreateSchema, Schema.FieldCreateSchema).GetCreateSchema
        ' DisplayName is the same value as Title, so the create payload carries the field's title
        ' as its display name.
        Return New Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema(Type, Group, DisplayName, FromBaseType, Description)
    End Function

    ''' <summary>
    ''' The name is always copied from the source. Equivalent also copies the display properties and
    ''' every choice, while other copy types yield a schema holding only the name.
    ''' </summary>
    Public Function GetUpdateSchema(ByVal source As SPField, ByVal copy As RemoteObjectCopyType) As Schema.FieldCreateSchema Implements ICopyable(Of SPField, Schema.FieldCreateSchema, Schema.FieldCreateSchema).GetUpdateSchema
        Dim updateSchema As Schema.FieldUpdateSchema = New Schema.FieldUpdateSchema()
        updateSchema.Name = source.InternalName
        If copy = RemoteObjectCopyType.Equivalent Then
            updateSchema.DisplayName = source.DisplayName
            updateSchema.Description = source.Description
            updateSchema.Group = source.Group
            updateSchema.Type = source.Type
            updateSchema.FromBaseType = source.FromBaseType
            ' Choices is enumerated directly, so the source must have a choice collection when
            ' Equivalent is used.
            updateSchema.Choices.AddRange(source.Choices.Cast(Of String)())

        ElseIf copy = RemoteObjectCopyType.DataLossSafe Then
            ' Replaces the schema built above with an Equivalent copy of this field itself, so the
            ' name and every other value come from Me, not from source.
            updateSchema = CType(GetUpdateSchema(Me, Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectCopyType.Equivalent), Schema.FieldUpdateSchema)
        End If
        Return updateSchema

    End Function
    Public ReadOnly Property Title() As String

        Get
            Return m_Title
        End Get
    End Property
    Public ReadOnly Property DisplayName() As String

        Get
            Return m_Title
        End Get

    End Property
    Public ReadOnly Property Description() As String

        Get
            Return m_Description
        End Get

    End Property
    Public ReadOnly Property Group() As String

        Get
            Return m_Group
        End Get

    End Property

    Public ReadOnly Property IsSiteColumn() As Boolean

        Get

            ' A group of "_Hidden" or an empty group counts as not a site column. For example,
            ' "Custom Columns" gives True, while "_Hidden" gives False.
            If Not m_Group.Equals("_Hidden") And Not m_Group = String.Empty Then
                Return True
            Else
                Return False
            End If

        End Get

    End Property

    Public ReadOnly Property IsSiteLookup() As Boolean

        Get
            ' Any non-empty web id marks the lookup as pointing at another web; the id's format is
            ' not checked.
            If String.IsNullOrEmpty(m_LookupWebID) Then
                Return False
            Else
                Return True
            End If
        End Get

    End Property

    Public ReadOnly Property LookupWebID() As String

        Get
            Return m_LookupWebID
        End Get

    End Property

    Public ReadOnly Property FieldRef() As String

        Get
            Return m_FieldRef
        End Get

    End Property

    Public ReadOnly Property InternalName() As String

        Get
            Return m_InternalName
        End Get

    End Property

    Public ReadOnly Property AuthoringInfo() As String

        Get
            Return m_AuthoringInfo
        End Get

    End Property

    Public ReadOnly Property ReadOnlyField() As Boolean

        Get
            Return m_ReadOnlyField
        End Get

    End Property

    Public ReadOnly Property RichText() As Boolean

        Get
            Return m_RichText
        End Get

    End Property

    Public ReadOnly Property Percentage() As Boolean

        Get
            Return m_Percentage
        End Get

    End Property

    Public ReadOnly Property Min() As String

        Get
            Return m_Min
        End Get

    End Property

    Public ReadOnly Property Max() As String

        Get
            Return m_Max
        End Get

    End Property

    Public ReadOnly Property Reorderable() As Boolean

        Get
            Return m_Reorderable
        End Get

    End Property

    Public Property Required() As Boolean

        Get

            Return m_Required
        End Get

        Set(ByVal value As Boolean)
            ' The new value is written into the XML node before Update is called. If Update
            ' returns False, the attribute text is put back. When it succeeds, Update reloads the
            ' field from the node, so m_Required takes the new value.
            Try
                Dim previousValue As String
                ' When the node has no Required attribute, the indexer returns Nothing, the access
                ' throws, and the catch logs it with the field left unchanged.
                previousValue = FieldNode.Attributes("Required").Value
                ' Boolean.ToString gives "True" or "False", and upper-casing stores "TRUE" or
                ' "FALSE" in the attribute.
                FieldNode.Attributes("Required").Value = value.ToString.ToUpper
                If Not Update() Then
                    FieldNode.Attributes("Required").Value = previousValue
                End If
            Catch ex As System.Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "Required", ex.Message)
            End Try
        End Set

    End Property

    Public ReadOnly Property Indexed() As Boolean

        Get
            Return m_Indexed
        End Get

    End Property

    Public ReadOnly Property [Sealed]() As Boolean

        Get
            Return m_Sealed
        End Get

    End Property

    Public ReadOnly Property Sortable() As Boolean

        Get
            Return m_Sortable
        End Get

    End Property

    Public ReadOnly Property Hidden() As Boolean

        Get
            Return m_Hidden
        End Get

    End Property

    Public ReadOnly Property CanToggleHidden() As Boolean

        Get
            Return m_CanToggleHidden
        End Get

    End Property

    Public ReadOnly Property Filterable() As Boolean

        Get
            Return m_Filterable
        End Get

    End Property

    Public ReadOnly Property FromBaseType() As Boolean

        Get
            Return m_FromBaseType
        End Get

    End Property

    Public ReadOnly Property Type() As String

        Get
            Return m_Type
        End Get

    End Property

    Public ReadOnly Property ID() As Guid

        Get
            Return m_ID
        End Get

    End Property

    Public ReadOnly Property ResultType() As String

        Get

            Return m_ResultType

        End Get
    End Property

    Public ReadOnly Property IsUserDefinedField() As Boolean

        Get
            ' A field counts as user defined only when it is neither read-only nor inherited from
            ' the base type.
            Return Not ReadOnlyField AndAlso Not FromBaseType
        End Get

    End Property

    Public ReadOnly Property SourceID() As String

        Get
            Return m_SourceID
        End Get

    End Property

    Public ReadOnly Property IsUpdatable() As Boolean

        Get
            ' A field with no source id is never treated as updatable.
            If String.IsNullOrEmpty(m_SourceID) Then
                Return False
            End If
            ' For fields from the built-in schema namespace, compared case-insensitively,
            ' read-only fields and the field whose FieldRef is "ID" are blocked. Any other
            ' non-empty source id is always updatable.
            If String.Equals(m_SourceID, "http://schemas.microsoft.com/sharepoint/v3", StringComparison.InvariantCultureIgnoreCase) Then
                If m_ReadOnlyField Or String.Equals(m_FieldRef, "ID", StringComparison.InvariantCultureIgnoreCase) Then
                    Return False
                Else : Return True
                End If
            End If
            Return True
        End Get

    End Property

    Public ReadOnly Property Choices() As System.Collections.Specialized.StringCollection

        Get

            Return m_Choices

        End Get

    End Property

    Public ReadOnly Property FillInChoice() As Boolean

        Get
            Return m_FillInChoice
        End Get

    End Property

    Public ReadOnly Property AllowTaxonomyFillInChoice() As Boolean

        Get
            ' Reads ParentList, so it needs a list-backed field. The two explicit append settings
            ' overwrite the stored flag, and any other setting returns whatever value was stored
            ' before.
            Select Case ParentList.FillInFieldAppend
                Case FillInFieldAppendType.DoNotAddNewValues : m_AllowTaxonomyFillInChoice = False
                Case FillInFieldAppendType.AlwaysAddNewValues : m_AllowTaxonomyFillInChoice = True
            End Select
            Return m_AllowTaxonomyFillInChoice
        End Get

    End Property

    Public ReadOnly Property DefaultValue() As String
        Get
            Return m_DefaultValue
        End Get
    End Property

    Public ReadOnly Property LookupListGuid() As String
        Get

            Return m_LookupListGuid

        End Get
    End Property

    Private ReadOnly Property IsLookupListGuidValid() As Boolean

        Get
            ' Parsing through the Guid constructor means any format it rejects, including an empty
            ' or Nothing string, raises an exception that is caught and reported as False.
            Dim isValid As Boolean = True
            Try
                Dim parsedGuid As System.Guid
                parsedGuid = New Guid(m_LookupListGuid)
            Catch ex As Exception
                isValid = False
            End Try
            Return isValid
        End Get

    End Property

    Public ReadOnly Property LookupShowField() As String
        Get
            Return m_LookupShowField
        End Get
    End Property

    Public ReadOnly Property ParentList() As SPList

        Get
            Return m_ParentList
        End Get

    End Property

    Public ReadOnly Property ParentWeb() As SPWeb

        Get
            Return m_ParentWeb
        End Get

    End Property

    Public ReadOnly Property FieldNode() As XmlElement

        Get
            Return m_FieldNode
        End Get

    End Property

    Public ReadOnly Property ListNode() As XmlElement

        Get
            Return m_ListNode
        End Get

    End Property

    Public ReadOnly Property LobSystemInstance() As String

        Get
            Return m_LobSystemInstance
        End Get

    End Property

    Public ReadOnly Property LobEntityName() As String

        Get

            Return m_LobEntityName

        End Get
    End Property

    Public ReadOnly Property LobEntityNamespace() As String

        Get
            Return m_LobEntityNamespace
        End Get
    End Property

    Public ReadOnly Property BdcField() As String

        Get

            Return m_BdcField

        End Get

    End Property

    Public ReadOnly Property IsBdcAssociatedField() As Boolean

        Get

            ' True for a field that carries a BdcField reference but is not itself of type
            ' "BusinessData". For example, a Text field with BdcField "Name" gives True, while a
            ' BusinessData field gives False.
            Return (Not Type = "BusinessData") And Not String.IsNullOrEmpty(m_BdcField)

        End Get

    End Property

    Public ReadOnly Property RelatedField() As String

        Get

            Return m_RelatedField

        End Get

    End Property

    Public ReadOnly Property ContainingList() As SPList

        Get
            Return m_ContainingList
        End Get

    End Property

    Public ReadOnly Property BdcSecondaryFields() As Dictionary(Of String, String)

        Get

            Return m_BdcSecondaryFields

        End Get
    End Property

    Public Property DoesAllowChoiceValueAdditionForcibily() As Boolean

        Get

            Return m_AllowChoiceValueAddition

        End Get

        Set(ByVal value As Boolean)

            ' Only the in-memory flag changes; nothing is written to the field node.
            m_AllowChoiceValueAddition = value

        End Set
    End Property

    Public ReadOnly Property TermSetID() As String
        Get
            Return m_TermSetID
        End Get
    End Property

    Public ReadOnly Property TermStoreID() As String
        Get
            Return m_TermStoreID
        End Get
    End Property

    Public ReadOnly Property TaxonomySspID() As String
        Get
            Return m_TaxonomySspID
        End Get
    End Property

    Public ReadOnly Property TaxonomyHiddenNoteFieldID() As String
        Get
            Return m_TaxonomyHiddenNoteFieldID
        End Get
    End Property

    Public ReadOnly Property TaxonomyHiddenNoteFieldInternalName() As String
        Get
            Return m_TaxonomyHiddenNoteFieldInternalName
        End Get
    End Property

    Public ReadOnly Property ShowField() As String
        Get
            Return m_ShowField
        End Get
    End Property

    Public ReadOnly Property IsLookupCachingRequired() As Boolean
        Get
            ' After the first evaluation, whatever its outcome, the stored answer is returned, so
            ' the target list is queried at most once per instance.
            If m_LookupCachingEvaluated Then
                Return m_LookupCachingRequired
            Else
                Try
                    ' Only fields in a list whose web version family is 2 or higher go on to be
                    ' checked. A web-level field has no containing list and gets False.
                    If m_ContainingList IsNot Nothing AndAlso m_ContainingList.ParentWeb.Version.Family >= 2 Then
                        ' Only Lookup and LookupMulti fields with both a target list guid and a
                        ' show field can need caching.
                        If Type = "Lookup" Or Type = "LookupMulti" Then
                            If Not String.IsNullOrEmpty(LookupListGuid) AndAlso Not String.IsNullOrEmpty(LookupShowField) Then
                                Dim targetLookupList As SPList = Nothing
                                ' A malformed guid throws here, and the catch below records False
                                ' as the remembered answer.
                                Dim targetListLookupGuid As Guid = New System.Guid(LookupListGuid)
                                targetLookupList = m_ContainingList.ParentWeb.Lists(targetListLookupGuid)
                                If targetLookupList IsNot Nothing Then
                                    Dim totalItemCount As Integer = targetLookupList.ItemCount
                                    Dim maxItemsPerThrottledOperation As Integer = targetLookupList.MaxItemsPerThrottledOperation
                                    ' The show field is resolved by the name stored in
                                    ' LookupShowField on the target list's field collection.
                                    Dim targetField As SPField = targetLookupList.Fields(LookupShowField)
                                    If targetField IsNot Nothing Then
                                        Dim targetFieldIndexStatus As Boolean = targetField.Indexed
                                        Dim targetFieldTitle As String = targetField.Title
                                        m_LookupTargetField = targetField
                                        ' Caching is only considered when the show field is not
                                        ' indexed and the target list holds more items than its
                                        ' throttling limit. For example, 6,000 items with a limit
                                        ' of 5,000 qualifies, but exactly 5,000 items, or an
                                        ' indexed show field, does not. Even then the answer comes
                                        ' from IsLookupCacheRequired(), so meeting the threshold does not by itself
                                        ' force caching.
                                        If targetFieldIndexStatus = False AndAlso totalItemCount > maxItemsPerThrottledOperation Then
                                            m_LookupCachingEvaluated = True
                                            m_LookupCachingRequired = IsLookupCacheRequired()
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "IsLookupCachingRequired", m_LookupCachingRequired, Title, LookupListGuid, LookupShowField, targetFieldTitle, targetFieldIndexStatus, totalItemCount, maxItemsPerThrottledOperation)
                                        Else
                                            m_LookupCachingEvaluated = True
                                            m_LookupCachingRequired = False
                                        End If
                                    Else
                                        m_LookupCachingEvaluated = True
                                        m_LookupCachingRequired = False
                                        ' A target list that exists but lacks the show field is
                                        ' logged, unlike a missing list, and the result is still
                                        ' False.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "IsLookupCachingRequired", "LocalCachingRequired", "Unable to mount target field for lookup", LookupListGuid, LookupShowField)
                                    End If
                                Else
                                    m_LookupCachingEvaluated = True
                                    m_LookupCachingRequired = False
                                End If
                            Else
                                m_LookupCachingEvaluated = True
                                m_LookupCachingRequired = False
                            End If
                        Else
                            m_LookupCachingEvaluated = True
                            m_LookupCachingRequired = False
                        End If
                    Else
                        m_LookupCachingEvaluated = True
                        m_LookupCachingRequired = False
                    End If
                Catch ex As System.Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "IsLookupCachingRequired", ex.Message)
                    m_LookupCachingEvaluated = True
                    m_LookupCachingRequired = False
                End Try
                Return m_LookupCachingRequired
            End If
        End Get
    End Property


    Public ReadOnly Property IsReferenceCachingRequired() As Boolean
        Get
            If m_ReferenceCachingEvaluated Then
                Return m_ReferenceCachingRequired
            Else
                Try
                    ' Uses the list this field lives in rather than a lookup target. For a
                    ' web-level field m_ContainingList is Nothing, so this throws and the catch
                    ' records False.
                    Dim totalItemCount As Integer = m_ContainingList.ItemCount
                    Dim maxItemsPerThrottledOperation As Integer = m_ContainingList.MaxItemsPerThrottledOperation
                    ' Same threshold as for lookups, applied to this field's own index flag. For
                    ' example, an unindexed field in a list of 7,000 items with a limit of 5,000
                    ' goes on to IsReferenceCacheRequired, while an indexed field never does.
                    If Indexed = False AndAlso totalItemCount > maxItemsPerThrottledOperation Then
                        m_ReferenceCachingEvaluated = True
                        m_ReferenceCachingRequired = IsReferenceCacheRequired()
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "IsReferenceCachingRequired", m_ReferenceCachingRequired, Title, Indexed, totalItemCount, maxItemsPerThrottledOperation)
                    Else
                        m_ReferenceCachingEvaluated = True
                        m_ReferenceCachingRequired = False
                    End If
                Catch ex As System.Exception
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPField", "IsReferenceCachingRequired", ex.Message)
                    ' Failures are remembered as False, so the list counts are not read again on
                    ' later calls.
                    m_ReferenceCachingEvaluated = True
                    m_ReferenceCachingRequired = False
                End Try
                Return m_ReferenceCachingRequired
            End If
        End Get
    End Property

    Public Sub CreateAttribute(ByVal name As String, ByVal value As String)

        ' The element is rebuilt in a fresh document instead of being edited in place, so the
        ' original node and the document holding ListNode are left unchanged.
        Dim newDocument As New XmlDocument()
        newDocument.LoadXml(m_FieldNode.OuterXml)
        Dim newAttribute As XmlAttribute = newDocument.CreateAttribute(name)
        newAttribute.Value = value
        ' Per XmlAttributeCollection.Append, an existing attribute with the same name is removed
        ' and the new one is added at the end, so repeated calls replace rather than duplicate.
        newDocument.DocumentElement.Attributes.Append(newAttribute)
        ' Only the node reference is swapped; LoadFieldNode is not called, so the properties keep
        ' their earlier values until the field is reloaded.
        m_FieldNode = CType(newDocument.DocumentElement, XmlElement)
    End Sub


End Class
End Namespace
