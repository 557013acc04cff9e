' Builds and reads back an XML collection of field definitions for copying SharePoint columns from
' a source list or web to a target. AddFieldSchema (list level) and AddSiteFieldSchema (web level)
' each take one FieldDefinition, parse its schema through ParseFieldElement, check and rewrite its
' references by field type against external mappings, taxonomy mappings, users and lookup lists,
' and, when accepted, wrap it through CreateFieldSchema or CreateSiteFieldSchema and append it to
' _fieldcollectionSchema. GenerateSOMSchema and GenerateSOMSchemaSite later turn such wrapper
' elements into SchemaBinding arrays sorted by GetFieldTypeOrder. The Add methods set
' _taxonomyNamespace and _complianceNamespace, which the Generate methods read, so fields of those
' types must pass through an Add call on the same instance first. The string properties such as
' FieldName, FieldTitle, TaxonomyId and LookupSourceName act as per-call inputs to the fallback
' matching that CreateMissingFields switches on.
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Xml
Imports App.SharePointSync
Imports SharePointDefinition
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement
''' <summary>
''' One instance holds one source/target pairing. The three constructors fill different subsets of
''' the fields, so which members can run depends on the constructor used.
''' </summary>
Public Class SchemaGenerator
    ''' <summary>
    ''' Source and target webs and lists. The list constructor derives _sourceWeb from the source
    ''' list's Context, and the existing-schema constructor derives _targetWeb from the target
    ''' list's Context.
    ''' </summary>
    Dim _sourceWeb As SharePointWeb, _targetWeb As SharePointWeb, _sourceList As ListDefinition, _targetList As ListDefinition
    ''' <summary>
    ''' Its ToString() text becomes the action child of every wrapper. The first and third
    ''' constructors set it to FieldDoNotCreater; the existing-schema constructor leaves it at the
    ''' enum's default value.
    ''' </summary>
    Dim _fieldAction As FieldAction
    ''' <summary>
    ''' Its ToString() text becomes the command child of every wrapper. It is set to DonotOverwrite
    ''' in the first and third constructors only.
    ''' </summary>
    Dim _command As Command
    ''' <summary>
    ''' Root element that collects the accepted field wrappers. The Else branch of both Add methods
    ''' also searches it for fields added earlier, so the order in which fields are added matters
    ''' there.
    ''' </summary>
    Dim _fieldcollectionSchema As XElement
    Dim _stsProvider As StsProvider
    Dim _credential As NetworkCredential = Nothing
    Dim _listCollector As ListCollector, _connection As SharePointConnection
    Dim _errorLogWriter As IErrorLogWriter
    ''' <summary>
    ''' External mappings, matched on Key and read for Label, Description and Tags. The field
    ''' initializer gives an empty list, but the first and third constructors replace it with the
    ''' caller's argument, which may be Nothing.
    ''' </summary>
    Dim _externalMappings As New List(Of TextBundle)
    ''' <summary>
    ''' Taxonomy mappings, matched case-insensitively on Kind and read for Category and Title.
    ''' </summary>
    Dim _taxonomyMappings As New List(Of TemplateRecord)
    ''' <summary>
    ''' Default namespace of the most recent taxonomy field parsed by an Add method. Each taxonomy
    ''' field overwrites it, so the last one wins, and the Generate methods use it to find the inner
    ''' field element of taxonomy wrappers.
    ''' </summary>
    Dim _taxonomyNamespace As XNamespace
    ''' <summary>
    ''' Default namespace of the most recent ResourceStrings.had() field seen by an Add method; the
    ''' Generate methods use it in the same way as _taxonomyNamespace.
    ''' </summary>
    Dim _complianceNamespace As XNamespace
    ''' <summary>
    ''' Name of the target list searched by the lookup fallback when CreateMissingFields is True.
    ''' </summary>
    Dim _lookupSourceName As String
    ''' <summary>
    ''' Per-field inputs set through the properties below before each Add call. The Add methods read
    ''' _fieldName, _fieldTitle and _taxonomyId only on their fallback paths.
    ''' </summary>
    Dim _fieldName As String, _taxonomyTermName As String, _taxonomyId As String, _valueSetting As String, _fieldTitle As String
    ''' <summary>
    ''' Set to True only by the web-to-web constructor.
    ''' </summary>
    Dim _isSiteLevel As Boolean = False
    ''' <summary>
    ''' Field type names for which ParseFieldElement takes the regex-cleaning path;
    ''' InitializeSimpleFieldTypes fills it.
    ''' </summary>
    Dim _simpleFieldTypes As New List(Of String)

    Public Delegate Sub FieldElementHandler(ByVal field As XElement)

    ''' <summary>
    ''' Instantiates the Field Schema with the specified SharePoint fields to column mappings.
    ''' </summary>
    ''' <param name="sourceList">Source Objects</param>
    ''' <param name="targetList">Target Objects</param>
    ''' <param name="externalMappings">External Object Column mapping</param>
    ''' <param name="taxonomyMappings">Taxonomy Column mapping</param>
    Public Sub New(ByVal sourceList As ListDefinition, ByVal targetList As ListDefinition, ByVal externalMappings As List(Of TextBundle), ByVal taxonomyMappings As List(Of TemplateRecord), ByVal targetWeb As SharePointWeb)
        Me._sourceList = sourceList
        Me._targetList = targetList
        ' The source web comes from the list, so sourceList must not be Nothing here.
        Me._sourceWeb = _sourceList.Context
        Me._targetWeb = targetWeb
        ' Default action and command, written into each wrapper by CreateFieldSchema and
        ' CreateSiteFieldSchema.
        Me._fieldAction = FieldAction.FieldDoNotCreater
        Me._command = Command.DonotOverwrite
        ' Creates a fresh, empty root for the wrappers, named by ResourceStrings.ely() in no
        ' namespace.
        Dim d As New XElement(XNamespace.Get("").GetName(ResourceStrings.ely()))
        ' Adding an empty string gives the element empty text content, so it serializes with a
        ' separate closing tag instead of as a self-closing element.
        d.Add("")
        Me._fieldcollectionSchema = d
        ' The caller's lists are stored by reference, so entities later appended through AddEntity
        ' also show up in the caller's list.
        Me._externalMappings = externalMappings
        Me._taxonomyMappings = taxonomyMappings
        ' The list must be filled before any call to ParseFieldElement, which is why every
        ' constructor ends with this call.
        Me.InitializeSimpleFieldTypes()
    End Sub

    ''' <summary>
    ''' Instantiates the Field Collection schema with collection of existing fields
    ''' </summary>
    ''' <param name="existingSchema">Existing Field Collection Schema</param>
    ''' <param name="targetList">TargetObjects</param>
    Public Sub New(ByVal existingSchema As XElement, ByVal targetList As ListDefinition)
        ' Adopts a caller's schema, so new Add calls append to it and the Else-branch lookups in
        ' the Add methods see the fields it already holds. _sourceWeb, _sourceList and the mapping
        ' lists are not set by this constructor.
        Me._fieldcollectionSchema = existingSchema
        Me._targetList = targetList
        ' The target web is taken from the list, so targetList must not be Nothing.
        Me._targetWeb = _targetList.Context
        Me.InitializeSimpleFieldTypes()
    End Sub

    ''' <summary>
    ''' Instantiates the Field Schema with the specified SharePoint fields to column mappings.
    ''' </summary>
    ''' <param name="sourceWeb">Source Objects</param>
    ''' <param name="targetWeb">Target Objects</param>
    ''' <param name="externalMappings">External Object Column mapping</param>
    ''' <param name="taxonomyMappings">Taxonomy Column mapping</param>
    Public Sub New(ByVal sourceWeb As SharePointWeb, ByVal targetWeb As SharePointWeb, ByVal externalMappings As List(Of TextBundle), ByVal taxonomyMappings As List(Of TemplateRecord))
        ' Web-level setup: no lists are set, so _sourceList and _targetList stay Nothing.
        ' GenerateSOMSchemaSite and SiteContainsField work only from the webs.
        Me._sourceWeb = sourceWeb
        Me._targetWeb = targetWeb
        Me._fieldAction = FieldAction.FieldDoNotCreater
        Me._command = Command.DonotOverwrite
        ' Same fresh, empty root as the list constructor; Add("") gives it empty content rather
        ' than a self-closing form.
        Dim d As New XElement(XNamespace.Get("").GetName(ResourceStrings.ely()))
        d.Add("")
        Me._fieldcollectionSchema = d
        Me._externalMappings = externalMappings
        Me._taxonomyMappings = taxonomyMappings
        Me._isSiteLevel = True
        Me.InitializeSimpleFieldTypes()
    End Sub
    ''' <summary>
    ''' The getter returns the live root element, not a copy. Assigning a new root redirects all
    ''' later Add calls and the Else-branch prefix search to that element.
    ''' </summary>
    Public Property FieldCollectionSchema() As XElement
        Get
            Return _fieldcollectionSchema
        End Get
        Set(ByVal value As XElement)
            _fieldcollectionSchema = value
        End Set
    End Property
    ''' <summary>
    ''' Read by the fallback paths: it must appear in the fallback entity's Tags, and the lookup
    ''' fallback compares it case-insensitively with DisplayName2.
    ''' </summary>
    Public Property FieldName() As String
        Get
            Return _fieldName
        End Get
        Set(ByVal value As String)
            _fieldName = value
        End Set
    End Property
    Public Property TaxonomyTermName() As String
        Get
            Return _taxonomyTermName
        End Get
        Set(ByVal value As String)
            _taxonomyTermName = value
        End Set
    End Property
    ''' <summary>
    ''' Key for the fallback taxonomy mapping, compared case-insensitively with TemplateRecord.Kind
    ''' when no mapping matches the resolved term path.
    ''' </summary>
    Public Property TaxonomyId() As String
        Get
            Return _taxonomyId
        End Get
        Set(ByVal value As String)
            _taxonomyId = value
        End Set
    End Property
    Public Property ValueSetting() As String
        Get
            Return _valueSetting
        End Get
        Set(ByVal value As String)
            _valueSetting = value
        End Set
    End Property
    ''' <summary>
    ''' Key for the fallback external mapping, compared ordinally with TextBundle.Key.
    ''' </summary>
    Public Property FieldTitle() As String
        Get
            Return _fieldTitle
        End Get
        Set(ByVal value As String)
            _fieldTitle = value
        End Set
    End Property
    ''' <summary>
    ''' Title of the target list that the lookup fallback searches for a column whose display name
    ''' equals FieldName.
    ''' </summary>
    Public Property LookupSourceName() As String
        Get
            Return _lookupSourceName
        End Get
        Set(ByVal value As String)
            _lookupSourceName = value
        End Set
    End Property
    ''' <summary>
    ''' Default False; while False, every fallback branch in the Add methods is skipped and an
    ''' unmatched field is rejected.
    ''' </summary>
    Dim _createMissingFields As Boolean = False
    Public Property CreateMissingFields() As Boolean
        Get
            Return _createMissingFields
        End Get
        Set(ByVal value As Boolean)
            _createMissingFields = value
        End Set
    End Property
    ''' <summary>
    ''' Creates the list when the constructor was given Nothing, then appends with no duplicate
    ''' check. The Add methods take the first match, so a later entity with an existing Key is never
    ''' picked.
    ''' </summary>
    Public Sub AddEntity(ByVal entity As TextBundle)
        If _externalMappings Is Nothing Then
            _externalMappings = New List(Of TextBundle)()
        End If
        _externalMappings.Add(entity)
    End Sub
    ''' <summary>
    ''' Turns a collection of wrappers in the shape built by CreateSiteFieldSchema into bindings,
    ''' dropping fields whose name already appears as a DisplayName2 among the target web's
    ''' Properties. A wrapper that throws is logged and skipped. The function returns Nothing when
    ''' the input is Nothing, when no wrapper survives, or when the outer Catch runs, because those
    ''' paths reach End Function without a Return.
    ''' </summary>
    Public Function GenerateSOMSchemaSite(ByVal fieldInfoSchema As XElement) As SchemaBinding()
        Dim siteFieldsSchema() As SchemaBinding
        ' Attribute on the inner field element whose value is compared with the target web's field
        ' display names.
        Dim fieldNameAttribute As XName = XNamespace.Get("").GetName(ResourceStrings.ekt())
        Dim SOMList As New List(Of SchemaBinding)
        Dim ns As XNamespace = XNamespace.None
        Try
            If fieldInfoSchema IsNot Nothing Then
                For Each fieldSchema As XElement In fieldInfoSchema.Elements()
                    Try
                        Dim fieldRef As XElement

                        ' The type text is the child that CreateSiteFieldSchema copies from the
                        ' field's ResourceStrings.egy() attribute. If the child is absent, .Value
                        ' throws and the per-item Catch skips this wrapper.
                        Dim fieldType As String = fieldSchema.Element(ns + ResourceStrings.hky()).Value
                        ' Fields of these types keep their own default namespace through
                        ' ParseFieldElement, so the inner element has to be looked up in the
                        ' namespace captured when that type was added.
                        If (fieldType = ResourceStrings.Έ()) Or (fieldType = ResourceStrings.Ή()) Then
                            fieldRef = fieldSchema.Element(_taxonomyNamespace + ResourceStrings.fev())
                        ElseIf (fieldType = ResourceStrings.had()) Then
                            fieldRef = fieldSchema.Element(_complianceNamespace + ResourceStrings.fev())
                        Else
                            fieldRef = fieldSchema.Element(ns + ResourceStrings.fev())
                        End If
                        ' XName.ToString() writes a namespaced name as the namespace in braces
                        ' followed by the local name. This suffix test therefore finds the inner
                        ' element in any namespace, taking the first child whose name ends with
                        ' ResourceStrings.fev(), compared without regard to case.
                        If fieldRef Is Nothing Then
                            For Each childElement As XElement In fieldSchema.Elements()
                                If childElement.Name.ToString().EndsWith(ResourceStrings.fev(), StringComparison.InvariantCultureIgnoreCase) Then
                                    fieldRef = childElement
                                    Exit For
                                End If
                            Next
                        End If
                        ' Both stay empty if their child is missing. The Catch logs and goes on,
                        ' so showInfo can already hold a value when the read of valueInfo fails,
                        ' and the binding is still built.
                        Dim showInfo As String = String.Empty
                        Dim valueInfo As String = String.Empty
                        Try
                            showInfo = fieldSchema.Element(ns + ResourceStrings.enr()).Value
                            valueInfo = fieldSchema.Element(ns + ResourceStrings.goh()).Value
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hnc(), ex.Message)
                        End Try

                        ' If no inner element was found, fieldRef is Nothing and this line throws,
                        ' so the per-item Catch logs and skips the wrapper. The comparison with
                        ' target display names is ordinal and case-sensitive.
                        If Not SiteContainsField(CType(fieldRef.Attribute(fieldNameAttribute), String)) Then
                            ' SchemaBinding takes an XmlElement, so the LINQ to XML element is
                            ' converted through a reader first.
                            Dim fieldBinding As New SchemaBinding(ToXmlElement(fieldRef), valueInfo, showInfo)
                            SOMList.Add(fieldBinding)
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hmz(), ResourceStrings.hnd())
                        End If
                    Catch ex2 As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hne(), ex2.Message)
                    End Try
                Next

                If SOMList.Count > 0 Then
                    ' GetFieldTypeOrder gives ResourceStrings.gve() types 1 and all others 0. LINQ
                    ' ordering is stable, so those bindings move to the end while the rest keep
                    ' their input order: [gve A, B, gve C, D] becomes [B, D, A, C]. The key is
                    ' evaluated here, outside the per-item Try, so an exception while reading it
                    ' reaches the outer Catch and the method returns Nothing for the whole batch.
                    Dim orderedSchema = From binding In SOMList Order By GetFieldTypeOrder(binding.Schema.Attributes(ResourceStrings.egy()).Value) Ascending Select binding
                    If orderedSchema.Count > 0 Then
                        siteFieldsSchema = orderedSchema.ToArray()
                        Return siteFieldsSchema
                    End If
                End If
            Else
                ' Nothing input is only logged; the function then returns Nothing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hne(), ResourceStrings.hna())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hnf(), ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' List-level counterpart of GenerateSOMSchemaSite with the same lookup rules for the inner
    ''' field element and the same ordering. It applies no target-presence filter, so every wrapper
    ''' that can be read becomes a binding, and each wrapper is logged in full first.
    ''' </summary>
    Public Function GenerateSOMSchema(ByVal fieldInfoSchema As XElement) As SchemaBinding()
        Dim listFieldsSchema() As SchemaBinding
        Dim ListSOM As New List(Of SchemaBinding)
        Dim ns As XNamespace = XNamespace.None
        Try
            If fieldInfoSchema IsNot Nothing Then
                For Each fieldSchema As XElement In fieldInfoSchema.Elements()
                    Try
                        Dim fieldRef As XElement
                        Dim fieldType As String = fieldSchema.Element(ns + ResourceStrings.hky()).Value
                        If (fieldType = ResourceStrings.Έ()) Or (fieldType = ResourceStrings.Ή()) Then
                            ' Depends on _taxonomyNamespace, which only the Add methods assign, so
                            ' taxonomy wrappers must come from an Add call on this instance.
                            fieldRef = fieldSchema.Element(_taxonomyNamespace + ResourceStrings.fev())
                        ElseIf (fieldType = ResourceStrings.had()) Then
                            fieldRef = fieldSchema.Element(_complianceNamespace + ResourceStrings.fev())
                        Else
                            fieldRef = fieldSchema.Element(ns + ResourceStrings.fev())
                        End If
                        ' Suffix fallback over the brace-qualified child names, so the inner field
                        ' is found whatever its namespace.
                        If fieldRef Is Nothing Then
                            For Each childElement As XElement In fieldSchema.Elements()
                                If childElement.Name.ToString().EndsWith(ResourceStrings.fev(), StringComparison.InvariantCultureIgnoreCase) Then
                                    fieldRef = childElement
                                    Exit For
                                End If
                            Next
                        End If
                        ' Logs the raw wrapper before its parts are read, so a later failure can
                        ' be matched to its input.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hmx(), fieldSchema.ToString)
                        Dim showInfo As String = String.Empty
                        Dim valueInfo As String = String.Empty
                        ' Missing show or value children are logged without dropping the field;
                        ' the binding gets whatever was read before the failure.
                        Try
                            showInfo = fieldSchema.Element(ns + ResourceStrings.enr()).Value
                            valueInfo = fieldSchema.Element(ns + ResourceStrings.goh()).Value
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hmy(), ex.Message)
                        End Try
                        ' A Nothing fieldRef makes ToXmlElement throw, and the per-item Catch then
                        ' drops only this wrapper.
                        Dim fieldBinding As New SchemaBinding(ToXmlElement(fieldRef), valueInfo, showInfo)
                        ListSOM.Add(fieldBinding)
                    Catch ex2 As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hmz(), ex2.Message)
                    End Try
                Next
                If ListSOM.Count > 0 Then

                    ' Stable sort that moves ResourceStrings.gve() types after all others; an
                    ' exception here is caught by the outer Catch and the function returns
                    ' Nothing.
                    Dim orderedSchema = From binding In ListSOM Order By GetFieldTypeOrder(binding.Schema.Attributes(ResourceStrings.egy()).Value) Ascending Select binding
                    If orderedSchema.Count > 0 Then
                        listFieldsSchema = orderedSchema.ToArray()
                        Return listFieldsSchema
                    End If
                End If
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hmz(), ResourceStrings.hna())
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hnb(), ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Copies each source child's ResourceStrings.fev() element into a new ResourceStrings.hmv()
    ''' element, which carries the child's position and the target list's DefaultViewUrl. It then
    ''' sends the batch to the target list through UpdateListFromXml. It returns True even when
    ''' sourceFields is Nothing or nothing was sent, and False only when an exception occurs.
    ''' </summary>
    Public Function BuildTaxonomyElement(ByVal sourceFields As XElement) As Boolean
        Try
            Dim fieldsName As XName, taxonomyFieldName As XName, indexAttribute As XName, viewUrlAttribute As XName
            Dim ns As XNamespace = XNamespace.Get("")
            ' All names are in no namespace, so the element and attribute names match only
            ' unqualified markup.
            fieldsName = ns.GetName(ResourceStrings.ely())
            taxonomyFieldName = ns.GetName(ResourceStrings.hmv())
            indexAttribute = ns.GetName(ResourceStrings.ebn())
            viewUrlAttribute = ns.GetName(ResourceStrings.hmw())
            Dim ListRef As XElement = Nothing
            Dim TargetListRef As XElement = Nothing
            Dim targetTaxmapingList As XElement = Nothing
            Dim TargetTaxRef As XElement = Nothing
            Dim trCount As Integer = 0
            If sourceFields IsNot Nothing Then
                ListRef = sourceFields
                ' Batch root that holds one wrapper per source child that has a
                ' ResourceStrings.fev() element.
                TargetListRef = New XElement(fieldsName)
                TargetListRef.Add("")
                targetTaxmapingList = New XElement(fieldsName)
                targetTaxmapingList.Add("")
                Dim taxFieldRef As XElement = Nothing
                Dim TrefName As XElement = Nothing
                Dim taxmapField As XElement = Nothing
                For Each fieldRef As XElement In ListRef.Elements()
                    ' A wrapper is built for every child but added to the batch only when the
                    ' child has the element.
                    TrefName = New XElement(taxonomyFieldName)
                    TrefName.Add("")
                    ' The index records the child's position among all source children, not among
                    ' the wrappers kept.
                    TrefName.SetAttributeValue(indexAttribute, CStr(trCount))
                    If (fieldRef.Element(ResourceStrings.fev()) IsNot Nothing) Then
                        ' The lookup uses a name in no namespace, so a child whose inner element
                        ' has a namespace is skipped.
                        taxmapField = fieldRef.Element(ResourceStrings.fev())
                        ' The element already has a parent in the source tree, so LINQ to XML adds
                        ' a copy and sourceFields is left unchanged.
                        TrefName.Add(taxmapField)
                        ' Every wrapper gets the same view URL, so _targetList must have been set
                        ' by the list or existing-schema constructor.
                        TrefName.SetAttributeValue(viewUrlAttribute, _targetList.DefaultViewUrl)
                        TargetListRef.Add(TrefName)
                    End If
                    ' Runs for skipped children too: source children [has, lacks, has] give
                    ' wrappers with indexes 0 and 2.
                    trCount = trCount + 1
                Next
                Dim xpathlist As XmlElement
                xpathlist = ToXmlElement(TargetListRef)
                ' Skips the server call when no child had a ResourceStrings.fev() element.
                If xpathlist.ChildNodes.Count <> 0 Then
                    ' The target list is addressed by its ListId text within the target web's
                    ' SiteUrl.
                    _targetWeb.Connection.LegacyCollector.UpdateListFromXml(_targetWeb.SiteUrl, _targetList.ListId.ToString(), xpathlist)
                End If
            End If
            Return True
        Catch ex2 As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.gyk(), ResourceStrings.eam(), ex2.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    '''  Creates and adds the field schema for site field value, active directory field and column mapping.
    ''' </summary>
    ''' <param name="sourceField">Source fields information with column mapping details.</param>
    ''' <returns> returns Boolean value to indicate whether the schema is added or not.</returns>
    Public Function AddSiteFieldSchema(ByVal sourceField As FieldDefinition, ByRef errorMessage As String) As Boolean
        ' Web-level field admission. The source schema is parsed into a new element, the branch
        ' for its TypeName decides whether every reference it holds can be resolved in the target,
        ' and attributes on the parsed copy are rewritten along the way. An accepted field is
        ' wrapped by CreateSiteFieldSchema and appended. errorMessage is written only on specific
        ' rejection paths, so callers should clear it before each call. There is no Try here, so
        ' exceptions from lookups reach the caller.
        Dim fieldSchema As XElement
        Dim Schema As XElement
        Dim isAdd As Boolean
        Dim isRelationship As Boolean
        Dim ns As XNamespace = XNamespace.Get("")
        ' Attribute names are created in no namespace, so SetAttributeValue adds unqualified
        ' attributes even when the field element has a default namespace.
        Dim labelAttribute As XName = ns.GetName(ResourceStrings.elq())
        Dim keyAttribute As XName = ns.GetName(ResourceStrings.hlc())
        Dim descriptionAttribute As XName = ns.GetName(ResourceStrings.elp())
        Dim fieldAttribute As XName = ns.GetName(ResourceStrings.hld())
        Dim fieldNameAttribute As XName = ns.GetName(ResourceStrings.ekt())
        Dim webIdAttribute As XName = ns.GetName(ResourceStrings.ªЄ())
        Dim listAttribute As XName = ns.GetName(ResourceStrings.hew())
        Dim showFieldAttribute As XName = ns.GetName(ResourceStrings.hle())
        Dim targetIdAttribute As XName = ns.GetName(ResourceStrings.hlf())
        Dim userAttribute As XName = ns.GetName(ResourceStrings.hlg())
        Dim defaultValueAttribute As XName = ns.GetName(ResourceStrings.hmj())
        Dim titleAttributeName As XName = ns.GetName(ResourceStrings.efn())
        fieldSchema = Nothing
        Schema = Nothing
        isAdd = False
        isRelationship = False
        ' Logs the source schema before parsing, so a parse failure can be traced to its input.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hmk(), sourceField.SchemaElement.OuterXml)
        ' ParseFieldElement returns a newly parsed tree, so the edits below never touch
        ' sourceField.SchemaElement.
        Schema = ParseFieldElement(sourceField.SchemaElement)
        Select Case sourceField.TypeName
            ' Resolution order for this type: a mapping whose Key equals the source
            ' SchemaNamespace; then, with CreateMissingFields, a mapping keyed by FieldTitle whose
            ' Tags contain FieldName; otherwise an error. When there are no mappings at all, the
            ' field is accepted only if source and target resolve to the same URL.
            Case ResourceStrings.gyh()

                Dim schemaNamespace As String = sourceField.SchemaNamespace
                Dim schemaVersion As String = sourceField.SchemaVersion
                Dim sourceSchema As String = sourceField.SourceSchema

                If _externalMappings IsNot Nothing Then
                    ' String.Equals without a comparison argument is ordinal and case-sensitive,
                    ' unlike the case-insensitive matches used elsewhere.
                    Dim entities = From entity In _externalMappings Where String.Equals(entity.Key, schemaNamespace) Select entity
                    If entities.Count > 0 Then
                        isRelationship = True
                        Dim matchedEntity = entities.First()
                        ' Only the Label is taken from a direct match; the other attributes keep
                        ' their source values.
                        Schema.SetAttributeValue(labelAttribute, matchedEntity.Label)
                    ElseIf _createMissingFields Then
                        Dim entitlist = From entity In _externalMappings Where String.Equals(entity.Key, _fieldTitle) Select entity
                        If entitlist.Count > 0 Then
                            Dim fallbackEntity = entitlist.First()
                            ' The fallback entity supplies key, description and label even when it
                            ' is then rejected below; a rejected schema is simply not appended.
                            Schema.SetAttributeValue(keyAttribute, fallbackEntity.Key)
                            Schema.SetAttributeValue(descriptionAttribute, fallbackEntity.Description)
                            Schema.SetAttributeValue(labelAttribute, fallbackEntity.Label)
                            If fallbackEntity.Tags.Contains(_fieldName) Then
                                Schema.SetAttributeValue(fieldAttribute, _fieldName)
                                isRelationship = True
                            Else
                                isRelationship = False
                                ' The message names both FieldName and FieldTitle so the caller
                                ' can see which pairing failed.
                                errorMessage = ResourceStrings.hli() & _fieldName & ResourceStrings.hlj() & _fieldTitle & ResourceStrings.gzh()
                            End If
                        Else
                            errorMessage = ResourceStrings.hlk() & _fieldTitle & ResourceStrings.hll()
                        End If
                    Else
                        errorMessage = ResourceStrings.hml() & schemaNamespace & ResourceStrings.hlm()
                    End If
                Else
                    ' Without mappings, the source's own namespace, schema and version can be
                    ' reused only when both lists live at the same resolved URL, compared without
                    ' regard to case.
                    If String.Equals(sourceField.OwnerList.Context.ResolvedUrl, _targetList.Context.ResolvedUrl, StringComparison.InvariantCultureIgnoreCase) Then
                        Schema.SetAttributeValue(keyAttribute, schemaNamespace)
                        Schema.SetAttributeValue(descriptionAttribute, sourceSchema)
                        Schema.SetAttributeValue(labelAttribute, schemaVersion)
                        Schema.SetAttributeValue(fieldAttribute, _fieldName)
                        isRelationship = True
                    Else
                        errorMessage = ResourceStrings.hmm() & schemaNamespace & ResourceStrings.hlm()
                    End If
                End If


            ' Copies the ResourceStrings.hlo() text into the ResourceStrings.hln() element when
            ' both exist. Then, if the ResourceStrings.hlp() element exists, requires that the
            ' join of its children against the source web's Properties yields as many results as
            ' there are children. For example, three children with two joined properties give 2 ≠
            ' 3, and the field is rejected.
            Case ResourceStrings.gve()
                If Schema.Element(ResourceStrings.hln()) IsNot Nothing AndAlso Schema.Element(ResourceStrings.hlo()) IsNot Nothing Then
                    Dim SiteColumnName As String = Schema.Element(ResourceStrings.hlo()).Value
                    Schema.Element(ResourceStrings.hln()).SetValue(SiteColumnName)
                End If
                If Schema.Element(ResourceStrings.hlp()) IsNot Nothing Then
                    Dim teamsiteChoice As XElement = Schema.Element(ResourceStrings.hlp())
                    Dim choicescount As Integer = teamsiteChoice.Elements().Count()
                    ' Each child's ResourceStrings.ekt() attribute is passed through
                    ' XmlConvert.DecodeName, which turns _xHHHH_ escapes back into characters
                    ' before comparing with the property Name. The list-level variant compares
                    ' without decoding.
                    Dim validchoicescount As IEnumerable(Of String) = From field As FieldDefinition In _sourceWeb.Properties
                                                                      Join fieldRef In teamsiteChoice.Elements()
                                                                      On field.Name Equals XmlConvert.DecodeName(CType(fieldRef.Attribute(fieldNameAttribute), String))
                                                                      Select field.DisplayName2
                    If Equals(validchoicescount.Count, choicescount) Then
                        isRelationship = True
                    Else
                        errorMessage = ResourceStrings.hmn()
                        isRelationship = False
                    End If
                Else
                    ' Without the ResourceStrings.hlp() element there is nothing to check, so the
                    ' field is accepted.
                    isRelationship = True
                End If
            ' Lookup fields: the source lookup list is found by id and its ListTitle is then
            ' matched by name in the target. The field is accepted when the target list has a
            ' column whose Name equals the source InternalFieldName. If it is not accepted and
            ' CreateMissingFields is True, the LookupSourceName/FieldName fallback is tried.
            Case ResourceStrings.dyw(), ResourceStrings.dyx()
                Dim lookupName As String
                Dim lookupListName As String = String.Empty
                Dim SPFieldID As String = sourceField.FieldGuidText
                lookupName = sourceField.InternalFieldName
                Dim isFound As Boolean = False
                Dim lookupListTitle As String = String.Empty
                Dim sourceUrl As String = sourceField.SourceUrl
                Dim lookupWeb As SharePointWeb = Nothing

                ' Searched first in the source web and then in its root web. If neither has it, no
                ' message is set here and only the fallback can accept the field.
                Dim sourceLookupList As ListDefinition = _sourceWeb.GetSiteCollectionById(SPFieldID)
                If sourceLookupList Is Nothing AndAlso _sourceWeb.RootWeb IsNot Nothing Then
                    ''Check in Parent list
                    sourceLookupList = _sourceWeb.RootWeb.GetSiteCollectionById(SPFieldID)
                End If
                If sourceLookupList IsNot Nothing Then
                    lookupListName = sourceLookupList.ListTitle
                    Dim templateType As Integer = sourceLookupList.TemplateType
                    lookupListTitle = sourceLookupList.Title
                    Dim targetLookupList As ListDefinition = _targetWeb.GetSiteCollectionByName(lookupListName)
                    If targetLookupList IsNot Nothing Then
                        Dim lookupList As ListDefinition = targetLookupList
                        Dim targetListName As String = lookupList.ListTitle
                        ' A second lookup by the same title; the list attribute is written only
                        ' when it finds a list.
                        Dim namedTargetList As ListDefinition = _targetWeb.GetSiteCollectionByName(targetListName)
                        If (sourceField.HasSourceUrl = True) Then
                            ' The web id attribute is replaced with the target web's id only when
                            ' the source field has a source URL.
                            Schema.SetAttributeValue(webIdAttribute, _targetWeb.WebId.ToString())
                        End If
                        If namedTargetList IsNot Nothing Then
                            Schema.SetAttributeValue(listAttribute, namedTargetList.Title)
                        End If
                        ' Ordinal, case-sensitive match of column Name against the source internal
                        ' field name.
                        Dim matchingColumns As IEnumerable(Of FieldDefinition) = From field As FieldDefinition In lookupList.Fields Where String.Equals(field.Name, lookupName) Select field
                        If matchingColumns.Count > 0 Then
                            isRelationship = True
                        Else
                            errorMessage = ResourceStrings.hlr() & lookupListName & ResourceStrings.hmo() & lookupName & ResourceStrings.hmp()
                        End If
                    Else
                        errorMessage = ResourceStrings.hlu() & lookupListName & ResourceStrings.hlv()
                    End If
                End If
                If Not isRelationship Then
                    If _createMissingFields Then
                        ' Fallback: the column is chosen by display name in the list named by
                        ' LookupSourceName, and the schema is pointed at that list and column. On
                        ' success errorMessage is reset to an empty string so an earlier failure
                        ' message does not survive.
                        Dim sourceFieldList As ListDefinition = _targetWeb.GetSiteCollectionByName(_lookupSourceName)
                        If sourceFieldList IsNot Nothing Then
                            Dim lookupSourceList As ListDefinition = sourceFieldList
                            Dim Lookupcolumn As IEnumerable(Of FieldDefinition) = From targetLookupColumn As FieldDefinition In lookupSourceList.Fields Where String.Equals(targetLookupColumn.DisplayName2, _fieldName, StringComparison.InvariantCultureIgnoreCase) Select targetLookupColumn
                            If Lookupcolumn.Count > 0 Then
                                Dim lookcolumnentity = Lookupcolumn.First()
                                Schema.SetAttributeValue(showFieldAttribute, lookcolumnentity.Name)
                                Schema.SetAttributeValue(listAttribute, lookupSourceList.Title)
                                errorMessage = ""
                                isRelationship = True
                            Else
                                errorMessage = ResourceStrings.hlr() & _lookupSourceName & ResourceStrings.hmo() & _fieldName & ResourceStrings.hlt()
                            End If
                        Else
                            errorMessage = ResourceStrings.hlu() & _lookupSourceName & ResourceStrings.hlv()
                        End If
                    End If
                End If

            ' Taxonomy fields: picks the web that holds the list named by ResourceStrings.hlw(),
            ' resolves the term path from ParentFieldName and looks it up in the taxonomy
            ' mappings, falling back to TaxonomyId when CreateMissingFields is True. On success it
            ' writes title and category into the field's customization properties.
            Case ResourceStrings.Έ(), ResourceStrings.Ή()

                Dim termName As String
                Dim TargetTaxonomyList As String = sourceField.RelationshipName
                Dim TargetTermSetName As String = sourceField.ParentFieldName
                Dim termCategory, termTitle, taxonomyListId As String
                termCategory = String.Empty
                termTitle = String.Empty
                taxonomyListId = String.Empty
                Dim taxonomyWeb As SharePointWeb = Nothing
                Dim fieldNamespace As XNamespace = Schema.GetDefaultNamespace()

                Dim isFallbackTerm As Boolean = False
                Dim taxonomyWebId As Guid
                ' Kept for the Generate methods, which need this namespace to find the inner field
                ' of taxonomy wrappers.
                _taxonomyNamespace = fieldNamespace
                ' Server versions of 2 or higher get the taxonomy web from the modern collector by
                ' the target SiteUrl; lower versions use the target web itself when it has no
                ' RootWeb, and otherwise its root.
                If CInt(_targetWeb.Version.ServerVersion) >= 2 Then
                    taxonomyWeb = CType(_targetWeb.Connection.ModernCollector.GetWeb(_targetWeb.SiteUrl), SharePointWeb)
                Else
                    If (_targetWeb IsNot Nothing AndAlso _targetWeb.RootWeb Is Nothing) Then
                        taxonomyWeb = _targetWeb
                    Else
                        taxonomyWeb = _targetWeb.FindRoot(_targetWeb)
                    End If
                End If
                If taxonomyWeb IsNot Nothing Then
                    Dim taxonomyList As ListDefinition
                    ' The list is dereferenced at once, so a taxonomy web without that list raises
                    ' an exception that reaches the caller.
                    taxonomyList = taxonomyWeb.GetSiteCollectionByName(ResourceStrings.hlw())
                    taxonomyListId = taxonomyList.ListId.ToString()
                    taxonomyWebId = taxonomyWeb.WebId
                End If
                ' The resolved term path is the key matched against TemplateRecord.Kind without
                ' regard to case.
                termName = sourceField.ResolveTermPath(TargetTermSetName)
                Dim termMappings As IEnumerable(Of TemplateRecord) = From taxDetails In _taxonomyMappings
                                                                     Where String.Equals(taxDetails.Kind, termName, StringComparison.InvariantCultureIgnoreCase)
                                                                     Select taxDetails
                If termMappings.Count > 0 Then
                    Dim termMapping As TemplateRecord = termMappings.First()
                    termCategory = termMapping.Category
                    termTitle = termMapping.Title
                    isRelationship = True
                Else
                    If _createMissingFields Then
                        Dim fallbackMappings = From taxmappingDetails In _taxonomyMappings
                                               Where String.Equals(taxmappingDetails.Kind, _taxonomyId, StringComparison.InvariantCultureIgnoreCase)
                                               Select taxmappingDetails
                        If fallbackMappings.Count > 0 Then
                            Dim termMapping As TemplateRecord = fallbackMappings.First()
                            termCategory = termMapping.Category
                            termTitle = termMapping.Title
                            isFallbackTerm = True
                            isRelationship = True
                        Else
                            errorMessage = ResourceStrings.hlx() & _taxonomyId & ResourceStrings.hly()
                            isRelationship = False
                        End If
                    Else
                        ' Without fallback, an empty term path and an unmatched path produce
                        ' different messages.
                        If String.IsNullOrEmpty(termName) = True Then
                            errorMessage = ResourceStrings.hlz()
                            isRelationship = False
                        Else
                            errorMessage = ResourceStrings.hma() & termName & ResourceStrings.hly()
                            isRelationship = False
                        End If
                    End If
                End If
                ' Holds an empty string when no taxonomy web was found.
                Schema.SetAttributeValue(listAttribute, taxonomyListId)
                Dim TargetTemplate As XElement
                TargetTemplate = Schema.Element(fieldNamespace + ResourceStrings.hkn())
                If isRelationship Then
                    ' At web level the target id attribute holds the target WebId; when no
                    ' taxonomy web was found, the web id attribute gets Guid.Empty as text.
                    Schema.SetAttributeValue(targetIdAttribute, _targetWeb.WebId.ToString())
                    Schema.SetAttributeValue(webIdAttribute, taxonomyWebId.ToString())
                    If TargetTemplate IsNot Nothing Then
                        TargetTemplate = TargetTemplate.Element(fieldNamespace + ResourceStrings.hko())

                        If TargetTemplate IsNot Nothing Then
                            Dim propertyNamespace As XNamespace
                            Dim customizationNamespace As XNamespace = TargetTemplate.GetDefaultNamespace()
                            ' The first ResourceStrings.hkp() property's default namespace is used
                            ' for all property lookups below. If that property is missing,
                            ' firstProperty is Nothing and the next line throws.
                            Dim firstProperty As XElement = TargetTemplate.Element(customizationNamespace + ResourceStrings.hkp())
                            propertyNamespace = firstProperty.GetDefaultNamespace()
                            Dim propertyNameElement As XElement = firstProperty.Element(propertyNamespace + ResourceStrings.ekt())
                            Dim firstPropertyName As String = propertyNameElement.Value

                            ' Chooses the property whose name child equals ResourceStrings.fex()
                            ' and gives its value child the mapped term title; only the first such
                            ' property is changed.
                            Dim titleProperties = From templateProperty In TargetTemplate.Elements() Where templateProperty.Element(propertyNamespace + ResourceStrings.ekt()).Value = ResourceStrings.fex() Select templateProperty
                            If titleProperties.Count > 0 Then

                                titleProperties.First().Element(propertyNamespace + ResourceStrings.fma()).Value = termTitle
                            End If
                            ' Same pattern for ResourceStrings.few(), which receives the mapped
                            ' category.
                            Dim categoryProperties = From templateProperty In TargetTemplate.Elements() Where templateProperty.Element(propertyNamespace + ResourceStrings.ekt()).Value = ResourceStrings.few() Select templateProperty
                            If categoryProperties.Count > 0 Then
                                categoryProperties.First().Element(propertyNamespace + ResourceStrings.fma()).Value = termCategory
                                isRelationship = True
                            End If
                        End If

                    End If

                End If



            ' User fields: the marker value ResourceStrings.eed() is accepted as it is. Any other
            ' value is resolved to a source user, mapped to a target user, and accepted only if
            ' the show-field name exists among the fields of the target root web's site
            ' collection. Attributes are read from a second parse of the source schema, while
            ' writes go to Schema.
            Case ResourceStrings.Ί(), ResourceStrings.Ό()
                Dim userName As String
                Dim userElement As XElement = ParseFieldElement(sourceField.SchemaElement)
                Dim sourceUserId, sourceLoginName, targetEmail, targetLoginName As String
                sourceUserId = String.Empty
                sourceLoginName = String.Empty
                targetEmail = String.Empty
                targetLoginName = String.Empty
                ' Casting an absent attribute to String gives Nothing, which the empty-value
                ' branch below tells apart from an empty string.
                userName = CType(userElement.Attribute(showFieldAttribute), String)
                Dim userValue As String = CType(userElement.Attribute(userAttribute), String)
                Dim userWeb As SharePointWeb = Nothing
                If Not String.IsNullOrEmpty(userValue) Then
                    If String.Equals(userValue, ResourceStrings.eed(), StringComparison.InvariantCultureIgnoreCase) Then
                        isRelationship = True
                    Else
                        ' The source user is looked up by ID, and the ResourceStrings.ekt() entry
                        ' of the result becomes the key for the target lookup.
                        Dim userDetails As Dictionary(Of String, String) = _sourceWeb.FindUsers(userValue, UserIDQueryType.ID, False)
                        If userDetails IsNot Nothing AndAlso userDetails.Count > 0 Then
                            sourceUserId = userDetails.Item(ResourceStrings.ekt()).ToString()
                            ' Dictionary.Item throws KeyNotFoundException when the entry is
                            ' missing, and here that exception reaches the caller.
                            targetEmail = _targetWeb.FindUsers(sourceUserId, UserIDQueryType.Automatic, True).Item(ResourceStrings.ebn()).ToString()
                            ' A value equal to ResourceStrings.eds(), compared without regard to
                            ' case, counts as no target user, and the field is rejected.
                            If Not String.Equals(targetEmail, ResourceStrings.eds(), StringComparison.InvariantCultureIgnoreCase) Then
                                Schema.SetAttributeValue(userAttribute, targetEmail)

                                'Validating the UserField value existence in the target ULS level
                                If _targetWeb.RootWeb Is Nothing Then
                                    userWeb = _targetWeb
                                Else
                                    userWeb = _targetWeb.FindRoot(_targetWeb)
                                End If
                                If userWeb.GetSiteCollection() IsNot Nothing Then
                                    Dim matchingUsers = From field As FieldDefinition In userWeb.GetSiteCollection().Fields
                                                        Where String.Equals(field.Name, userName)
                                                        Select field
                                    If matchingUsers.Count > 0 Then
                                        'Source user is available in the target collUser
                                        isRelationship = True
                                    Else
                                        isRelationship = False
                                        errorMessage = ResourceStrings.hmq() & userName & ResourceStrings.hmr()
                                    End If
                                Else
                                    errorMessage = ResourceStrings.hmc()
                                    isRelationship = False
                                End If
                            Else
                                errorMessage = ResourceStrings.hms() & sourceUserId & ResourceStrings.hmt() & sourceUserId & ResourceStrings.hmf()
                                isRelationship = False
                            End If
                        Else
                            ' sourceUserId is still empty on this path, so the message reads as
                            ' ResourceStrings.hms() followed directly by ResourceStrings.hmu().
                            errorMessage = ResourceStrings.hms() & sourceUserId & ResourceStrings.hmu()
                        End If
                    End If
                Else
                    ' Accepted when both attributes are absent. When the user attribute is present
                    ' but empty, for example "", the field is accepted only if Schema has a
                    ' non-empty default-value attribute.
                    If userName Is Nothing AndAlso userValue Is Nothing Then
                        isRelationship = True
                    Else
                        If Not String.IsNullOrEmpty(CType(Schema.Attribute(defaultValueAttribute), String)) Then
                            isRelationship = True
                        End If
                    End If
                End If

            Case ResourceStrings.had()
                ' No references to resolve; only the namespace is kept, for the Generate methods.
                _complianceNamespace = Schema.GetDefaultNamespace()
                isRelationship = True


            Case Else
                ' A VB string comparison treats Nothing as equal to String.Empty, so an absent
                ' attribute and an empty one both mean there is no external reference.
                If CType(Schema.Attribute(fieldAttribute), String) = String.Empty Then
                    isRelationship = True
                ElseIf _externalMappings IsNot Nothing Then
                    Dim externalPrefix As String
                    Dim externalSuffix As String

                    Dim schemaTitle As String = CType(Schema.Attribute(titleAttributeName), String)
                    ' A title containing ResourceStrings.Τ() is split on the colon character. For
                    ' "Customer:Region" the prefix is "Customer" and the suffix "Region"; parts
                    ' after the second colon are ignored.
                    If schemaTitle.Contains(ResourceStrings.Τ()) Then
                        Dim titleParts() As String = schemaTitle.Split(":"c)
                        externalPrefix = titleParts(0)
                        externalSuffix = titleParts(1)
                        ' Looks among previously added wrappers for one whose
                        ' ResourceStrings.fev() child has a title equal to the prefix, ignoring
                        ' case, so the referenced field has to be added before this one.
                        Dim matchingFields = From existingField In FieldCollectionSchema.Elements()
                                             Where existingField.Element(ResourceStrings.fev()) IsNot Nothing AndAlso String.Equals(CType(existingField.Element(ResourceStrings.fev()).Attribute(titleAttributeName), String), externalPrefix, StringComparison.InvariantCultureIgnoreCase)
                                             Select existingField
                        If matchingFields.Count > 0 Then
                            Dim externalTitle As String
                            externalTitle = CType(matchingFields.First().Element(ResourceStrings.fev()).Attribute(keyAttribute), String)
                            ' That wrapper's key attribute must name a mapping whose Tags contain
                            ' the suffix.
                            Dim matchingEntities As IEnumerable(Of TextBundle) = From externalDetail In _externalMappings
                                                                                 Where String.Equals(externalDetail.Key, externalTitle, StringComparison.InvariantCultureIgnoreCase) AndAlso externalDetail.Tags.Contains(externalSuffix)
                                                                                 Select externalDetail

                            If matchingEntities.Count > 0 Then
                                isRelationship = True
                            End If
                        End If
                    Else
                        ' A title without that separator is accepted. Unlike AddFieldSchema, when
                        ' _externalMappings is Nothing this branch leaves the field rejected.
                        isRelationship = True
                    End If
                End If

        End Select
        ' An accepted schema is wrapped and appended in the order fields are added, which is the
        ' order the Generate methods later read.
        If Equals(isRelationship, True) Then
            fieldSchema = CreateSiteFieldSchema(Schema)
            _fieldcollectionSchema.Add(fieldSchema)
            isAdd = True
        End If
        Return isAdd
    End Function
    ''' <summary>
    '''  Creates and adds the field schema for site field value, active directory field and column mapping.
    ''' </summary>
    ''' <param name="sourceField">Source fields information with column mapping details.</param>
    ''' <returns> returns Boolean value to indicate whether the schema is added or not.</returns>
    Public Function AddFieldSchema(ByVal sourceField As FieldDefinition, ByRef errorMessage As String) As Boolean
        ' List-level counterpart of AddSiteFieldSchema with the same overall flow but different
        ' rules per type. Choice references are checked against _sourceList.Fields, lookup ids are
        ' normalized and searched only in the source web, taxonomy webs are picked without a
        ' version check, user markers are checked against the root site collection, and fields
        ' with an external reference are accepted when there are no mappings. Wrapping goes
        ' through CreateFieldSchema, whose Nothing result is not appended.
        Dim fieldSchema As XElement
        Dim Schema As XElement
        Dim isAdd As Boolean
        Dim isRelationship As Boolean
        Dim ns As XNamespace = XNamespace.Get("")
        Dim labelAttribute As XName = ns.GetName(ResourceStrings.elq())
        Dim keyAttribute As XName = ns.GetName(ResourceStrings.hlc())
        Dim descriptionAttribute As XName = ns.GetName(ResourceStrings.elp())
        Dim fieldAttribute As XName = ns.GetName(ResourceStrings.hld())
        Dim fieldNameAttribute As XName = ns.GetName(ResourceStrings.ekt())
        Dim webIdAttribute As XName = ns.GetName(ResourceStrings.ªЄ())
        Dim listAttribute As XName = ns.GetName(ResourceStrings.hew())
        Dim showFieldAttribute As XName = ns.GetName(ResourceStrings.hle())
        Dim targetIdAttribute As XName = ns.GetName(ResourceStrings.hlf())
        Dim userAttribute As XName = ns.GetName(ResourceStrings.hlg())
        Dim titleAttributeName As XName = ns.GetName(ResourceStrings.efn())
        fieldSchema = Nothing
        Schema = Nothing
        isAdd = False
        isRelationship = False
        ' Logs the source schema before parsing, as the web-level method does.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hlh(), sourceField.SchemaElement.OuterXml)
        Schema = ParseFieldElement(sourceField.SchemaElement)
        Select Case sourceField.TypeName
            Case ResourceStrings.gyh()

                Dim schemaNamespace As String = sourceField.SchemaNamespace
                Dim schemaVersion As String = sourceField.SchemaVersion
                Dim sourceSchema As String = sourceField.SourceSchema
                ' Only this list-level variant reads LookupSchemaXml; it becomes the field
                ' attribute in the same-site case.
                Dim lookupSchemaXml As String = sourceField.LookupSchemaXml
                If _externalMappings IsNot Nothing Then
                    ' Ordinal, case-sensitive match of mapping Key against the source
                    ' SchemaNamespace.
                    Dim entities = From entity In _externalMappings Where String.Equals(entity.Key, schemaNamespace) Select entity
                    If entities.Count > 0 Then
                        isRelationship = True
                        Dim matchedEntity = entities.First()
                        Schema.SetAttributeValue(labelAttribute, matchedEntity.Label)

                    ElseIf _createMissingFields Then

                        Dim entitlist = From entity In _externalMappings Where String.Equals(entity.Key, _fieldTitle) Select entity
                        If entitlist.Count > 0 Then
                            Dim fallbackEntity = entitlist.First()
                            Schema.SetAttributeValue(keyAttribute, fallbackEntity.Key)
                            Schema.SetAttributeValue(descriptionAttribute, fallbackEntity.Description)
                            Schema.SetAttributeValue(labelAttribute, fallbackEntity.Label)
                            If fallbackEntity.Tags.Contains(_fieldName) Then
                                Schema.SetAttributeValue(fieldAttribute, _fieldName)
                                isRelationship = True
                            Else
                                isRelationship = False
                                errorMessage = ResourceStrings.hli() & _fieldName & ResourceStrings.hlj() & _fieldTitle & ResourceStrings.gzh()
                            End If
                        Else
                            errorMessage = ResourceStrings.hlk() & _fieldTitle & ResourceStrings.hll()
                        End If
                    Else
                        errorMessage = ResourceStrings.hlk() & schemaNamespace & ResourceStrings.hlm()
                    End If
                Else
                    ' Same-site acceptance without mappings, with the URLs compared without regard
                    ' to case.
                    If String.Equals(sourceField.OwnerList.Context.ResolvedUrl, _targetList.Context.ResolvedUrl, StringComparison.InvariantCultureIgnoreCase) Then
                        Schema.SetAttributeValue(keyAttribute, schemaNamespace)
                        Schema.SetAttributeValue(descriptionAttribute, sourceSchema)
                        Schema.SetAttributeValue(labelAttribute, schemaVersion)
                        Schema.SetAttributeValue(fieldAttribute, lookupSchemaXml)
                        isRelationship = True
                    Else
                        errorMessage = ResourceStrings.hlk() & schemaNamespace & ResourceStrings.hlm()
                    End If
                End If

            Case ResourceStrings.gve()
                ' Copies the ResourceStrings.hlo() text into the ResourceStrings.hln() element
                ' when both are present.
                If Schema.Element(ResourceStrings.hln()) IsNot Nothing AndAlso Schema.Element(ResourceStrings.hlo()) IsNot Nothing Then
                    Dim siteColumnName As String = Schema.Element(ResourceStrings.hlo()).Value
                    Schema.Element(ResourceStrings.hln()).SetValue(siteColumnName)
                End If
                If Schema.Element(ResourceStrings.hlp()) IsNot Nothing Then
                    Dim teamsiteChoice As XElement = Schema.Element(ResourceStrings.hlp())
                    Dim choicescount As Integer = teamsiteChoice.Elements().Count()

                    ' Joins the choice children against the source list's Fields on the raw
                    ' ResourceStrings.ekt() attribute, without XmlConvert decoding. The field is
                    ' accepted only when the join count equals the child count.
                    Dim validchoicescount As IEnumerable(Of String) = From field As FieldDefinition In _sourceList.Fields
                                                                      Join fieldRef In teamsiteChoice.Elements()
                                                                      On field.Name Equals CType(fieldRef.Attribute(fieldNameAttribute), String)
                                                                      Select field.DisplayName2
                    If Equals(validchoicescount.Count, choicescount) Then
                        isRelationship = True
                    Else
                        errorMessage = ResourceStrings.hlq()
                        isRelationship = False
                    End If
                Else
                    isRelationship = True
                End If
            Case ResourceStrings.dyw(), ResourceStrings.dyx()
                Dim lookupName As String
                Dim lookupListName As String = String.Empty

                Dim SPFieldID As String = sourceField.FieldGuidText
                lookupName = sourceField.InternalFieldName
                Dim isFound As Boolean = False
                Dim lookupListTitle As String = String.Empty

                ' An id that does not start with ResourceStrings.ªЁ() is wrapped with that prefix
                ' and ResourceStrings.fes(); an id that already has the prefix is left as it is,
                ' so the wrapping is applied at most once.
                If Not SPFieldID.StartsWith(ResourceStrings.ªЁ()) Then
                    SPFieldID = ResourceStrings.ªЁ() & SPFieldID & ResourceStrings.fes()
                End If
                ' Unlike the web-level variant, only the source web is searched, not its root web.
                Dim sourceLookupList As ListDefinition = _sourceWeb.GetSiteCollectionById(SPFieldID)


                If sourceLookupList IsNot Nothing Then
                    lookupListName = sourceLookupList.ListTitle
                    Dim templateType As Integer = sourceLookupList.TemplateType
                    lookupListTitle = sourceLookupList.Title
                    Dim targetLookupList As ListDefinition = _targetWeb.GetSiteCollectionByName(lookupListName)

                    If targetLookupList IsNot Nothing Then
                        Dim targetListName As String = targetLookupList.ListTitle

                        If (sourceField.HasSourceUrl = True) Then
                            Schema.SetAttributeValue(webIdAttribute, _targetWeb.WebId.ToString())
                        End If
                        ' The list attribute always points at the target list found by title.
                        Schema.SetAttributeValue(listAttribute, targetLookupList.Title)
                        ' Column Name is compared with the source internal name without regard to
                        ' case.
                        Dim matchingColumns As IEnumerable(Of FieldDefinition) = From field As FieldDefinition In targetLookupList.Fields
                                                                                 Where String.Equals(field.Name, lookupName, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(field.Name, lookupName, StringComparison.InvariantCultureIgnoreCase)
                                                                                 Select field
                        If matchingColumns.Count > 0 Then
                            isRelationship = True
                        ElseIf String.Equals(lookupListTitle, SPFieldID, StringComparison.InvariantCultureIgnoreCase) Then
                            isRelationship = True
                        Else
                            errorMessage = ResourceStrings.hlr() & lookupListName & ResourceStrings.hls() & lookupName & ResourceStrings.hlt()
                        End If
                    Else
                        errorMessage = ResourceStrings.hlu() & lookupListName & ResourceStrings.hlv()
                    End If
                End If
                If Not isRelationship Then
                    If _createMissingFields Then
                        ' Fallback: finds the list named by LookupSourceName, picks its column
                        ' whose display name matches FieldName without regard to case, points the
                        ' schema at it and clears errorMessage.
                        Dim lookupSourceList As ListDefinition = _targetWeb.GetSiteCollectionByName(_lookupSourceName)

                        If lookupSourceList IsNot Nothing Then
                            Dim Lookupcolumn As IEnumerable(Of FieldDefinition) = From targetLookupColumn As FieldDefinition In lookupSourceList.Fields Where String.Equals(targetLookupColumn.DisplayName2, _fieldName, StringComparison.InvariantCultureIgnoreCase) Select targetLookupColumn
                            If Lookupcolumn.Count > 0 Then
                                Dim lookcolumnentity = Lookupcolumn.First()

                                Schema.SetAttributeValue(showFieldAttribute, lookcolumnentity.Name)

                                Schema.SetAttributeValue(listAttribute, lookupSourceList.Title)
                                errorMessage = ""
                                isRelationship = True
                            Else
                                errorMessage = ResourceStrings.hlr() & _lookupSourceName & ResourceStrings.hls() & _fieldName & ResourceStrings.hlt()
                            End If
                        Else
                            errorMessage = ResourceStrings.hlu() & _lookupSourceName & ResourceStrings.hlv()
                        End If
                    End If
                End If

            ' Same taxonomy mapping and property rewrite as the web-level method, except for how
            ' the taxonomy web is chosen and what the target id attribute holds.
            Case ResourceStrings.Έ(), ResourceStrings.Ή()

                Dim termName As String
                Dim TargetTaxonomyList As String = sourceField.RelationshipName
                Dim TargetTermSetName As String = sourceField.ParentFieldName
                Dim termCategory, termTitle, taxonomyListId As String
                termCategory = String.Empty
                termTitle = String.Empty
                taxonomyListId = String.Empty
                Dim taxonomyWeb As SharePointWeb = Nothing
                Dim fieldNamespace As XNamespace = Schema.GetDefaultNamespace()
                Dim isFallbackTerm As Boolean = False
                Dim taxonomyWebId As Guid
                ' Overwritten by each taxonomy field, so the last one added decides the namespace
                ' the Generate methods use.
                _taxonomyNamespace = fieldNamespace
                ' The target web itself when it has no RootWeb, otherwise its root; no
                ' server-version check is made here.
                If (_targetWeb IsNot Nothing AndAlso _targetWeb.RootWeb Is Nothing) Then
                    taxonomyWeb = _targetWeb
                Else
                    taxonomyWeb = _targetWeb.FindRoot(_targetWeb)
                End If

                If taxonomyWeb IsNot Nothing Then
                    ' The list named by ResourceStrings.hlw() is dereferenced at once, so its
                    ' absence raises an exception that reaches the caller.
                    Dim taxonomyList As ListDefinition = taxonomyWeb.GetSiteCollectionByName(ResourceStrings.hlw())
                    taxonomyListId = taxonomyList.ListId.ToString()
                    taxonomyWebId = taxonomyWeb.WebId
                End If
                termName = sourceField.ResolveTermPath(TargetTermSetName)
                ' Term-path match against Kind without regard to case; the first match supplies
                ' category and title.
                Dim termMappings As IEnumerable(Of TemplateRecord) = From taxDetails In _taxonomyMappings
                                                                     Where String.Equals(taxDetails.Kind, termName, StringComparison.InvariantCultureIgnoreCase)
                                                                     Select taxDetails

                If termMappings.Count > 0 Then
                    Dim termMapping As TemplateRecord = termMappings.First()
                    termCategory = termMapping.Category
                    termTitle = termMapping.Title
                    isRelationship = True
                Else
                    If _createMissingFields Then
                        ' Fallback keyed by TaxonomyId, used only when CreateMissingFields is
                        ' True.
                        Dim fallbackMappings = From taxmappingDetails In _taxonomyMappings
                                               Where String.Equals(taxmappingDetails.Kind, _taxonomyId, StringComparison.InvariantCultureIgnoreCase)
                                               Select taxmappingDetails
                        If fallbackMappings.Count > 0 Then
                            Dim termMapping As TemplateRecord = fallbackMappings.First()
                            termCategory = termMapping.Category
                            termTitle = termMapping.Title
                            isFallbackTerm = True
                            isRelationship = True
                        Else
                            errorMessage = ResourceStrings.hlx() & _taxonomyId & ResourceStrings.hly()
                            isRelationship = False
                        End If
                    Else
                        If String.IsNullOrEmpty(termName) = True Then
                            errorMessage = ResourceStrings.hlz()
                            isRelationship = False
                        Else
                            errorMessage = ResourceStrings.hma() & termName & ResourceStrings.hmb()
                            isRelationship = False
                        End If
                    End If
                End If


                ' Holds an empty string when no taxonomy web was found.
                Schema.SetAttributeValue(listAttribute, taxonomyListId)
                Dim TargetTemplate As XElement
                TargetTemplate = Schema.Element(fieldNamespace + ResourceStrings.hkn())
                If isRelationship Then

                    ' At list level the target id attribute holds the target list's Title, not a
                    ' web id.
                    Schema.SetAttributeValue(targetIdAttribute, _targetList.Title)
                    Schema.SetAttributeValue(webIdAttribute, taxonomyWebId.ToString())
                    If TargetTemplate IsNot Nothing Then
                        TargetTemplate = TargetTemplate.Element(fieldNamespace + ResourceStrings.hko())
                        If TargetTemplate IsNot Nothing Then

                            Dim propertyNamespace As XNamespace
                            Dim customizationNamespace As XNamespace = TargetTemplate.GetDefaultNamespace()
                            ' Namespace of the first ResourceStrings.hkp() property is used for
                            ' all property reads; if that property is absent, an exception reaches
                            ' the caller.
                            Dim firstProperty As XElement = TargetTemplate.Element(customizationNamespace + ResourceStrings.hkp())
                            propertyNamespace = firstProperty.GetDefaultNamespace()
                            Dim propertyNameElement As XElement = firstProperty.Element(propertyNamespace + ResourceStrings.ekt())
                            Dim firstPropertyName As String = propertyNameElement.Value
                            ' The ResourceStrings.fex() property receives the term title and the
                            ' ResourceStrings.few() property the category; only the first of each
                            ' is changed.
                            Dim titleProperties = From templateProperty In TargetTemplate.Elements() Where templateProperty.Element(propertyNamespace + ResourceStrings.ekt()).Value = ResourceStrings.fex() Select templateProperty
                            If titleProperties.Count > 0 Then
                                titleProperties.First().Element(propertyNamespace + ResourceStrings.fma()).Value = termTitle
                            End If
                            Dim categoryProperties = From templateProperty In TargetTemplate.Elements() Where templateProperty.Element(propertyNamespace + ResourceStrings.ekt()).Value = ResourceStrings.few() Select templateProperty
                            If categoryProperties.Count > 0 Then
                                categoryProperties.First().Element(propertyNamespace + ResourceStrings.fma()).Value = termCategory
                                isRelationship = True
                            End If

                        End If
                    End If
                End If

            ' User fields at list level: the ResourceStrings.eed() marker is still checked against
            ' the root site collection. When the show field is missing there, it is replaced
            ' rather than rejected; other values are mapped from source to target users as in the
            ' web-level method.
            Case ResourceStrings.Ί(), ResourceStrings.Ό()
                Dim userName As String
                Dim userElement As XElement = ParseFieldElement(sourceField.SchemaElement)
                Dim sourceUserId, sourceLoginName, targetLoginName, targetEmail As String
                sourceUserId = String.Empty
                sourceLoginName = String.Empty
                targetLoginName = String.Empty
                targetEmail = String.Empty
                userName = CType(userElement.Attribute(showFieldAttribute), String)
                Dim userValue As String = CType(userElement.Attribute(userAttribute), String)
                Dim userWeb As SharePointWeb = Nothing
                If Not String.IsNullOrEmpty(userValue) Then
                    ' Marker value, compared without regard to case; acceptance here depends only
                    ' on the root web having a site collection.
                    If String.Equals(userValue, ResourceStrings.eed(), StringComparison.InvariantCultureIgnoreCase) Then
                        isRelationship = True
                        If (_targetWeb.RootWeb Is Nothing) Then
                            userWeb = _targetWeb
                        Else
                            userWeb = _targetWeb.FindRoot(_targetWeb)
                        End If
                        If (userWeb.GetSiteCollection() IsNot Nothing) Then
                            Dim matchingUsers = From field As FieldDefinition In userWeb.GetSiteCollection().Fields
                                                Where String.Equals(field.Name, userName)
                                                Select field
                            If matchingUsers.Count > 0 Then
                                'Source user is available in the target collUser
                                isRelationship = True
                            Else
                                ' The show-field attribute is replaced with the text of
                                ' ResourceStrings.ekt() and the field is still accepted.
                                Schema.SetAttributeValue(showFieldAttribute, ResourceStrings.ekt())
                                isRelationship = True
                            End If
                        Else
                            errorMessage = ResourceStrings.hmc()
                            isRelationship = False
                        End If
                    Else
                        ' Source user by ID, then target user by the source entry's
                        ' ResourceStrings.ekt() value. A missing dictionary key throws
                        ' KeyNotFoundException, and that exception reaches the caller.
                        Dim userDetails As Dictionary(Of String, String) = _sourceWeb.FindUsers(userValue, UserIDQueryType.ID, False)
                        If userDetails IsNot Nothing AndAlso userDetails.Count > 0 Then
                            sourceUserId = userDetails.Item(ResourceStrings.ekt())
                            targetEmail = _targetWeb.FindUsers(sourceUserId, UserIDQueryType.Automatic, True).Item(ResourceStrings.ebn()).ToString()
                            ' A ResourceStrings.eds() result means there is no target user, and
                            ' the field is rejected.
                            If Not String.Equals(targetEmail, ResourceStrings.eds(), StringComparison.InvariantCultureIgnoreCase) Then
                                Schema.SetAttributeValue(userAttribute, targetEmail)

                                'Validating the UserField value existence in the target ULS level
                                If _targetWeb.RootWeb Is Nothing Then
                                    userWeb = _targetWeb
                                Else
                                    userWeb = _targetWeb.FindRoot(_targetWeb)
                                End If
                                If (userWeb.GetSiteCollection() IsNot Nothing) Then
                                    Dim matchingUsers = From field As FieldDefinition In userWeb.GetSiteCollection().Fields
                                                        Where String.Equals(field.Name, userName)
                                                        Select field
                                    If matchingUsers.Count > 0 Then
                                        'Source user is available in the target collUser
                                        isRelationship = True
                                    Else
                                        isRelationship = False
                                        errorMessage = ResourceStrings.hmd()
                                    End If
                                Else
                                    errorMessage = ResourceStrings.hmc()
                                    isRelationship = False
                                End If
                            Else
                                errorMessage = ResourceStrings.hme() & sourceUserId & ResourceStrings.hmf()
                                isRelationship = False
                            End If
                        Else
                            errorMessage = ResourceStrings.hmg()
                        End If
                    End If
                Else
                    ' An absent user attribute is accepted. An empty one is accepted only when the
                    ' ResourceStrings.hlf() attribute starts with ResourceStrings.hmh();
                    ' String.StartsWith(String) compares with the current culture.
                    If userValue Is Nothing Then
                        isRelationship = True
                    Else
                        If CType(userElement.Attribute(targetIdAttribute), String) IsNot Nothing Then
                            If CType(userElement.Attribute(targetIdAttribute), String).StartsWith(ResourceStrings.hmh()) Then
                                isRelationship = True
                            End If
                        End If
                    End If
                End If
            Case ResourceStrings.had()
                _complianceNamespace = Schema.GetDefaultNamespace()
                ' At list level the target id attribute is set to the source field's FieldId2.
                Schema.SetAttributeValue(targetIdAttribute, sourceField.FieldId2.ToString())
                isRelationship = True
            Case Else
                ' Nothing and an empty string compare equal in VB, so an absent field attribute
                ' means there is no external reference and the field is accepted.
                If CType(Schema.Attribute(fieldAttribute), String) = String.Empty Then
                    isRelationship = True
                ElseIf _externalMappings IsNot Nothing Then
                    Dim externalPrefix As String
                    Dim externalSuffix As String

                    Dim schemaTitle As String = CType(Schema.Attribute(titleAttributeName), String)
                    ' The title is split on the colon; the prefix must name an already added
                    ' wrapper and the suffix must be among that mapping's Tags.
                    If schemaTitle.Contains(ResourceStrings.Τ()) Then
                        Dim titleParts() As String = schemaTitle.Split(":"c)
                        externalPrefix = titleParts(0)
                        externalSuffix = titleParts(1)
                        ' Only wrappers whose ResourceStrings.fev() child has no namespace are
                        ' found, since the lookup uses an unqualified name.
                        Dim matchingFields = From existingField In FieldCollectionSchema.Elements()
                                             Where existingField.Element(ResourceStrings.fev()) IsNot Nothing AndAlso String.Equals(CType(existingField.Element(ResourceStrings.fev()).Attribute(titleAttributeName), String), externalPrefix, StringComparison.InvariantCultureIgnoreCase)
                                             Select existingField
                        If matchingFields.Count > 0 Then
                            Dim externalTitle As String
                            externalTitle = CType(matchingFields.First().Element(ResourceStrings.fev()).Attribute(keyAttribute), String)
                            Dim matchingEntities As IEnumerable(Of TextBundle) = From externalDetail In _externalMappings
                                                                                 Where String.Equals(externalDetail.Key, externalTitle, StringComparison.InvariantCultureIgnoreCase) AndAlso externalDetail.Tags.Contains(externalSuffix)
                                                                                 Select externalDetail
                            If matchingEntities.Count > 0 Then
                                isRelationship = True
                            End If
                        End If
                    Else
                        isRelationship = True
                    End If
                Else
                    ' Without mappings, a field that has an external reference is still accepted
                    ' at list level.
                    isRelationship = True
                End If

        End Select

        ' Logs the display name together with the decision for every field, accepted or not.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hlh(), sourceField.DisplayName2, isRelationship)

        ' If CreateFieldSchema caught an exception it returned Nothing, and the field is neither
        ' appended nor reported as added.
        If Equals(isRelationship, True) Then
            fieldSchema = CreateFieldSchema(Schema)
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hlh(), ResourceStrings.hmi(), fieldSchema)

            If fieldSchema IsNot Nothing Then
                _fieldcollectionSchema.Add(fieldSchema)
                isAdd = True
            End If
        End If
        Return isAdd

    End Function

    ''' <summary>
    ''' Builds the web-level wrapper. The children are, in order: a name element copied from the
    ''' field's ResourceStrings.ekt() attribute, the field element itself, the value and show
    ''' elements, the action and command texts, and a type element copied from the
    ''' ResourceStrings.egy() attribute. The Generate methods read the show, value and type children
    ''' back by name. On any exception it logs and returns Nothing.
    ''' </summary>
    Private Function CreateSiteFieldSchema(ByVal field As XElement) As XElement
        Dim fieldElement As XElement
        Dim FieldSchema, displaynameelement, nameelement, commandElement, ShowChoice, Showinfo, ValueCol, showCol, actionElement, fieldTypeElement As XElement
        Dim createdSchema As XElement = Nothing
        Dim showinfostr As String

        Dim ns As XNamespace = XNamespace.Get("")
        Dim fieldSchemaName As XName = ns.GetName(ResourceStrings.hkv())
        Dim nameAttribute As XName = ns.GetName(ResourceStrings.ekt())
        Dim valueName As XName = ns.GetName(ResourceStrings.goh())
        Dim showName As XName = ns.GetName(ResourceStrings.enr())
        Dim actionName As XName = ns.GetName(ResourceStrings.hkw())
        Dim commandName As XName = ns.GetName(ResourceStrings.hkx())
        Dim fieldTypeName As XName = ns.GetName(ResourceStrings.hky())
        Dim typeAttribute As XName = ns.GetName(ResourceStrings.egy())
        fieldElement = Nothing
        displaynameelement = Nothing
        nameelement = Nothing
        commandElement = Nothing
        ShowChoice = Nothing
        Showinfo = Nothing
        ValueCol = Nothing
        FieldSchema = Nothing
        showCol = Nothing
        actionElement = Nothing
        fieldTypeElement = Nothing
        ' At web level both the show and value children get ResourceStrings.dyo(); only
        ' CreateFieldSchema can set ResourceStrings.dyn().
        showinfostr = ResourceStrings.dyo()


        Try

            FieldSchema = New XElement(fieldSchemaName)
            ' Empty content here, as on the other new elements, makes each one serialize with a
            ' closing tag even when it stays empty.
            FieldSchema.Add("")

            displaynameelement = New XElement(nameAttribute)
            displaynameelement.Add("")
            ValueCol = New XElement(valueName)
            ValueCol.Add("")
            showCol = New XElement(showName)
            showCol.Add("")
            actionElement = New XElement(actionName)
            actionElement.Add("")
            commandElement = New XElement(commandName)
            commandElement.Add("")
            fieldTypeElement = New XElement(fieldTypeName)
            fieldTypeElement.Add("")

            fieldElement = field
            ' A missing attribute casts to Nothing, and setting XElement.Value to Nothing throws
            ' ArgumentNullException, so a field without a name ends in the Catch.
            displaynameelement.Value = CType(fieldElement.Attribute(nameAttribute), String)
            fieldTypeElement.Value = CType(fieldElement.Attribute(typeAttribute), String)
            actionElement.Value = _fieldAction.ToString()

            showCol.Value = showinfostr
            ValueCol.Value = ResourceStrings.dyo()
            commandElement.Value = _command.ToString

            FieldSchema.Add(displaynameelement)
            ' The parsed field has no parent, so it is attached as it is rather than copied.
            FieldSchema.Add(fieldElement)
            FieldSchema.Add(ValueCol)
            FieldSchema.Add(showCol)
            FieldSchema.Add(actionElement)
            FieldSchema.Add(commandElement)
            FieldSchema.Add(fieldTypeElement)
            createdSchema = FieldSchema

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hlb(), ResourceStrings.hla(), ex.Message)
        End Try

        Return createdSchema
    End Function
    ''' <summary>
    ''' Builds the list-level wrapper in the same child order as CreateSiteFieldSchema. The show
    ''' child becomes ResourceStrings.dyn() when the field's ResourceStrings.ebn() attribute names a
    ''' field of the source list's default content type. The value child becomes
    ''' ResourceStrings.dyn() when the field appears in the default view. _sourceList is read
    ''' directly, so without it the Catch returns Nothing and AddFieldSchema does not append the
    ''' field.
    ''' </summary>
    Private Function CreateFieldSchema(ByVal field As XElement) As XElement
        Dim fieldElement As XElement
        Dim FieldSchema, displaynameelement, nameelement, commandElement, ShowChoice, Showinfo, ValueCol, showCol, actionElement, fieldTypeElement As XElement
        Dim createdSchema As XElement = Nothing
        Dim showinfostr As String
        Dim contentType As ContentTypeInfo

        Dim ns As XNamespace = XNamespace.Get("")
        Dim fieldSchemaName As XName = ns.GetName(ResourceStrings.hkv())
        Dim nameAttribute As XName = ns.GetName(ResourceStrings.ekt())
        Dim valueName As XName = ns.GetName(ResourceStrings.goh())
        Dim showName As XName = ns.GetName(ResourceStrings.enr())
        Dim actionName As XName = ns.GetName(ResourceStrings.hkw())
        Dim commandName As XName = ns.GetName(ResourceStrings.hkx())
        Dim fieldTypeName As XName = ns.GetName(ResourceStrings.hky())
        Dim typeAttribute As XName = ns.GetName(ResourceStrings.egy())
        ' This attribute is compared with the content type's field names and then removed from the
        ' field before wrapping.
        Dim contentTypeAttribute As XName = ns.GetName(ResourceStrings.ebn())
        fieldElement = Nothing
        displaynameelement = Nothing
        nameelement = Nothing
        commandElement = Nothing
        ShowChoice = Nothing
        Showinfo = Nothing
        ValueCol = Nothing
        FieldSchema = Nothing
        showCol = Nothing
        actionElement = Nothing
        fieldTypeElement = Nothing
        showinfostr = ResourceStrings.dyo()


        Try
            FieldSchema = New XElement(fieldSchemaName)
            FieldSchema.Add("")

            displaynameelement = New XElement(nameAttribute)
            displaynameelement.Add("")
            ValueCol = New XElement(valueName)
            ValueCol.Add("")
            showCol = New XElement(showName)
            showCol.Add("")
            actionElement = New XElement(actionName)
            actionElement.Add("")
            commandElement = New XElement(commandName)
            commandElement.Add("")
            fieldTypeElement = New XElement(fieldTypeName)
            fieldTypeElement.Add("")

            fieldElement = field
            displaynameelement.Value = CType(fieldElement.Attribute(nameAttribute), String)
            fieldTypeElement.Value = CType(fieldElement.Attribute(typeAttribute), String)
            actionElement.Value = _fieldAction.ToString()

            contentType = _sourceList.DefaultContentType

            If contentType IsNot Nothing Then
                ' Ordinal match; a field without the attribute never matches, so its show value
                ' stays ResourceStrings.dyo().
                Dim ChoiceAttachmentExist = From fieldValue In contentType.FieldNames
                                            Where CType(fieldElement.Attribute(contentTypeAttribute), String) IsNot Nothing AndAlso String.Equals(fieldValue, CType(fieldElement.Attribute(contentTypeAttribute), String))
                                            Select fieldValue
                If ChoiceAttachmentExist.Count > 0 Then
                    showinfostr = ResourceStrings.dyn()
                End If
            End If
            showCol.Value = showinfostr
            ' Each link of the chain is tested, so a list without views or a default view gives
            ' ResourceStrings.dyo() instead of an exception.
            If _sourceList.Views IsNot Nothing AndAlso _sourceList.Views.DefaultView IsNot Nothing AndAlso _sourceList.Views.DefaultView.ViewFields IsNot Nothing Then
                ' Ordinal comparison of view field Name with the field's ResourceStrings.ekt()
                ' attribute.
                Dim viewFieldMatches = From fieldValue As FieldDefinition In _sourceList.Views.DefaultView.ViewFields
                                       Where String.Equals(fieldValue.Name, CType(fieldElement.Attribute(nameAttribute), String))
                                       Select fieldValue

                If viewFieldMatches.Count > 0 Then
                    ValueCol.Value = ResourceStrings.dyn()
                Else
                    ValueCol.Value = ResourceStrings.dyo()
                End If
            Else
                ValueCol.Value = ResourceStrings.dyo()
            End If
            commandElement.Value = _command.ToString
            ' Remove on the filtered attribute sequence deletes the attribute when it is present
            ' and does nothing otherwise.
            If fieldElement.Attributes(ResourceStrings.ebn()) IsNot Nothing Then
                fieldElement.Attributes(ResourceStrings.ebn()).Remove()
            End If

            FieldSchema.Add(displaynameelement)
            ' Attaches the parsed field itself, so the edits made by the Add methods are what end
            ' up in the collection.
            FieldSchema.Add(fieldElement)
            FieldSchema.Add(ValueCol)
            FieldSchema.Add(showCol)
            FieldSchema.Add(actionElement)
            FieldSchema.Add(commandElement)
            FieldSchema.Add(fieldTypeElement)
            createdSchema = FieldSchema

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hkz(), ResourceStrings.hla(), ex.Message)
        End Try

        Return createdSchema


    End Function
    ''' <summary>
    ''' Copies a LINQ to XML element into a new XmlDocument by streaming it through a reader.
    ''' MoveToContent places the reader on the root element so ReadNode returns that element and its
    ''' subtree. The result belongs to that new document, so code placing it in another XmlDocument
    ''' has to import it.
    ''' </summary>
    Private Function ToXmlElement(ByVal Fields As XElement) As XmlElement
        Dim Doc As New XmlDocument
        Dim fieldNode As XmlElement = Nothing
        Dim reader As XmlReader = Fields.CreateReader()
        reader.MoveToContent()
        fieldNode = CType(Doc.ReadNode(reader), XmlElement)
        Return fieldNode
    End Function
    ''' <summary>
    ''' Parses a source field schema into a new XElement by one of three paths chosen by its
    ''' ResourceStrings.egy() attribute. Types in _simpleFieldTypes are cleaned with the
    ''' ResourceStrings.ekn() regex; taxonomy and ResourceStrings.had() types are parsed unchanged;
    ''' all other types have their lookup-list id and field ids remapped from source to target. A
    ''' node without that attribute throws before any path is chosen, and the exception reaches the
    ''' caller.
    ''' </summary>
    Private Function ParseFieldElement(ByVal FieldInfoNode As XmlElement) As XElement
        Dim targetLookupList As ListDefinition = Nothing, sourceLookupList As ListDefinition = Nothing
        Dim cleanedXml As String = Nothing
        Dim regexPattern As String = ResourceStrings.ekn()
        If Not _simpleFieldTypes.Contains(FieldInfoNode.Attributes(ResourceStrings.egy()).Value) Then
            If FieldInfoNode.Attributes(ResourceStrings.egy()).Value = ResourceStrings.Έ() OrElse FieldInfoNode.Attributes(ResourceStrings.egy()).Value = ResourceStrings.Ή() OrElse FieldInfoNode.Attributes(ResourceStrings.egy()).Value = ResourceStrings.had() Then
                ' These types keep their markup and namespace as they are, which is why the Add
                ' and Generate methods track their namespaces separately.
                Return XElement.Parse(FieldInfoNode.OuterXml)
            Else
                Dim parsedField As XElement = XElement.Parse(FieldInfoNode.OuterXml)

                Try
                    Dim ns As XNamespace = parsedField.GetDefaultNamespace()
                    ' Remapping runs only when the customization and inner ResourceStrings.hko()
                    ' elements exist; otherwise the parsed element is returned as it is.
                    Dim customization As XElement = parsedField.Element(ns + ResourceStrings.hkn())
                    If customization IsNot Nothing Then
                        customization = customization.Element(ns + ResourceStrings.hko())

                        If customization IsNot Nothing Then
                            Dim propertyNamespace As XNamespace = customization.GetDefaultNamespace()
                            For Each propertyElement As XElement In customization.Elements(propertyNamespace + ResourceStrings.hkp())
                                Dim elementNamespace As XNamespace = propertyElement.GetDefaultNamespace()
                                Dim nameElement As XElement = propertyElement.Element(elementNamespace + ResourceStrings.ekt())
                                Dim propertyName As String = nameElement.Value
                                ' The ResourceStrings.hkq() property holds a source list id, which
                                ' is replaced by the id of the target list that has the same
                                ' ListTitle.
                                If String.Equals(propertyName, ResourceStrings.hkq(), StringComparison.InvariantCultureIgnoreCase) Then
                                    Dim valueElement As XElement = propertyElement.Element(elementNamespace + ResourceStrings.fma())
                                    Dim listIdText As String = valueElement.Value
                                    If Not String.IsNullOrEmpty(listIdText) Then
                                        If _sourceWeb IsNot Nothing AndAlso _targetWeb IsNot Nothing Then
                                            ' If no source list has that id, reading ListTitle
                                            ' throws, the Catch logs, and the remaining properties
                                            ' are left unmapped.
                                            sourceLookupList = _sourceWeb.GetSiteCollectionById(listIdText)
                                            targetLookupList = _targetWeb.GetSiteCollectionByName(sourceLookupList.ListTitle)
                                            If targetLookupList IsNot Nothing Then
                                                valueElement.Value = targetLookupList.ListId.ToString()
                                            Else
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hks())
                                            End If
                                        End If
                                    End If
                                ElseIf String.Equals(propertyName, ResourceStrings.ely(), StringComparison.InvariantCultureIgnoreCase) Then
                                    ' The ResourceStrings.ely() property holds field ids separated
                                    ' by ResourceStrings.Α(), each mapped from source field to
                                    ' target field.
                                    Dim fieldIdsElement As XElement = propertyElement.Element(elementNamespace + ResourceStrings.fma())
                                    Dim fieldIdsText As String = fieldIdsElement.Value
                                    If Not String.IsNullOrEmpty(fieldIdsText) Then
                                        Dim fieldIds() As String = fieldIdsText.Split(New String() {ResourceStrings.Α()}, StringSplitOptions.RemoveEmptyEntries)
                                        Dim mappedFieldIds As String = String.Empty
                                        For Each fieldIdText As String In fieldIds
                                            If Not String.IsNullOrEmpty(fieldIdText) Then


                                                ' The lists are set only when the
                                                ' ResourceStrings.hkq() property comes earlier in
                                                ' document order; otherwise every id is skipped and
                                                ' the value stays as it was.
                                                If sourceLookupList IsNot Nothing Then
                                                    If targetLookupList IsNot Nothing Then
                                                        ' The source field is found by Guid and the target
                                                        ' field by that field's InternalName. Text that is
                                                        ' not a Guid throws FormatException, which the outer
                                                        ' Catch logs.
                                                        Dim sourceLookupField As FieldDefinition = sourceLookupList.Fields(New Guid(fieldIdText))
                                                        Dim targetLookupField As FieldDefinition = targetLookupList.Fields(sourceLookupField.InternalName)
                                                        If targetLookupField IsNot Nothing Then
                                                            ' Each mapped id is appended after a separator; ids
                                                            ' without a target field are logged and dropped, so
                                                            ' the mapped list can be shorter than the source
                                                            ' list.
                                                            mappedFieldIds = mappedFieldIds & ResourceStrings.Α() & targetLookupField.FieldId2.ToString()
                                                        Else
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hkt())
                                                        End If
                                                    End If
                                                End If

                                            End If
                                        Next
                                        If Not String.IsNullOrEmpty(mappedFieldIds) Then
                                            ' Keeps the text from two characters past the start of
                                            ' the first separator, so the result does not begin
                                            ' with the separator that was added before the first
                                            ' id. If nothing was mapped, the original value is
                                            ' left in place.
                                            fieldIdsElement.Value = mappedFieldIds.Substring(mappedFieldIds.IndexOf(ResourceStrings.Α()) + 2)
                                        End If
                                    End If

                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception
                    ' Failures are logged and the partly remapped element is still returned.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hkr(), ResourceStrings.hku(), ex.Message)
                End Try
                Return parsedField


            End If
        Else
            ' The ResourceStrings.ekn() pattern is removed from the raw markup before parsing, so
            ' the cleaned text must still be well-formed XML or XElement.Parse throws to the
            ' caller.
            cleanedXml = Regex.Replace(FieldInfoNode.OuterXml, regexPattern, "")

            Return XElement.Parse(cleanedXml)
        End If
    End Function

    ''' <summary>
    ''' Clears before filling, so running it again does not duplicate entries. The list holds 37
    ''' type names, including the lookup, user, ResourceStrings.gyh() and ResourceStrings.gve()
    ''' types, but not ResourceStrings.Έ(), ResourceStrings.Ή() or ResourceStrings.had().
    ''' </summary>
    Private Sub InitializeSimpleFieldTypes()
        _simpleFieldTypes.Clear()
        _simpleFieldTypes.Add(ResourceStrings.jwi())
        _simpleFieldTypes.Add(ResourceStrings.gwy())
        _simpleFieldTypes.Add(ResourceStrings.ezd())
        _simpleFieldTypes.Add(ResourceStrings.gwz())
        _simpleFieldTypes.Add(ResourceStrings.emv())
        _simpleFieldTypes.Add(ResourceStrings.eta())
        _simpleFieldTypes.Add(ResourceStrings.gzc())
        _simpleFieldTypes.Add(ResourceStrings.gzd())
        _simpleFieldTypes.Add(ResourceStrings.eha())
        _simpleFieldTypes.Add(ResourceStrings.hkg())
        _simpleFieldTypes.Add(ResourceStrings.egz())
        _simpleFieldTypes.Add(ResourceStrings.dyw())
        _simpleFieldTypes.Add(ResourceStrings.dyx())
        _simpleFieldTypes.Add(ResourceStrings.Ί())
        _simpleFieldTypes.Add(ResourceStrings.Ό())
        _simpleFieldTypes.Add(ResourceStrings.fiv())
        _simpleFieldTypes.Add(ResourceStrings.hae())
        _simpleFieldTypes.Add(ResourceStrings.gxd())
        _simpleFieldTypes.Add(ResourceStrings.eof())
        _simpleFieldTypes.Add(ResourceStrings.ewx())
        _simpleFieldTypes.Add(ResourceStrings.Ώ())
        _simpleFieldTypes.Add(ResourceStrings.ΐ())
        _simpleFieldTypes.Add(ResourceStrings.gyh())
        _simpleFieldTypes.Add(ResourceStrings.gve())
        _simpleFieldTypes.Add(ResourceStrings.gvj())
        _simpleFieldTypes.Add(ResourceStrings.hkh())
        _simpleFieldTypes.Add(ResourceStrings.Ύ())
        _simpleFieldTypes.Add(ResourceStrings.fqf())
        _simpleFieldTypes.Add(ResourceStrings.gxa())
        _simpleFieldTypes.Add(ResourceStrings.gxb())
        _simpleFieldTypes.Add(ResourceStrings.gxc())
        _simpleFieldTypes.Add(ResourceStrings.hki())
        _simpleFieldTypes.Add(ResourceStrings.hkj())
        _simpleFieldTypes.Add(ResourceStrings.hkk())
        _simpleFieldTypes.Add(ResourceStrings.hkl())
        _simpleFieldTypes.Add(ResourceStrings.hkm())
        _simpleFieldTypes.Add(ResourceStrings.gyb())
    End Sub
    ''' <summary>
    ''' Sort key for the Generate methods: an ordinal, case-sensitive match on ResourceStrings.gve()
    ''' gives 1, and anything else, Nothing included, gives 0, so that type sorts after all others.
    ''' </summary>
    Private Function GetFieldTypeOrder(ByVal FieldTyp As String) As Integer
        If String.Equals(FieldTyp, ResourceStrings.gve()) Then
            Return 1
        End If
        Return 0
    End Function
    ''' <summary>
    ''' True when the target list has a field whose Name equals the argument, compared ordinally and
    ''' case-sensitively; an empty field collection gives False without running the query. It needs
    ''' _targetList, which the web-to-web constructor leaves unset.
    ''' </summary>
    Public Function ListContainsField(ByVal mapingTypeID As String) As Boolean
        Dim status As Boolean = False
        If _targetList.Fields.Count > 0 Then
            Dim matches = From field As FieldDefinition In _targetList.Fields
                          Where String.Equals(mapingTypeID, field.Name)
                          Select field

            If matches.Count > 0 Then
                status = True
            End If
        End If
        Return status
    End Function
    ''' <summary>
    ''' Compares with DisplayName2 rather than Name, ordinally and case-sensitively, among the
    ''' target web's Properties. GenerateSOMSchemaSite passes the inner field's
    ''' ResourceStrings.ekt() attribute, and an empty Properties collection gives False.
    ''' </summary>
    Public Function SiteContainsField(ByVal fieldDisplayName As String) As Boolean
        Dim status As Boolean = False
        If _targetWeb.Properties.Count > 0 Then
            Dim matches = From field As FieldDefinition In _targetWeb.Properties
                          Where String.Equals(fieldDisplayName, field.DisplayName2)
                          Select field
            If matches.Count > 0 Then
                status = True
            End If
        End If
        Return status
    End Function
    Private Sub ApplySchema(ByVal schema As XElement)


    End Sub
End Class
End Namespace
