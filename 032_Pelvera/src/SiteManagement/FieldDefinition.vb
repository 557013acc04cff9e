' Wraps one SharePoint field that is described by an XML schema element, built against either a
' site or a list, and exposes its settings through accessors over private backing fields, most of
' them read-only. Both constructors call ResetFields, store the site or list context and the
' element, and then pass the element to ParseSchema. GetCreateSchema and GetUpdateSchema turn
' accessor values into field schemas for the ICopyable copy workflow. IsEligibleForVersioning and
' HasVersionGap each compute their answer once, keep it in a pair of has/value flags, and return
' the stored value on later reads. Entity lookups go through the owner list's request manager.
Imports Microsoft.SharePoint.Client
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement
Partial Public Class FieldDefinition
    Implements Pelvera.SharePoint.Remoting.RequestManagement.ICopyable(Of FieldDefinition, Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema, Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema)
    Implements ICloneable
    Implements IRemoteObject

#Region "Properties..."

#Region "RequestManager..."

    ''' <summary>
    ''' Neither constructor assigns this field; it changes only through the OwnerSite setter.
    ''' </summary>
    Private _ownerSite As SharePointWeb = Nothing

    ''' <summary>
    ''' Reads through _listContext, which only the list constructor assigns.
    ''' </summary>
    Public ReadOnly Property RequestManager() As SharePointConnection Implements IRemoteObject.RequestManager
        Get
            Return _listContext.RequestManager
        End Get
    End Property

#End Region

#Region "Property Backing..."

    ''' <summary>
    ''' Every path through IsEligibleForVersioning sets this True, including the exception path, so
    ''' later reads return _cachedValidity without querying the list again.
    ''' </summary>
    Private _hasCachedValidity As Boolean = False
    Private _cachedValidity As Boolean = False
    ''' <summary>
    ''' Paired with _cachedVersion in the same way for HasVersionGap; every path of that property
    ''' sets it True.
    ''' </summary>
    Private _hasCachedVersion As Boolean = False
    Private _cachedVersion As Boolean = False
    Private SourceUrl2 As String
    Private ListName As String
    Private FieldName As String
    Private FieldTitle As String
    Private DefaultValue2 As String
    Private _group As String
    Private _sourceType As String
    Private Description As String
    Private GroupName As String
    Private Formula As String
    Private FieldType As String
    Private FieldId As Guid = Guid.Empty
    Private Required As Boolean
    Private Hidden As Boolean
    Private Indexed As Boolean
    Private [ReadOnly] As Boolean
    Private Sealed As Boolean
    Private Sortable As Boolean
    Private Filterable As Boolean
    Private EnforceUnique As Boolean
    Private ShowInForms As Boolean
    Private ShowInViews As Boolean
    Private Versioned As Boolean
    Private AllowMultiple As Boolean
    Private Vertical As Boolean
    Private Locked As Boolean
    Private Choices2 As String = String.Empty
    Private DefaultChoice As String = String.Empty
    Private IsCalculated2 As Boolean
    ''' <summary>
    ''' Exposed by Choices; GetUpdateSchema enumerates it for Equivalent copies, so it must be
    ''' non-null for those copies.
    ''' </summary>
    Private _choices As System.Collections.Specialized.StringCollection = Nothing
    Private MinValue As String = String.Empty
    Private MaxValue As String = String.Empty
    ''' <summary>
    ''' Set by IsEligibleForVersioning to the field that the lookup points at, whenever that field
    ''' is found.
    ''' </summary>
    Private ParentItem As FieldDefinition = Nothing
    Private _typeAsText As String = String.Empty
    Private _isInitialized As Boolean = False
    Private DisplayName As String = String.Empty
    Private Subtype As String = String.Empty
    ''' <summary>
    ''' SetAttribute replaces this with the root of a new document, so the stored element can stop
    ''' being the node that was passed to the constructor.
    ''' </summary>
    Private _schemaElement As Xml.XmlElement = Nothing
    Private _parentElement As Xml.XmlElement = Nothing
    Private _webContext As SharePointWeb = Nothing
    Private _listContext As ListDefinition = Nothing
    Private _sourceSchema As String = String.Empty
    Private _schemaNamespace As String = String.Empty
    Private _schemaVersion As String = String.Empty
    Private _lookupSchemaXml As String = String.Empty
    Private _listTitle As String = String.Empty
    Private Mappings As Dictionary(Of String, String) = Nothing
    Private _entityName As String = String.Empty
    Private _relationshipName As String = String.Empty
    Private _parentFieldName As String = String.Empty
    ''' <summary>
    ''' Keeps its previous value when the list's FillInAppendMode is neither of the two modes that
    ''' AddsNewFillInValues handles.
    ''' </summary>
    Private _addsNewFillInValues As Boolean = False
    Private _mappedName As String = String.Empty
    Private _groupingName As String = String.Empty
    Private _ownerList As ListDefinition = Nothing
    Private PendingSchemaName As String = String.Empty
    Private PendingSession As CollectionWriter
    Private PendingCopyName As String = String.Empty
    Private PendingCopySession As CollectionWriter
    Private _taxonomy As FieldSchemaReader


#End Region


#End Region

#Region "Constructors..."

    ''' <summary>
    ''' Site-level constructor: it does not assign _listContext or _ownerList, so members that read
    ''' them (ListContext, OwnerList, AddsNewFillInValues, LookupEntity) rely on what ResetFields
    ''' leaves there.
    ''' </summary>
    Friend Sub New(ByVal web As SharePointWeb, ByVal element As Xml.XmlElement)
        ResetFields()
        _webContext = web
        _schemaElement = element
        _parentElement = Nothing
        ' ParseSchema runs last, after the context and element fields are stored, so it can read
        ' them.
        ParseSchema(element)
    End Sub

    ''' <summary>
    ''' List-level constructor: the site is taken from list.Context, so a Nothing list throws a
    ''' NullReferenceException at that step.
    ''' </summary>
    Friend Sub New(ByVal list As ListDefinition, ByVal element As Xml.XmlElement, ByVal parent As Xml.XmlElement)
        ResetFields()
        _listContext = list
        _ownerList = list
        _webContext = _listContext.Context
        _schemaElement = element
        _parentElement = parent
        ParseSchema(element)
    End Sub

#End Region

#Region "Methods..."

#Region "CreateSchema..."

    ''' <summary>
    ''' Builds the creation schema from TypeName, Group, DisplayName2, FromBaseType and
    ''' Description2, read from this instance at call time.
    ''' </summary>
    Public Function GetCreateSchema() As Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema Implements Pelvera.SharePoint.Remoting.RequestManagement.ICopyable(Of FieldDefinition, Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema, Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema).GetCreateSchema
        Return New Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema(TypeName, Group, DisplayName2, FromBaseType, Description2)      '' extra params like multi line text etc..
    End Function

#End Region

#Region "UpdateSchema..."

    ''' <summary>
    ''' Starts from the source field's name. Equivalent copies also take the display name,
    ''' description, group, type, base-type flag and choices from source. DataLossSafe copies are
    ''' built from this instance instead. Any other copy type returns a schema that carries only the
    ''' name.
    ''' </summary>
    Public Function GetUpdateSchema(ByVal source As FieldDefinition, ByVal copy As Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectCopyType) As Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema Implements Pelvera.SharePoint.Remoting.RequestManagement.ICopyable(Of FieldDefinition, Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema, Pelvera.SharePoint.Remoting.Schema.FieldCreateSchema).GetUpdateSchema

        Dim schema As New Pelvera.SharePoint.Remoting.Schema.FieldUpdateSchema()
        schema.Name = source.Name

        If (copy = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectCopyType.Equivalent) Then
            schema.DisplayName = source.DisplayName2
            schema.Description = source.Description2
            schema.Group = source.Group
            schema.Type = source.TypeName
            schema.FromBaseType = source.FromBaseType


            ' Appends the source choices as strings to the schema's own Choices list. A Nothing
            ' source.Choices throws here.
            schema.Choices.AddRange(source.Choices.Cast(Of String)())


        ElseIf (copy = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectCopyType.DataLossSafe) Then
            ' Replaces the whole schema, so the source name set above is discarded. For example, a
            ' DataLossSafe call with a source named "A" on an instance named "B" returns a schema
            ' named "B" that holds this instance's settings.
            schema = GetUpdateSchema(Me, Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectCopyType.Equivalent)

        End If
        Return schema
    End Function


#End Region

#End Region

#Region "Accessors..."

    Public ReadOnly Property InternalName() As String
        Get
            Return SourceUrl2
        End Get
    End Property

    Public ReadOnly Property DisplayName2() As String
        Get
            Return SourceUrl2
        End Get
    End Property

    Public ReadOnly Property Description2() As String
        Get
            Return DefaultValue2
        End Get
    End Property

    Public ReadOnly Property Group() As String
        Get
            Return _group
        End Get
    End Property

    ''' <summary>
    ''' Returns True straight away for a field with a non-empty group other than the default group.
    ''' With an empty group it looks up a site field by DisplayName2 and returns True only if that
    ''' field has the same FieldId2. Any field in the default group returns False.
    ''' </summary>
    Public ReadOnly Property IsEquivalentField() As Boolean
        Get
            ' Both sides of And are evaluated. For example, a group "Custom" that differs from the
            ' default returns True here, while "" falls through to the site lookup.
            If Not _group.Equals(ResourceStrings.DefaultFieldGroup()) And Not (_group = String.Empty) Then
                Return True
            End If
            Try
                If _group = String.Empty Then
                    ' FindField runs only for an empty group. An exception from it is logged with
                    ' DisplayName2 and gives False, not a thrown error.
                    Dim field As FieldDefinition = _webContext.Properties.FindField(DisplayName2)
                    If field IsNot Nothing AndAlso Object.Equals(field.FieldId2, FieldId2) Then
                        Return True
                    End If
                    Return False
                End If
                Return False
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.EquivalentFieldCheckFailed(), DisplayName2, ex.Message)
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' True when the DisplayName backing field holds text, the same value that SourceUrl returns.
    ''' </summary>
    Public ReadOnly Property HasSourceUrl() As Boolean
        Get
            If String.IsNullOrEmpty(DisplayName) Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property SourceUrl() As String
        Get
            Return DisplayName
        End Get
    End Property

    Public ReadOnly Property SourceType() As String
        Get
            Return _sourceType
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return ListName
        End Get
    End Property

    Public ReadOnly Property InternalId() As String
        Get
            Return FieldTitle
        End Get
    End Property

    Public ReadOnly Property StaticName() As String
        Get
            Return GroupName
        End Get
    End Property

    Public ReadOnly Property FieldRef() As String
        Get
            Return Formula
        End Get
    End Property

    Public ReadOnly Property IsSystemField() As Boolean
        Get
            Return Sortable
        End Get
    End Property

    Public ReadOnly Property IsFilterable() As Boolean
        Get
            Return Vertical
        End Get
    End Property

    Public ReadOnly Property IsDependentLookup() As Boolean
        Get
            Return Locked
        End Get
    End Property

    Public ReadOnly Property DefaultValue() As String
        Get
            Return Choices2
        End Get
    End Property

    Public ReadOnly Property Formula2() As String
        Get
            Return DefaultChoice
        End Get
    End Property

    Public ReadOnly Property IsRequired() As Boolean
        Get
            Return Filterable
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the EnforceUnique backing field. The setter works on the schema element's
    ''' attribute and server state, and leaves that field as it is.
    ''' </summary>
    Public Property IsHiddenFromForm() As Boolean
        Get
            Return EnforceUnique
        End Get
        Set(ByVal value As Boolean)
            Try
                ' The old text is kept so that a failed push can be rolled back. If the attribute
                ' is missing, the lookup yields Nothing, .Value throws, and the catch logs it
                ' without changing anything.
                Dim oldValue As String = SchemaElement.Attributes(ResourceStrings.HiddenFromFormAttribute()).Value
                ' Written as "TRUE" or "FALSE"; Boolean.ToString gives "True"/"False", and ToUpper
                ' turns that into capitals.
                SchemaElement.Attributes(ResourceStrings.HiddenFromFormAttribute()).Value = value.ToString().ToUpper()
                ' When PushToServer returns False the local XML is restored, so the element does
                ' not claim a value the server did not accept. An exception from the push skips
                ' this restore and is only logged.
                If Not PushToServer() Then
                    SchemaElement.Attributes(ResourceStrings.HiddenFromFormAttribute()).Value = oldValue
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.HiddenFromFormAttribute(), ex.Message)
            End Try
        End Set
    End Property

    Public ReadOnly Property IsCustomized() As Boolean
        Get
            Return AllowMultiple
        End Get
    End Property

    Public ReadOnly Property IsCalculated() As Boolean
        Get
            Return ShowInForms
        End Get
    End Property

    Public ReadOnly Property AllowsDeletion() As Boolean
        Get
            Return ShowInViews
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Return Hidden
        End Get
    End Property

    Public ReadOnly Property IsIndexed() As Boolean
        Get
            Return Sealed
        End Get
    End Property

    Public ReadOnly Property IsHidden() As Boolean
        Get
            Return Required
        End Get
    End Property

    Public ReadOnly Property IsSortable() As Boolean
        Get
            Return [ReadOnly]
        End Get
    End Property

    Public ReadOnly Property FromBaseType() As Boolean
        Get
            Return Indexed
        End Get
    End Property

    Public ReadOnly Property TypeName() As String
        Get
            Return FieldName
        End Get
    End Property

    Public ReadOnly Property FieldId2() As Guid
        Get
            Return FieldId
        End Get
    End Property

    Public ReadOnly Property LookupList() As String
        Get
            Return FieldType
        End Get
    End Property

    ''' <summary>
    ''' Returns False when either IsSystemField or FromBaseType is True, and True otherwise.
    ''' </summary>
    Public ReadOnly Property IsCopyable() As Boolean
        Get
            If IsSystemField OrElse FromBaseType Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property TypeAsText() As String
        Get
            Return _typeAsText
        End Get
    End Property

    ''' <summary>
    ''' An empty or Nothing text gives False. Text that differs case-insensitively from
    ''' DefaultTypeAsText gives True. Text equal to the default gives False only when the field is
    ''' Sortable, has the built-in source type, or has the built-in type name; otherwise it gives
    ''' True.
    ''' </summary>
    Public ReadOnly Property HasCustomTypeText() As Boolean
        Get
            If String.IsNullOrEmpty(_typeAsText) Then
                Return False
            End If
            If String.Equals(_typeAsText, ResourceStrings.DefaultTypeAsText(), StringComparison.InvariantCultureIgnoreCase) Then
                ' Or evaluates all three tests. String.Equals with a Nothing _sourceType or
                ' FieldName returns False rather than throwing.
                If Sortable Or String.Equals(_sourceType, ResourceStrings.BuiltInSourceType(), StringComparison.InvariantCultureIgnoreCase) Or String.Equals(FieldName, ResourceStrings.BuiltInFieldTypeName(), StringComparison.InvariantCultureIgnoreCase) Then
                    Return False
                End If
                Return True
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property Choices() As System.Collections.Specialized.StringCollection
        Get
            Return _choices
        End Get
    End Property

    Public ReadOnly Property HasChoices() As Boolean
        Get
            Return Versioned
        End Get
    End Property

    ''' <summary>
    ''' Reads ListContext on every call, so a Nothing list context throws a NullReferenceException
    ''' here. The two handled modes overwrite the stored flag; any other mode returns the previous
    ''' value.
    ''' </summary>
    Public ReadOnly Property AddsNewFillInValues() As Boolean
        Get
            Select Case ListContext.FillInAppendMode
                Case Pelvera.SharePoint.Remoting.FillInFieldAppendType.DoNotAddNewValues
                    _addsNewFillInValues = False
                Case Pelvera.SharePoint.Remoting.FillInFieldAppendType.AlwaysAddNewValues
                    _addsNewFillInValues = True
            End Select
            Return _addsNewFillInValues
        End Get
    End Property

    Public ReadOnly Property HelpText() As String
        Get
            Return Subtype
        End Get
    End Property

    Public Property OwnerSite() As SharePointWeb
        Get
            Return _ownerSite
        End Get
        Set(ByVal value As SharePointWeb)
            _ownerSite = value
        End Set
    End Property

    Public ReadOnly Property FieldGuidText() As String
        Get
            Return MinValue
        End Get
    End Property

    ''' <summary>
    ''' True only if MinValue (the FieldGuidText value) parses as a Guid. Any exception from the
    ''' Guid constructor, such as a format error on "abc" or Nothing, gives False.
    ''' </summary>
    Private ReadOnly Property IsValidGuid() As Boolean
        Get
            Dim valid As Boolean = True
            Try
                Dim id As New Guid(MinValue)
            Catch ex As Exception
                valid = False
            End Try
            Return valid
        End Get
    End Property

    Public ReadOnly Property InternalFieldName() As String
        Get
            Return MaxValue
        End Get
    End Property

    Public ReadOnly Property ListContext() As ListDefinition
        Get
            Return _listContext
        End Get
    End Property

    Public ReadOnly Property Site() As SharePointWeb
        Get
            Return _webContext
        End Get
    End Property

    Public ReadOnly Property SchemaElement() As Xml.XmlElement
        Get
            Return _schemaElement
        End Get
    End Property

    Public ReadOnly Property ParentElement() As Xml.XmlElement
        Get
            Return _parentElement
        End Get
    End Property

    Public ReadOnly Property SourceSchema() As String
        Get
            Return _sourceSchema
        End Get
    End Property

    Public ReadOnly Property SchemaNamespace() As String
        Get
            Return _schemaNamespace
        End Get
    End Property

    Public ReadOnly Property SchemaVersion() As String
        Get
            Return _schemaVersion
        End Get
    End Property

    Public ReadOnly Property LookupSchemaXml() As String
        Get
            Return _lookupSchemaXml
        End Get
    End Property

    ''' <summary>
    ''' True only when TypeName differs from NoLookupSchemaTypeName and _lookupSchemaXml is
    ''' non-empty. And evaluates both sides.
    ''' </summary>
    Public ReadOnly Property HasLookupSchema() As Boolean
        Get
            Return Not (TypeName = ResourceStrings.NoLookupSchemaTypeName()) And Not String.IsNullOrEmpty(_lookupSchemaXml)
        End Get
    End Property

    Public ReadOnly Property ListTitle() As String
        Get
            Return _listTitle
        End Get
    End Property

    Public ReadOnly Property OwnerList() As ListDefinition
        Get
            Return _ownerList
        End Get
    End Property

    Public ReadOnly Property FieldMap() As Dictionary(Of String, String)
        Get
            Return Mappings
        End Get
    End Property

    Public Property UseCustomDefault() As Boolean
        Get
            Return IsCalculated2
        End Get
        Set(ByVal value As Boolean)
            IsCalculated2 = value
        End Set
    End Property

    Public ReadOnly Property ParentFieldName() As String
        Get
            Return _parentFieldName
        End Get
    End Property

    Public ReadOnly Property EntityName() As String
        Get
            Return _entityName
        End Get
    End Property

    Public ReadOnly Property RelationshipName() As String
        Get
            Return _relationshipName
        End Get
    End Property

    Public ReadOnly Property MappedName() As String
        Get
            Return _mappedName
        End Get
    End Property

    Public ReadOnly Property GroupingName() As String
        Get
            Return _groupingName
        End Get
    End Property

    Public ReadOnly Property AltName() As String
        Get
            Return Description
        End Get
    End Property

    ''' <summary>
    ''' Answers once per instance and keeps the answer. The chain is: an owner list whose site major
    ''' version is 2 or higher, a Lookup or LookupMulti type, a non-empty FieldGuidText and
    ''' InternalFieldName, a list found by that id, and a field found by that name. Only then, for a
    ''' target field that is not customized with more items than ItemsPerPage, does CheckListAccess
    ''' decide the result. Every other branch, and any exception, stores False.
    ''' </summary>
    Public ReadOnly Property IsEligibleForVersioning() As Boolean
        Get
            If _hasCachedValidity Then
                Return _cachedValidity
            End If
            Dim lookupList As ListDefinition
            Dim itemsPerPage As Integer
            Dim lookupField As FieldDefinition
            Dim itemCount As Integer
            Dim lookupFieldName As String
            Dim lookupCustomized As Boolean
            Try
                If _ownerList IsNot Nothing AndAlso CInt(_ownerList.Context.Version.Major) >= 2 Then
                    If TypeName = ResourceStrings.LookupTypeName() Or TypeName = ResourceStrings.LookupMultiTypeName() Then
                        If Not String.IsNullOrEmpty(FieldGuidText) AndAlso Not String.IsNullOrEmpty(InternalFieldName) Then
                            ' The target list is resolved from FieldGuidText through the site
                            ' context, and the target field is then read from that list by
                            ' InternalFieldName.
                            lookupList = _ownerList.Context.GetSiteCollectionById(FieldGuidText)
                            If lookupList IsNot Nothing Then
                                itemCount = lookupList.ItemCount
                                itemsPerPage = lookupList.ItemsPerPage
                                lookupField = lookupList.Fields(InternalFieldName)
                                If lookupField IsNot Nothing Then
                                    lookupCustomized = lookupField.IsCustomized
                                    lookupFieldName = lookupField.InternalName
                                    ' ParentItem is recorded before the item-count test, so it is
                                    ' set even when the result ends up False.
                                    ParentItem = lookupField
                                    ' The comparison is strict. For example, 5000 items with 100
                                    ' per page goes on to CheckListAccess, while 100 items with
                                    ' 100 per page stores False.
                                    If Not lookupCustomized AndAlso itemCount > itemsPerPage Then
                                        _hasCachedValidity = True
                                        ' The has-flag is set before the call. If CheckListAccess
                                        ' throws, the catch still records False, so the check is
                                        ' not retried.
                                        _cachedValidity = CheckListAccess()
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.VersioningCheckMessage(), _cachedValidity, InternalName, FieldGuidText, InternalFieldName, lookupFieldName, lookupCustomized, itemCount, itemsPerPage)
                                    Else
                                        _hasCachedValidity = True
                                        _cachedValidity = False
                                    End If
                                Else
                                    _hasCachedValidity = True
                                    _cachedValidity = False
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.VersioningCheckMessage(), ResourceStrings.LookupFieldMissingText(), ResourceStrings.LookupFieldMissingDetail(), FieldGuidText, InternalFieldName)
                                End If
                            Else
                                _hasCachedValidity = True
                                _cachedValidity = False
                            End If
                        Else
                            _hasCachedValidity = True
                            _cachedValidity = False
                        End If
                    Else
                        _hasCachedValidity = True
                        _cachedValidity = False
                    End If
                Else
                    _hasCachedValidity = True
                    _cachedValidity = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.VersioningCheckMessage(), ex.Message)
                _hasCachedValidity = True
                _cachedValidity = False
            End Try
            Return _cachedValidity
        End Get
    End Property

    ''' <summary>
    ''' Uses the same once-only caching as IsEligibleForVersioning, but tests this field's own list.
    ''' For example, a field that is not customized, in a list with 300 items and 100 per page,
    ''' takes its result from HasRemoteFolderContent; any other combination stores False.
    ''' </summary>
    Public ReadOnly Property HasVersionGap() As Boolean
        Get
            If _hasCachedVersion Then
                Return _cachedVersion
            End If
            Dim itemsPerPage, itemCount As Integer
            Try
                ' A Nothing _ownerList throws here, and the catch turns that into a stored False.
                itemCount = _ownerList.ItemCount
                itemsPerPage = _ownerList.ItemsPerPage
                If Not IsCustomized AndAlso itemCount > itemsPerPage Then
                    _hasCachedVersion = True
                    _cachedVersion = HasRemoteFolderContent()
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.VersionGapCheckMessage(), _cachedVersion, InternalName, IsCustomized, itemCount, itemsPerPage)
                Else
                    _hasCachedVersion = True
                    _cachedVersion = False
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory(), ResourceStrings.VersionGapCheckMessage(), ex.Message)
                _hasCachedVersion = True
                _cachedVersion = False
            End Try
            Return _cachedVersion
        End Get
    End Property

#End Region

#Region "Entity Lookup..."

    ''' <summary>
    ''' Delegates to the request manager's ModernCollector, using the owner list's site context;
    ''' OwnerList must be set.
    ''' </summary>
    Public Function LookupEntity(ByVal entityName As String) As String
        Return OwnerList.Context.RequestManager.ModernCollector.LookupEntity(OwnerList.Context, entityName)
    End Function

    Public Function LoadEntityInstances(ByVal entityName As String, ByVal filterValue As String) As Microsoft.BusinessData.MetadataModel.Collections.EntityInstanceCollection
        ' Passes this field along with the site context, so the collector can see which field the
        ' entity instances are loaded for.
        Return OwnerList.Context.RequestManager.ModernCollector.LoadEntityInstances(OwnerList.Context, Me, entityName, filterValue)
    End Function

#End Region

#Region "Schema Attributes..."

    ''' <summary>
    ''' Copies the element's XML into a new document, adds the attribute there, and keeps the new
    ''' root as the schema element. The original element and _parentElement stay as they were. An
    ''' attribute with the same name is replaced, and a name that is not a valid XML name throws
    ''' from CreateAttribute.
    ''' </summary>
    Public Sub SetAttribute(ByVal name As String, ByVal value As String)
        Dim doc As New Xml.XmlDocument()
        doc.LoadXml(_schemaElement.OuterXml)
        Dim attribute As Xml.XmlAttribute = doc.CreateAttribute(name)
        attribute.Value = value
        doc.DocumentElement.Attributes.Append(attribute)
        _schemaElement = doc.DocumentElement
    End Sub

#End Region


End Class
End Namespace
