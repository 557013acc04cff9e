' Checks SharePoint column definitions taken from a source web or list against a target web. It
' rewrites the attributes that point at source-side objects, such as lookup lists, term sets,
' external content types, user groups and XML namespaces, and collects each accepted column as a
' FieldInformation entry in one shared Fields element. AddFieldSchema and AddSiteFieldSchema fill
' that element one source field at a time. GenerateSOMSchema and GenerateSOMSchemaSite later read
' such an element back into ColumnDetails arrays with Calculated columns placed last, and
' GenerateSOAPListField sends Field definitions to the target list through the target web's SOAP
' request manager. For taxonomy and TargetTo columns, an Add method must run first in the same
' instance, because it records the namespace the Generate methods need to find those Field
' elements.
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports System.Text.RegularExpressions
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Net

Namespace Pelvera.SharePoint.Remoting
''' <summary>
''' Holds the source and target objects for one copy run, plus the Fields element that collects
''' accepted columns. The constructor used decides which source objects are set: the list-level
''' methods read m_sourceList and m_targetList, while the site-level methods read only the webs.
''' </summary>
Public Class SPFieldCreator


    Delegate Sub FieldCreatorOption(ByVal field As XElement)
    ''' <summary>
    ''' Source web: lookup lists, user groups and content types (site level) are searched here, and
    ''' so are calculated-column references at site level. The list-level constructor takes it from
    ''' the source list's parent web.
    ''' </summary>
    Private m_sourceWeb As SPWeb
    ''' <summary>
    ''' Target web: lists, groups, the root web and existing site columns are looked up here. The
    ''' schema constructor takes it from the target list's parent web.
    ''' </summary>
    Private m_targetWeb As SPWeb

    Private m_sourceList As SPList
    Private m_targetList As SPList
    ''' <summary>
    ''' Written by its enum name into the Action element of every entry built by CreateFieldSchema
    ''' or CreateSiteFieldSchema. Only the list and site constructors assign it.
    ''' </summary>
    Private m_fieldAction As FieldAction
    ''' <summary>
    ''' Written by its enum name into the Command element of every built entry. Only the list and
    ''' site constructors assign it.
    ''' </summary>
    Private m_command As Command
    ''' <summary>
    ''' Collects the FieldInformation entries built by the Add methods. The Case Else branch of each
    ''' Add method also searches it for earlier BusinessData entries, so the order in which columns
    ''' are added affects later checks.
    ''' </summary>
    Private m_fieldCollectionSchema As XElement
    Private m_stsProvider As StsProvider
    Private m_credential As NetworkCredential = Nothing
    Private m_soapRequestManager As SoapRequestManager
    Private m_httpRequestManager As HttpRequestManager
    Private m_errorLogWriter As IErrorLogWriter
    ''' <summary>
    ''' Target-side external content type descriptions, used for BusinessData columns and BDC
    ''' secondary columns. The initializer leaves an empty list for the schema constructor. The
    ''' other constructors replace it with the caller's list, which may be Nothing; that case is
    ''' handled by the BusinessData and Case Else branches.
    ''' </summary>
    Private m_externalDetails As List(Of ExternalDetails) = New List(Of ExternalDetails)()
    ''' <summary>
    ''' Term sets available in the target, matched by TermSetName ignoring case. The matched entry's
    ''' TermSetGUID and TermStoreGUID replace the source values inside taxonomy columns.
    ''' </summary>
    Private m_taxonomyDetails As List(Of TaxonomyDetails) = New List(Of TaxonomyDetails)()
    ''' <summary>
    ''' Default namespace of the most recent taxonomy Field handled by an Add method. The Generate
    ''' methods combine it with "Field" to find taxonomy Field elements, so they depend on an
    ''' earlier Add call in the same instance.
    ''' </summary>
    Private m_taxonomyNamespace As XNamespace
    ''' <summary>
    ''' Default namespace of the most recent TargetTo Field handled by an Add method. The Generate
    ''' methods use it in the same way as the taxonomy namespace.
    ''' </summary>
    Private m_targetToNamespace As XNamespace
    Private m_targetLookupList As String
    Private m_targetShowField As String
    Private m_targetTermStore As String
    Private m_targetTermset As String
    Private m_targetTaxGroup As String
    Private m_targetExternalContentType As String
    ''' <summary>
    ''' Set to True only by the web-to-web constructor.
    ''' </summary>
    Private m_isSiteLevel As Boolean = False
    ''' <summary>
    ''' When True, the Add methods try the Target* mapping values after a direct name match in the
    ''' target fails. When False, such a column is rejected.
    ''' </summary>
    Private m_isMappingAvailable As Boolean = False
    ''' <summary>
    ''' Sets up a list-to-list copy. The source web comes from the source list's parent web, while
    ''' the target web is passed in separately. The collector starts as an empty Fields element,
    ''' with action and command set to their non-creating and non-overwriting members.
    ''' </summary>
    Public Sub New(ByVal sourceList As SPList, ByVal targetList As SPList, ByVal externalDetails As List(Of ExternalDetails), ByVal taxonomyDetails As List(Of TaxonomyDetails), ByVal targetWeb As SPWeb)
        Me.m_sourceList = sourceList
        Me.m_targetList = targetList
        Me.m_sourceWeb = Me.m_sourceList.ParentWeb
        Me.m_targetWeb = targetWeb
        Me.m_fieldAction = FieldAction.FieldDoNotCreater
        Me.m_command = Command.DonotOverwrite
        Me.m_fieldCollectionSchema = New XElement("Fields", "")
        Me.m_externalDetails = externalDetails
        Me.m_taxonomyDetails = taxonomyDetails
    End Sub
    ''' <summary>
    ''' Wraps an existing Fields schema for one target list, for use with the Generate and SOAP
    ''' methods. No source web or list, action or command is set here, and the Add and Create
    ''' methods read those members.
    ''' </summary>
    Public Sub New(ByVal schema As XElement, ByVal targetList As SPList)
        Me.m_fieldCollectionSchema = schema
        Me.m_targetList = targetList
        Me.m_targetWeb = Me.m_targetList.ParentWeb
    End Sub
    ''' <summary>
    ''' Sets up a web-to-web copy of site columns. m_sourceList and m_targetList stay Nothing, so
    ''' only the site-level methods and IsSiteFieldExists have the members they read.
    ''' </summary>
    Public Sub New(ByVal sourceWeb As SPWeb, ByVal targetWeb As SPWeb, ByVal externalDetails As List(Of ExternalDetails), ByVal taxonomyDetails As List(Of TaxonomyDetails))
        Me.m_sourceWeb = sourceWeb
        Me.m_targetWeb = targetWeb
        Me.m_fieldAction = FieldAction.FieldDoNotCreater
        Me.m_command = Command.DonotOverwrite
        Me.m_fieldCollectionSchema = New XElement("Fields", "")
        Me.m_externalDetails = externalDetails
        Me.m_taxonomyDetails = taxonomyDetails
        Me.m_isSiteLevel = True
    End Sub

    ''' <summary>
    ''' Exposes the collector. Replacing it changes what later Add calls append to and what the BDC
    ''' secondary-column check in Case Else searches.
    ''' </summary>
    Public Property FieldCollectionSchema() As XElement
        Get
            Return Me.m_fieldCollectionSchema
        End Get
        Set(ByVal value As XElement)
            Me.m_fieldCollectionSchema = value
        End Set
    End Property
    ''' <summary>
    ''' Mapping value with two uses. For BusinessData columns it must be one of the mapped entity's
    ''' SecondaryFields and becomes BdcField. For lookups it is matched, ignoring case, against a
    ''' column DisplayName in the mapped target list and becomes ShowField.
    ''' </summary>
    Public Property TargetShowField() As String
        Get
            Return Me.m_targetShowField
        End Get
        Set(ByVal value As String)
            Me.m_targetShowField = value
        End Set
    End Property
    Public Property TargetTermStore() As String
        Get
            Return Me.m_targetTermStore
        End Get
        Set(ByVal value As String)
            Me.m_targetTermStore = value
        End Set
    End Property
    ''' <summary>
    ''' Mapping value matched, ignoring case, against TaxonomyDetails.TermSetName when the source
    ''' term set name has no match in the target.
    ''' </summary>
    Public Property TargetTermset() As String
        Get
            Return Me.m_targetTermset
        End Get
        Set(ByVal value As String)
            Me.m_targetTermset = value
        End Set
    End Property
    Public Property TargetTaxGroup() As String
        Get
            Return Me.m_targetTaxGroup
        End Get
        Set(ByVal value As String)
            Me.m_targetTaxGroup = value
        End Set
    End Property
    ''' <summary>
    ''' Mapping value matched exactly (ordinal, case-sensitive) against ExternalDetails.EntityName
    ''' when the source entity name has no match.
    ''' </summary>
    Public Property TargetExternalContentType() As String
        Get
            Return Me.m_targetExternalContentType
        End Get
        Set(ByVal value As String)
            Me.m_targetExternalContentType = value
        End Set
    End Property
    ''' <summary>
    ''' Mapping value matched, ignoring case, against target list titles when the source lookup list
    ''' cannot be resolved directly.
    ''' </summary>
    Public Property TargetLookupList() As String
        Get
            Return Me.m_targetLookupList
        End Get
        Set(ByVal value As String)
            Me.m_targetLookupList = value
        End Set
    End Property
    Public Property IsMappingAvailable() As Boolean
        Get
            Return Me.m_isMappingAvailable
        End Get
        Set(ByVal value As Boolean)
            Me.m_isMappingAvailable = value
        End Set
    End Property

    ''' <summary>
    ''' Reads FieldInformation entries shaped like those from CreateSiteFieldSchema and turns each
    ''' into ColumnDetails holding the Field as an XmlElement together with its DefaultView and
    ''' ContentType texts. An entry whose Field Name already exists as a site column in the target
    ''' web is logged and skipped. An exception inside one entry is logged without stopping the
    ''' others. Returns Nothing when the input is Nothing or when no entry is left.
    ''' </summary>
    Public Function GenerateSOMSchemaSite(ByVal fieldInfoSchema As XElement) As ColumnDetails()

        Dim lists As List(Of ColumnDetails) = New List(Of ColumnDetails)()
        Dim ns As XNamespace = ""
        Dim fields As IEnumerable(Of ColumnDetails)
        If (fieldInfoSchema IsNot Nothing) Then
            For Each schema As XElement In fieldInfoSchema.Elements()

                Try
                    ' FieldType decides which namespace to search for the Field. Taxonomy and
                    ' TargetTo Fields keep their own default namespace, while other Fields had
                    ' their namespace declarations removed and sit in no namespace.
                    Dim columnType As String = schema.Element(ns + "FieldType").Value
                    Dim fieldSchema As XElement
                    If (columnType = "TaxonomyFieldType" Or columnType = "TaxonomyFieldTypeMulti") Then
                        fieldSchema = schema.Element(Me.m_taxonomyNamespace + "Field")
                    ElseIf (columnType = "TargetTo") Then
                        fieldSchema = schema.Element(Me.m_targetToNamespace + "Field")
                    Else
                        fieldSchema = schema.Element(ns + "Field")
                    End If
                    Dim contentTypeID As String = schema.Element(ns + "ContentType").Value
                    Dim defaultView As String = schema.Element(ns + "DefaultView").Value
                    Dim commandTypeList As String = schema.Element(ns + "Command").Value
                    ' The Name attribute is tested against both InternalName and DisplayName of
                    ' the target web's site columns, so a clash with either name skips the entry.
                    If Me.IsSiteFieldExists(fieldSchema.@Name) = False Then
                        Dim fieldCollSchema As ColumnDetails = New ColumnDetails(Me.GenerateSOMSchemaAttributes(fieldSchema), defaultView, contentTypeID)
                        lists.Add(fieldCollSchema)
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCreator", "GenerateSOMSchema", "Field already exists in the destination")
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCreator", "GenerateSOMSchemaSite", ex.Message)
                End Try
            Next
            If (lists.Count > 0) Then
                ' Stable sort on GetNumFromKey: Calculated gets 1 and every other type gets 0, so
                ' Calculated entries move after all others and each group keeps its input order.
                ' For example, Text, Calculated, Lookup becomes Text, Lookup, Calculated. The
                ' Select is an identity projection.
                fields = lists.OrderBy(Function(fieldSchema As ColumnDetails) Me.GetNumFromKey(fieldSchema.Schema.Attributes("Type").Value)).[Select](Function(fieldSchema As ColumnDetails) fieldSchema)
                If (fields.Count() > 0) Then
                    Return fields.ToArray()
                Else
                End If
            Else
            End If
        Else
            ' A Nothing input is only logged; the method then falls through to return Nothing.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCreator", "GenerateSOMSchemaSite", "The Field Collection Schema is empty")
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' List-level counterpart of GenerateSOMSchemaSite. It converts every FieldInformation entry
    ''' without checking whether the column already exists in the target. It has no per-entry
    ''' handler, so a missing FieldType, ContentType, DefaultView, Command or Field element raises
    ''' an exception to the caller instead of skipping that entry.
    ''' </summary>
    Public Function GenerateSOMSchema(ByVal fieldInfoSchema As XElement) As ColumnDetails()

        Dim lists As List(Of ColumnDetails) = New List(Of ColumnDetails)()
        Dim ns As XNamespace = ""
        Dim fields As IEnumerable(Of ColumnDetails)
        If (fieldInfoSchema IsNot Nothing) Then

            For Each schema As XElement In fieldInfoSchema.Elements()

                Dim colDetails As ColumnDetails
                Dim commandTypeList As String
                Dim defaultView As String
                Dim contentTypeID As String
                Dim fieldSchema As XElement
                Dim columnType As String = schema.Element(ns + "FieldType").Value
                If (columnType = "TaxonomyFieldType" Or columnType = "TaxonomyFieldTypeMulti") Then
                    fieldSchema = schema.Element(Me.m_taxonomyNamespace + "Field")
                ElseIf (columnType = "TargetTo") Then
                    fieldSchema = schema.Element(Me.m_targetToNamespace + "Field")
                Else
                    fieldSchema = schema.Element(ns + "Field")
                End If
                contentTypeID = schema.Element(ns + "ContentType").Value
                defaultView = schema.Element(ns + "DefaultView").Value
                commandTypeList = schema.Element(ns + "Command").Value
                ' Each entry becomes one ColumnDetails in input order; reordering happens only in
                ' the sort below.
                colDetails = New ColumnDetails(Me.GenerateSOMSchemaAttributes(fieldSchema), defaultView, contentTypeID)
                lists.Add(colDetails)

            Next

            If (lists.Count > 0) Then
                ' Same ordering rule as in GenerateSOMSchemaSite: Calculated columns last, with
                ' the relative order of the rest kept.
                fields = lists.OrderBy(Function(fieldSchema As ColumnDetails) Me.GetNumFromKey(fieldSchema.Schema.Attributes("Type").Value)).[Select](Function(fieldSchema As ColumnDetails) fieldSchema)
                If (fields.Count() > 0) Then
                    Return fields.ToArray()
                Else
                End If
            Else
            End If
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCreator", "GenerateSOMSchema", "The Field Collection Schema is empty")
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Wraps each child's Field element in a Method element that has a running ID and the target
    ''' list's default view URL as AddToView. It collects these under one Fields element and sends
    ''' it in a single AddListFields request addressed by the target web URL and the target list ID.
    ''' Returns True whenever no exception occurs, and False after logging otherwise.
    ''' </summary>
    Public Function GenerateSOAPListField(ByVal schema As XElement) As Boolean
        Dim batchPreparationStatus As Boolean
        Dim resultBindingValue As XElement = Nothing
        Dim newrecordCount As Integer
        Dim isExistBindingValue As XElement
        Dim methodFieldValueList As XElement = Nothing
        Dim methodListFieldValueList As XElement = Nothing
        isExistBindingValue = Nothing
        newrecordCount = 0
        Try
            If (schema IsNot Nothing) Then
                resultBindingValue = schema
                methodFieldValueList = New XElement("Fields", "")
                methodListFieldValueList = New XElement("Fields", "")
                Dim commandAttributeBindingValue As XElement = Nothing
                Dim newListItem As XElement = Nothing
                Dim isExist1BindingValue As XElement = Nothing
                ' The counter advances for every child, whether it has a Field or not, so IDs can
                ' have gaps. For example, children A (with Field), B (without) and C (with Field)
                ' give Method IDs 0 and 2.
                For Each listViewAttributeBindingValue As XElement In resultBindingValue.Elements()
                    newListItem = New XElement("Method", "")
                    newListItem.@ID = CStr(newrecordCount)
                    If (listViewAttributeBindingValue.Element("Field") IsNot Nothing) Then
                        isExist1BindingValue = listViewAttributeBindingValue.Element("Field")
                        ' The Field already has a parent inside schema, so LINQ to XML adds a copy
                        ' and leaves schema unchanged.
                        newListItem.Add(isExist1BindingValue)

                        newListItem.@AddToView = Me.m_targetList.DefaultViewUrl
                        methodFieldValueList.Add(newListItem)
                    End If
                    newrecordCount = newrecordCount + 1
                Next
                ' The SOAP call takes an XmlElement, so the XElement overload of
                ' GenerateSOMSchemaAttributes converts the built Fields element through an
                ' XmlReader.
                Dim fieldsNode As XmlElement = Me.GenerateSOMSchemaAttributes(methodFieldValueList)
                ' The remote call is skipped when no child carried a Field element.
                If Not (fieldsNode.ChildNodes.Count = 0) Then
                    Me.m_targetWeb.RequestManager.Soap.AddListFields(Me.m_targetWeb.Url, Me.m_targetList.ID.ToString(), fieldsNode)
                End If

            End If
            ' Also reached when schema is Nothing or nothing was sent, so True means only that no
            ' exception occurred.
            batchPreparationStatus = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCreator", "GetAssociatedPermissionForItem", "Preparation", ex.Message)
            batchPreparationStatus = False
        End Try
        Return batchPreparationStatus
    End Function
    ''' <summary>
    ''' Checks one source site column against the target web by its type, rewrites the attributes
    ''' that refer to source-side objects, and on success appends a FieldInformation entry to the
    ''' collector. Returns True only when the type check passes and CreateSiteFieldSchema builds the
    ''' entry. errorMessage is written only on the branches that assign it, so a False result can
    ''' leave the caller's value unchanged.
    ''' </summary>
    Public Function AddSiteFieldSchema(ByVal sourceField As SPField, ByRef errorMessage As String) As Boolean
        Dim success As Boolean = False
        Dim status As Boolean = False

        Dim siteColumnSchema As XElement = Nothing
        Dim fieldSchemaAttributes As XElement = Nothing
        ' Working copy parsed from the source field's XML. Namespace declarations are removed
        ' except for taxonomy and TargetTo, and every later attribute change is made on this copy,
        ' not on the source field.
        fieldSchemaAttributes = Me.GenerateSOMSchemaAttributes(sourceField.FieldNode)
        Select Case sourceField.Type
            ' If a target entity has the same EntityName (exact, case-sensitive), the column keeps
            ' its entity and lobsystem names and only takes the target EntityNamespace. Otherwise,
            ' with mapping on, the entity named by TargetExternalContentType replaces EntityName,
            ' LobSystemInstance and EntityNamespace, and TargetShowField must be one of that
            ' entity's SecondaryFields.
            Case "BusinessData"
                Dim lobEntityNameBindingValue As String = sourceField.LobEntityName
                Dim lobEntityNamespaceBindingValue As String = sourceField.LobEntityNamespace
                Dim lobSystemInstanceBindingValue As String = sourceField.LobSystemInstance
                Dim externalDetail As List(Of ExternalDetails) = Me.m_externalDetails
                If (externalDetail IsNot Nothing) Then
                    Dim entityDetail As IEnumerable(Of ExternalDetails) = externalDetail.Where(Function(entity As ExternalDetails)
                                                                                                   Return String.Equals(entity.EntityName, lobEntityNameBindingValue)
                                                                                               End Function).Select(Function(entity As ExternalDetails) entity)
                    If (entityDetail.Count > 0) Then
                        status = True
                        Dim matchedEntity As ExternalDetails = entityDetail.First()
                        fieldSchemaAttributes.@EntityNamespace = matchedEntity.EntityNamespace
                    Else
                        If (Me.m_isMappingAvailable) Then
                            Dim mappingExternalDetail As IEnumerable(Of ExternalDetails) = externalDetail.Where(Function(entity As ExternalDetails)
                                                                                                                   Return String.Equals(entity.EntityName, Me.m_targetExternalContentType)
                                                                                                               End Function).Select(Function(entity As ExternalDetails) entity)
                            If (mappingExternalDetail.Count > 0) Then
                                Dim mappedEntity As ExternalDetails = mappingExternalDetail.First()
                                fieldSchemaAttributes.@EntityName = mappedEntity.EntityName
                                fieldSchemaAttributes.@LobSystemInstance = mappedEntity.SystemInsance
                                fieldSchemaAttributes.@EntityNamespace = mappedEntity.EntityNamespace
                                ' BdcField is rewritten only when the mapped entity has the show
                                ' field; otherwise the column is rejected with a message naming
                                ' both values.
                                If (mappedEntity.SecondaryFields.Contains(Me.m_targetShowField)) Then
                                    fieldSchemaAttributes.@BdcField = Me.m_targetShowField
                                    status = True
                                Else
                                    status = False
                                    errorMessage = "Specified show field [" & Me.m_targetShowField & "] not found in the specified external content type [" & Me.m_targetExternalContentType & "]."
                                End If
                            Else
                                errorMessage = "Unable to find the external content type details [" & Me.m_targetExternalContentType & "]  in the target server based on the mapping."
                            End If
                        Else
                            errorMessage = "Unable to find the eternal content type details [" & lobEntityNameBindingValue & "] in the target server."
                        End If
                    End If
                Else
                    errorMessage = "Unable to find the eternal content details [" & lobEntityNameBindingValue & "] in the target server."
                End If
            ' Every FieldRefs entry must name a column whose InternalName exists among the source
            ' web's fields. The join yields one row per match. With refs Title and Amount both
            ' present, the count is 2 = 2 and the column passes; with Amount absent, the count is
            ' 1 and the column is rejected. A column without FieldRefs passes.
            Case "Calculated"
                If (fieldSchemaAttributes.Element("FieldRefs") IsNot Nothing) Then
                    Dim fieldRefs As XElement = fieldSchemaAttributes.Element("FieldRefs")
                    Dim count As Integer = fieldRefs.Elements().Count()
                    Dim internalNames As IEnumerable(Of String) = Me.m_sourceWeb.Fields.Cast(Of Object)().Select(Function(field) CType(field, SPField)).Join(fieldRefs.Elements(), Function(field As SPField) field.InternalName, Function(fieldRef As XElement) fieldRef.@Name, Function(field As SPField, fieldRef As XElement) field.DisplayName)
                    If (Object.Equals(internalNames.Count(), count)) Then
                        status = True
                    Else
                        errorMessage = "Unable to find the reference field(s) in the target Web."
                        status = False
                    End If
                Else
                    status = True
                End If
            ' Resolves the lookup target in three steps. First, the source web list whose Name
            ' equals the upper-cased LookupListGuid value gives a Title. Next, a target list with
            ' exactly that Title becomes the new List. Last, the show field must exist in that
            ' list by InternalName. If no source list matches, no message is set and only the
            ' mapping fallback can accept the column.
            Case "Lookup", "LookupMulti"
                Dim targetLookupListTitle As String
                Dim sourceLookupListName As String
                Dim sourceLookupShowField As String
                targetLookupListTitle = String.Empty
                sourceLookupListName = sourceField.LookupListGuid
                sourceLookupShowField = sourceField.LookupShowField
                Dim returntrue As Boolean = False
                Dim destinationList As String = String.Empty
                Dim sourceListName As String = sourceField.LookupWebID
                Dim sourceWeb As SPWeb = Nothing
                Dim sourceListServerTemplate As Integer
                ' String.Equals here is ordinal and case-sensitive, so a list matches only when
                ' its Name equals the upper-cased value character for character.
                Dim sourcelist As IEnumerable(Of SPList) = Me.m_sourceWeb.Lists.Cast(Of Object).Select(Function(list) CType(list, SPList)).Where(Function(list As SPList) String.Equals(list.Name, sourceLookupListName.ToUpper())).Select(Function(list As SPList) list)
                If (sourcelist.Count > 0) Then
                    targetLookupListTitle = sourcelist.First().Title
                    sourceListServerTemplate = sourcelist.First().ServerTemplate
                    destinationList = sourcelist.First().Name
                    Dim destinationLists As IEnumerable(Of SPList) = Me.m_targetWeb.Lists.Cast(Of Object).Select(Function(list) CType(list, SPList)).Where(Function(list As SPList) String.Equals(list.Title, targetLookupListTitle)).Select(Function(list As SPList) list)
                    If (destinationLists.Count() > 0) Then
                        Dim destinationLookupListTitle As String
                        Dim lookupList As SPList = destinationLists.First()
                        destinationLookupListTitle = lookupList.Title
                        ' Filters by the same title as destinationLists, so its first element is
                        ' the list already chosen, and that list's Name becomes the List
                        ' attribute.
                        Dim targetListColl As IEnumerable(Of SPList) = Me.m_targetWeb.Lists.Cast(Of Object).Select(Function(list) CType(list, SPList)).Where(Function(list As SPList) String.Equals(destinationLookupListTitle, list.Title)).Select(Function(list As SPList) list)
                        ' Site lookups are repointed to the target web's ID; other lookups keep
                        ' their WebID attribute.
                        If (sourceField.IsSiteLookup) Then fieldSchemaAttributes.@WebID = Me.m_targetWeb.ID.ToString()
                        If (targetListColl.Count() > 0) Then
                            fieldSchemaAttributes.@List = targetListColl.First().Name
                        End If
                        Dim lookupColumns As IEnumerable(Of SPField) = lookupList.Fields.Cast(Of Object).Select(Function(field) CType(field, SPField)).Where(Function(field As SPField) String.Equals(field.InternalName, sourceLookupShowField)).Select(Function(field As SPField) field)
                        If (lookupColumns.Count() > 0) Then
                            status = True
                        Else
                            errorMessage = "Lookup list [" & targetLookupListTitle & "] found in the target site. Unable to find the showfield [" & sourceLookupShowField & "] in the target site."
                        End If
                    Else
                        errorMessage = "Unable to find the specified lookup list [" & targetLookupListTitle & "] in the target site. "
                    End If
                End If

                ' Mapping fallback, tried only when the direct path did not accept the column. It
                ' looks for the target list titled TargetLookupList and a column in it whose
                ' DisplayName is TargetShowField, both ignoring case. On success it clears any
                ' message from the direct path and sets ShowField to that display name and List to
                ' the list's Name.
                If (Not status AndAlso Me.m_isMappingAvailable) Then
                    Dim sourceLookupList As IEnumerable(Of SPList) = Me.m_targetWeb.Lists.Cast(Of Object).Select(Function(targetlookupList) CType(targetlookupList, SPList)).Where(Function(targetlookupList As SPList) String.Equals(targetlookupList.Title, Me.m_targetLookupList, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(targetlookupList As SPList) targetlookupList)
                    If (sourceLookupList.Count > 0) Then
                        Dim splist As SPList = sourceLookupList.First()

                        Dim sourceLookupcolumn As IEnumerable(Of SPField) = splist.Fields.Cast(Of Object).Select(Function(targetLookupColumn) CType(targetLookupColumn, SPField)).Where(Function(targetLookupColumn As SPField) String.Equals(targetLookupColumn.DisplayName, Me.m_targetShowField, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(targetLookupColumn As SPField) targetLookupColumn)
                        If (sourceLookupcolumn.Count > 0) Then
                            Dim slook As SPField = sourceLookupcolumn.First()
                            fieldSchemaAttributes.@ShowField = slook.DisplayName
                            fieldSchemaAttributes.@List = splist.Name
                            errorMessage = ""
                            status = True
                        Else
                            errorMessage = "Lookup list [" & Me.m_targetLookupList & "] found in the target site. Unable to find the showfield [" & Me.m_targetShowField & "] in the target list."
                        End If
                    Else
                        errorMessage = "Unable to find the specified lookup list [" & Me.m_targetLookupList & "] in the target site. "
                    End If

                End If

            ' Stores the Field's default namespace in m_taxonomyNamespace for the Generate
            ' methods. It then picks the web whose TaxonomyHiddenList ID goes into List and whose
            ' ID goes into WebId. For a target of version family 2010 or later, that web is
            ' fetched through CSOM by the target web's URL. Otherwise it is the target web itself
            ' when it has no parent web, or its root web if it has one.
            Case "TaxonomyFieldType", "TaxonomyFieldTypeMulti"
                Dim sourceTermsetName As String
                Dim sspid As String = sourceField.TaxonomySspID
                Dim termSetId As String = sourceField.TermSetID
                Dim taxonomyGroup As String = String.Empty
                Dim termSetValue As String = String.Empty
                Dim listID As String = String.Empty
                Dim targetRootWeb As SPWeb = Nothing
                Dim webID As Guid
                Dim fieldNamespace As XNamespace = fieldSchemaAttributes.GetDefaultNamespace()
                Dim useTargetSchema As Boolean = False
                Me.m_taxonomyNamespace = fieldNamespace
                If Me.m_targetWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                    targetRootWeb = CType(Me.m_targetWeb.RequestManager.CSOM.GetWeb(Me.m_targetWeb.Url), SPWeb)
                ElseIf ((Me.m_targetWeb IsNot Nothing) AndAlso (Me.m_targetWeb.ParentWeb Is Nothing)) Then
                    targetRootWeb = Me.m_targetWeb
                Else
                    targetRootWeb = Me.m_targetWeb.GetRootWeb(Me.m_targetWeb)
                End If

                If Not targetRootWeb Is Nothing Then
                    Dim taxonomyHiddenList As SPList = targetRootWeb.Lists("TaxonomyHiddenList")
                    listID = taxonomyHiddenList.ID.ToString()
                    webID = targetRootWeb.ID
                End If

                ' The source term set name is found from the field's TermSetID and matched,
                ' ignoring case, against the target's TaxonomyDetails. The matched entry supplies
                ' the target term set GUID and term store GUID.
                sourceTermsetName = sourceField.GetTermSetName(termSetId)

                Dim taxmapDetails As IEnumerable(Of TaxonomyDetails) = Me.m_taxonomyDetails.Where(Function(taxDetails As TaxonomyDetails) String.Equals(taxDetails.TermSetName, sourceTermsetName, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(taxDetails As TaxonomyDetails)
                                                                                                                                                                                                                                                   Return taxDetails
                                                                                                                                                                                                                                               End Function)
                If (taxmapDetails.Count() > 0) Then
                    Dim matchedTaxDetails As TaxonomyDetails = taxmapDetails.First()
                    termSetValue = matchedTaxDetails.TermSetGUID
                    taxonomyGroup = matchedTaxDetails.TermStoreGUID
                    status = True
                Else
                    ' With mapping on, the term set named TargetTermset is used instead. Without
                    ' mapping, the message distinguishes a term set name that could not be read
                    ' from the source (Nothing or empty) from a name that is missing in the
                    ' target.
                    If (Me.m_isMappingAvailable) Then
                        Dim mappedTaxDetails As IEnumerable(Of TaxonomyDetails) = Me.m_taxonomyDetails.Where(Function(taxmappingDetails As TaxonomyDetails)
                                                                                                                 Return String.Equals(taxmappingDetails.TermSetName, Me.m_targetTermset, StringComparison.InvariantCultureIgnoreCase)
                                                                                                             End Function).[Select](Function(taxmappingDetails As TaxonomyDetails) taxmappingDetails)
                        If (mappedTaxDetails.Count > 0) Then
                            Dim taxmapping As TaxonomyDetails = mappedTaxDetails.First()
                            termSetValue = taxmapping.TermSetGUID
                            taxonomyGroup = taxmapping.TermStoreGUID
                            useTargetSchema = True
                            status = True
                        Else
                            errorMessage = "Unable to find the matching term set [" & Me.m_targetTermset & "] in the target SharePoint server."
                            status = False
                        End If
                    Else
                        If (String.IsNullOrEmpty(sourceTermsetName)) Then
                            errorMessage = "Unable to find the term set in the source SharePoint server."
                            status = False
                        Else
                            errorMessage = "Unable to find the term set [" & sourceTermsetName & "] in the target SharePoint server."
                            status = False
                        End If
                    End If

                End If
                ' List is set to the hidden list ID even when the column is rejected, and stays
                ' empty when no root web was found.
                fieldSchemaAttributes.@List = listID
                Dim taxonomyCustomizationSchema As XElement = fieldSchemaAttributes.Element(fieldNamespace + "Customization")
                ' On success, SourceID becomes the target web ID and WebId becomes the chosen
                ' web's ID. Then, inside Customization/ArrayOfProperty, the Property named SspId
                ' gets the term store GUID and the Property named TermSetId gets the term set
                ' GUID. Names are read in the default namespace of the first Property, so all
                ' Property elements need to share it.
                If (status) Then
                    fieldSchemaAttributes.@SourceID = Me.m_targetWeb.ID.ToString()
                    fieldSchemaAttributes.@WebId = webID.ToString()
                    If Not (taxonomyCustomizationSchema Is Nothing) Then
                        taxonomyCustomizationSchema = taxonomyCustomizationSchema.Element(fieldNamespace + "ArrayOfProperty")
                        If Not (taxonomyCustomizationSchema Is Nothing) Then
                            Dim propertyNamespace As XNamespace
                            Dim nsField As XNamespace = taxonomyCustomizationSchema.GetDefaultNamespace()
                            Dim fieldElement As XElement = taxonomyCustomizationSchema.Element(nsField + "Property")
                            propertyNamespace = fieldElement.GetDefaultNamespace()
                            Dim fieldNameElement As XElement = fieldElement.Element(propertyNamespace + "Name")
                            Dim fieldValue As String = fieldNameElement.Value
                            ' Selects every Property whose Name is SspId; only the first match is
                            ' updated.
                            Dim termStore As IEnumerable(Of XElement) = taxonomyCustomizationSchema.Elements().Where(Function(schema As XElement) schema.Element(propertyNamespace + "Name").Value = "SspId").[Select](Function(schema As XElement)
                                                                                                                                                                                                                         Return schema
                                                                                                                                                                                                                     End Function)
                            If (termStore.Count() > 0) Then
                                termStore.First().Element(propertyNamespace + "Value").Value = taxonomyGroup
                            End If
                            Dim termSetSchema As IEnumerable(Of XElement) = taxonomyCustomizationSchema.Elements().Where(Function(schema As XElement) schema.Element(propertyNamespace + "Name").Value = "TermSetId").[Select](Function(schema As XElement)
                                                                                                                                                                                                                                Return schema
                                                                                                                                                                                                                            End Function)
                            If (termSetSchema.Count() > 0) Then
                                termSetSchema.First().Element(propertyNamespace + "Value").Value = termSetValue
                                status = True
                            End If
                        End If
                    End If
                End If

            ' Reads ShowField and UserSelectionScope from a second parse of the source field and
            ' opens CSOM contexts on both webs before any group lookup. A scope of "0" is accepted
            ' as is. Any other non-empty scope is treated as a source group ID: the group's name
            ' must match a target group name exactly, and that target group's ID replaces the
            ' scope.
            Case "User", "UserMulti"
                Dim targetUserGroupName As String
                Dim sourceShowField As String
                Dim sourceUserScope As String
                Dim userFieldSchema As XElement = Me.GenerateSOMSchemaAttributes(sourceField.FieldNode)
                targetUserGroupName = String.Empty
                Dim targetUserGroupID As String = String.Empty
                sourceShowField = userFieldSchema.@ShowField
                sourceUserScope = userFieldSchema.@UserSelectionScope
                Dim sourceWeb As SPWeb = Nothing
                Me.m_sourceWeb.InitializeCSOMContext()
                Me.m_targetWeb.InitializeCSOMContext()
                If Not String.IsNullOrEmpty(sourceUserScope) Then
                    'Default to All
                    If String.Equals(sourceUserScope, "0", StringComparison.InvariantCultureIgnoreCase) Then
                        status = True
                    Else
                        ' Group IDs are compared as strings, and the first source group with a
                        ' matching ID gives the name carried over to the target.
                        Dim sourceUserGroupSource As IEnumerable(Of String) = Me.m_sourceWeb.AllUserGroups.Cast(Of Object).Select(Function(userGroup) CType(userGroup, SPUserGroup)).Where(Function(userGroup As SPUserGroup) String.Equals(userGroup.ID, sourceUserScope)).[Select](Function(userGroup As SPUserGroup) userGroup.Name)
                        If (sourceUserGroupSource.Count > 0) Then
                            targetUserGroupName = sourceUserGroupSource.First()

                            Dim targetUserGroupSource As IEnumerable(Of String) = Me.m_targetWeb.AllUserGroups.Cast(Of Object).Select(Function(userGroup) CType(userGroup, SPUserGroup)).Where(Function(userGroup As SPUserGroup) String.Equals(userGroup.Name, targetUserGroupName)).[Select](Function(userGroup As SPUserGroup) userGroup.ID)
                            If (targetUserGroupSource.Count > 0) Then

                                targetUserGroupID = targetUserGroupSource.First()
                                fieldSchemaAttributes.@UserSelectionScope = targetUserGroupID
                                ' ShowField is checked in the User Information List of the target
                                ' web when it has no parent, or of its root web otherwise.
                                If (Me.m_targetWeb.ParentWeb Is Nothing) Then
                                    sourceWeb = Me.m_targetWeb
                                Else
                                    sourceWeb = Me.m_targetWeb.GetRootWeb(Me.m_targetWeb)
                                End If

                                Dim users As IEnumerable(Of SPField) = sourceWeb.Lists("User Information List").Fields.Cast(Of Object).Select(Function(field) CType(field, SPField)).Where(Function(field As SPField) String.Equals(field.InternalName, sourceShowField)).[Select](Function(field As SPField) field)

                                If (users.Count > 0) Then
                                    status = True
                                Else
                                    status = False
                                    errorMessage = "No matching ShowField[" & sourceShowField & "] exists in the target users list."
                                End If
                            Else
                                errorMessage = "No matching group [" & targetUserGroupName & "] exists in the target web with name [" & targetUserGroupName & "] ."
                                status = False
                            End If
                        Else
                            errorMessage = "No matching group [" & targetUserGroupName & "] exists in the target web."
                        End If
                    End If
                Else
                    ' With no scope, the column is accepted when neither ShowField nor
                    ' UserSelectionScope is present. Otherwise it is accepted only when
                    ' ReadOnlyEnforced is non-empty. An attribute that is present but empty, such
                    ' as UserSelectionScope="", therefore falls through to the ReadOnlyEnforced
                    ' check.
                    If sourceShowField Is Nothing AndAlso sourceUserScope Is Nothing Then
                        status = True
                    Else
                        If (Not String.IsNullOrEmpty(fieldSchemaAttributes.@ReadOnlyEnforced)) Then status = True
                    End If

                End If

            ' Only records the Field's default namespace for the Generate methods; no target-side
            ' check is made.
            Case "TargetTo"
                Me.m_targetToNamespace = fieldSchemaAttributes.GetDefaultNamespace()
                status = True

            ' A column without BdcField passes, because VB's = treats a missing attribute
            ' (Nothing) as equal to String.Empty. A BDC secondary column named like
            ' "Customer:Phone" passes only when the collector already holds an entry whose Field
            ' DisplayName is "Customer" (ignoring case), and an external detail with that entry's
            ' EntityName lists "Phone" among its SecondaryFields. Its parent BusinessData column
            ' must therefore be added first. When m_externalDetails is Nothing, such a column is
            ' rejected without a message.
            Case Else
                Dim BdcField As String = fieldSchemaAttributes.@BdcField
                If (BdcField = String.Empty) Then
                    status = True
                ElseIf (Me.m_externalDetails IsNot Nothing) Then
                    Dim externalContentTypeName As String
                    Dim secondaryFieldName As String
                    Dim displayName As String = fieldSchemaAttributes.@DisplayName
                    If (displayName.Contains(":")) Then
                        ' Only the first two parts are used, so "A:B:C" gives the type name "A"
                        ' and the secondary field "B".
                        Dim splitDispName() As String = displayName.Split(":"c)
                        externalContentTypeName = splitDispName(0)
                        secondaryFieldName = splitDispName(1)
                        ' Searches Field children with no namespace, which is where Field elements
                        ' stripped by GenerateSOMSchemaAttributes sit.
                        Dim matchingSchemas As IEnumerable(Of XElement) = Me.FieldCollectionSchema.Elements.Where(Function(fieldschema As XElement) fieldschema.Element("Field") IsNot Nothing AndAlso String.Equals(fieldschema.Element("Field").@DisplayName, externalContentTypeName, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(fieldschema As XElement)
                                                                                                                                                                                                                                                                                  Return fieldschema
                                                                                                                                                                                                                                                                              End Function)
                        If (matchingSchemas.Count > 0) Then
                            Dim targetEntityName As String
                            targetEntityName = matchingSchemas.First().Element("Field").@EntityName
                            Dim externalDetail As IEnumerable(Of ExternalDetails) = Me.m_externalDetails.Where(Function(externalDetail2 As ExternalDetails) String.Equals(externalDetail2.EntityName, targetEntityName, StringComparison.InvariantCultureIgnoreCase) AndAlso externalDetail2.SecondaryFields.Contains(secondaryFieldName)).[Select](Function(externalDetail2 As ExternalDetails)
                                                                                                                                                                                                                                                                                                                                     Return externalDetail2
                                                                                                                                                                                                                                                                                                                                 End Function)
                            If (externalDetail.Count > 0) Then
                                status = True
                            End If
                        End If
                    Else
                        status = True
                    End If
                End If
        End Select

        ' Object.Equals on the boxed flag is a plain True test. The result becomes True only when
        ' CreateSiteFieldSchema returns an element and it is appended.
        If Object.Equals(status, True) Then

            siteColumnSchema = Me.CreateSiteFieldSchema(fieldSchemaAttributes)
            If siteColumnSchema IsNot Nothing Then
                Me.m_fieldCollectionSchema.Add(siteColumnSchema)
                success = True
            End If
            Return success
        Else
            Return success
        End If

    End Function
    ''' <summary>
    ''' List-level counterpart of AddSiteFieldSchema, with the same per-type checks and rewrites.
    ''' Calculated references are checked against the source list. A lookup to the list being copied
    ''' is allowed. Taxonomy SourceID takes the target list Name, and the entry is built by
    ''' CreateFieldSchema with a real DefaultView flag. Returns True only when the check passes and
    ''' the entry is appended; errorMessage is set only on the branches that assign it.
    ''' </summary>
    Public Function AddFieldSchema(ByVal sourceField As SPField, ByRef errorMessage As String) As Boolean
        Dim success As Boolean = False
        Dim status As Boolean = False

        Dim columnSchema As XElement = Nothing
        Dim fieldSchemaAttributes As XElement = Nothing
        fieldSchemaAttributes = Me.GenerateSOMSchemaAttributes(sourceField.FieldNode)
        Select Case sourceField.Type
            Case "BusinessData"
                Dim lobEntityNameBindingValue As String = sourceField.LobEntityName
                Dim lobEntityNamespaceBindingValue As String = sourceField.LobEntityNamespace
                Dim lobSystemInstanceBindingValue As String = sourceField.LobSystemInstance
                Dim externalDetail As List(Of ExternalDetails) = Me.m_externalDetails
                If (externalDetail IsNot Nothing) Then
                    Dim entityDetail As IEnumerable(Of ExternalDetails) = externalDetail.Where(Function(entity As ExternalDetails)
                                                                                                   Return String.Equals(entity.EntityName, lobEntityNameBindingValue)
                                                                                               End Function).Select(Function(entity As ExternalDetails) entity)
                    If (entityDetail.Count > 0) Then
                        status = True
                        Dim matchedEntity As ExternalDetails = entityDetail.First()
                        fieldSchemaAttributes.@EntityNamespace = matchedEntity.EntityNamespace
                    Else
                        If (Me.m_isMappingAvailable) Then
                            Dim mappingexternalDetail As IEnumerable(Of ExternalDetails) = externalDetail.Where(Function(entity As ExternalDetails)
                                                                                                                    Return String.Equals(entity.EntityName, Me.m_targetExternalContentType)
                                                                                                                End Function).Select(Function(entity As ExternalDetails) entity)
                            If (mappingexternalDetail.Count > 0) Then
                                Dim mappedEntity As ExternalDetails = mappingexternalDetail.First()
                                fieldSchemaAttributes.@EntityName = mappedEntity.EntityName
                                fieldSchemaAttributes.@LobSystemInstance = mappedEntity.SystemInsance
                                fieldSchemaAttributes.@EntityNamespace = mappedEntity.EntityNamespace
                                If (mappedEntity.SecondaryFields.Contains(Me.m_targetShowField)) Then
                                    fieldSchemaAttributes.@BdcField = Me.m_targetShowField
                                    status = True
                                Else
                                    status = False
                                    errorMessage = "Specified show field [" & Me.m_targetShowField & "] not found in the specified external content type [" & Me.m_targetExternalContentType & "]."
                                End If
                            Else
                                errorMessage = "Unable to find the external content type details [" & Me.m_targetExternalContentType & "]  in the target server based on the mapping."
                            End If
                        Else
                            errorMessage = "Unable to find the external content type details [" & lobEntityNameBindingValue & "] in the target server."
                        End If
                    End If
                Else
                    errorMessage = "Unable to find the external content type details [" & lobEntityNameBindingValue & "] in the target server."
                End If
            ' When both elements exist, the Formula text is replaced with the FormulaDisplayNames
            ' text before the reference check.
            Case "Calculated"
                If (fieldSchemaAttributes.Element("Formula") IsNot Nothing AndAlso fieldSchemaAttributes.Element("FormulaDisplayNames") IsNot Nothing) Then

                    fieldSchemaAttributes.Element("Formula").SetValue(fieldSchemaAttributes.Element("FormulaDisplayNames").Value)

                End If
                If (fieldSchemaAttributes.Element("FieldRefs") IsNot Nothing) Then
                    Dim fieldRefs As XElement = fieldSchemaAttributes.Element("FieldRefs")
                    Dim count As Integer = fieldRefs.Elements().Count()
                    ' Same join-count rule as at site level, but against the source list's fields:
                    ' each FieldRef Name needs a matching InternalName, and the match count must
                    ' equal the number of refs.
                    Dim internalNames As IEnumerable(Of String) = Me.m_sourceList.Fields.Cast(Of Object).Select(Function(field) CType(field, SPField)).Join(fieldRefs.Elements(), Function(field As SPField) field.InternalName, Function(fieldRef As XElement) fieldRef.@Name, Function(field As SPField, fieldRef As XElement) field.DisplayName)
                    If (Object.Equals(internalNames.Count(), count)) Then
                        status = True
                    Else
                        errorMessage = "Unable to find the reference field(s) in the target list."
                        status = False
                    End If
                Else
                    status = True
                End If
            Case "Lookup", "LookupMulti"
                Dim targetLookupListTitle As String
                Dim sourceLookupListName As String
                Dim sourceLookupShowField As String
                targetLookupListTitle = String.Empty
                sourceLookupListName = sourceField.LookupListGuid
                sourceLookupShowField = sourceField.LookupShowField
                Dim returntrue As Boolean = False
                Dim destinationList As String = String.Empty
                ' Same ordinal, case-sensitive comparison of list Name with the upper-cased
                ' LookupListGuid value as in the site-level lookup.
                Dim sourcelist As IEnumerable(Of SPList) = Me.m_sourceWeb.Lists.Cast(Of Object).Select(Function(list) CType(list, SPList)).Where(Function(list As SPList) String.Equals(list.Name, sourceLookupListName.ToUpper())).Select(Function(list As SPList) list)
                If (sourcelist.Count > 0) Then
                    targetLookupListTitle = sourcelist.First().Title
                    Dim sourceListServerTemplate As Integer = sourcelist.First().ServerTemplate
                    destinationList = sourcelist.First().Name
                    Dim destinationLists As IEnumerable(Of SPList) = Me.m_targetWeb.Lists.Cast(Of Object).Select(Function(list) CType(list, SPList)).Where(Function(list As SPList) String.Equals(list.Title, targetLookupListTitle)).Select(Function(list As SPList) list)
                    If (destinationLists.Count() > 0) Then
                        Dim destinationLookupListTitle As String
                        Dim lookupList As SPList = destinationLists.First()
                        destinationLookupListTitle = lookupList.Title
                        Dim targetListColl As IEnumerable(Of SPList) = Me.m_targetWeb.Lists.Cast(Of Object).Select(Function(list) CType(list, SPList)).Where(Function(list As SPList) String.Equals(destinationLookupListTitle, list.Title)).Select(Function(list As SPList) list)
                        If (targetListColl.Count() > 0) Then
                            fieldSchemaAttributes.@List = targetListColl.First().Name
                        End If
                        ' Unlike the site-level check, the show field's InternalName is matched
                        ' ignoring case.
                        Dim lookupColumn As IEnumerable(Of SPField) = lookupList.Fields.Cast(Of Object).Select(Function(field) CType(field, SPField)).Where(Function(field As SPField) String.Equals(field.InternalName, sourceLookupShowField, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(field.InternalName, sourceLookupShowField, StringComparison.InvariantCultureIgnoreCase)).Select(Function(field As SPField) field)
                        If (lookupColumn.Count() > 0) Then
                            status = True
                        Else
                            ' A lookup whose source list Name equals the list being copied
                            ' (ignoring case) is accepted even when the target list lacks the show
                            ' field.
                            If String.Equals(destinationList, Me.m_sourceList.Name, StringComparison.InvariantCultureIgnoreCase) Then
                                status = True
                            Else
                                errorMessage = "Lookup list [" & targetLookupListTitle & "] found in the target site. Unable to find the show field [" & sourceLookupShowField & "] in the target list."
                            End If
                        End If
                    Else
                        errorMessage = "Unable to find the specified lookup list [" & targetLookupListTitle & "] in the target site. "
                    End If

                End If
                ' Same mapping fallback as the site-level method. On success it clears the direct
                ' path's message and rewrites ShowField and List.
                If (Not status AndAlso Me.m_isMappingAvailable) Then
                    Dim sourceLookupList As IEnumerable(Of SPList) = Me.m_targetWeb.Lists.Cast(Of Object).Select(Function(targetlookupList) CType(targetlookupList, SPList)).Where(Function(targetlookupList As SPList) String.Equals(targetlookupList.Title, Me.m_targetLookupList, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(targetlookupList As SPList) targetlookupList)
                    If (sourceLookupList.Count > 0) Then
                        Dim splist As SPList = sourceLookupList.First()

                        Dim sourceLookupcolumn As IEnumerable(Of SPField) = splist.Fields.Cast(Of Object).Select(Function(targetLookupColumn) CType(targetLookupColumn, SPField)).Where(Function(targetLookupColumn As SPField) String.Equals(targetLookupColumn.DisplayName, Me.m_targetShowField, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(targetLookupColumn As SPField) targetLookupColumn)
                        If (sourceLookupcolumn.Count > 0) Then
                            Dim slook As SPField = sourceLookupcolumn.First()
                            fieldSchemaAttributes.@ShowField = slook.DisplayName
                            fieldSchemaAttributes.@List = splist.Name
                            errorMessage = ""
                            status = True
                        Else
                            errorMessage = "Lookup list [" & Me.m_targetLookupList & "] found in the target site. Unable to find the show field [" & Me.m_targetShowField & "] in the target list."
                        End If
                    Else
                        errorMessage = "Unable to find the specified lookup list [" & Me.m_targetLookupList & "] in the target site. "
                    End If
                End If
            ' Same term set resolution as the site-level method, except for how the web holding
            ' TaxonomyHiddenList is chosen: the target web when it has no parent, otherwise
            ' GetRootWeb, with no CSOM path.
            Case "TaxonomyFieldType", "TaxonomyFieldTypeMulti"
                Dim sourceTermsetName As String
                Dim sspid As String = sourceField.TaxonomySspID
                Dim termSet As String = sourceField.TermSetID
                Dim taxonomyGroup As String = String.Empty
                Dim termSetValue As String = String.Empty
                Dim listID As String = String.Empty
                Dim targetRootWeb As SPWeb = Nothing
                Dim webID As Guid
                Dim fieldNamespace As XNamespace = fieldSchemaAttributes.GetDefaultNamespace()
                Dim mappingStatus As Boolean = False
                Me.m_taxonomyNamespace = fieldNamespace
                If Me.m_targetWeb IsNot Nothing AndAlso Me.m_targetWeb.ParentWeb Is Nothing Then
                    targetRootWeb = Me.m_targetWeb
                Else
                    targetRootWeb = Me.m_targetWeb.GetRootWeb(Me.m_targetWeb)
                End If
                If Not targetRootWeb Is Nothing Then
                    Dim taxonomyHiddenList As SPList = targetRootWeb.Lists("TaxonomyHiddenList")
                    listID = taxonomyHiddenList.ID.ToString()
                    webID = targetRootWeb.ID
                End If
                sourceTermsetName = sourceField.GetTermSetName(termSet)
                Dim taxmapDetail As IEnumerable(Of TaxonomyDetails) = Me.m_taxonomyDetails.Where(Function(taxDetails As TaxonomyDetails) String.Equals(taxDetails.TermSetName, sourceTermsetName, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(taxDetails As TaxonomyDetails)
                                                                                                                                                                                                                                                  Return taxDetails
                                                                                                                                                                                                                                              End Function)
                If (taxmapDetail.Count() > 0) Then
                    Dim matchedTaxDetails As TaxonomyDetails = taxmapDetail.First()
                    termSetValue = matchedTaxDetails.TermSetGUID
                    taxonomyGroup = matchedTaxDetails.TermStoreGUID
                    status = True
                Else
                    If (Me.m_isMappingAvailable) Then
                        Dim mappedTaxDetail As IEnumerable(Of TaxonomyDetails) = Me.m_taxonomyDetails.Where(Function(taxmappingDetails As TaxonomyDetails)
                                                                                                                Return String.Equals(taxmappingDetails.TermSetName, Me.m_targetTermset, StringComparison.InvariantCultureIgnoreCase)
                                                                                                            End Function).[Select](Function(taxmappingDetails As TaxonomyDetails) taxmappingDetails)
                        If (mappedTaxDetail.Count > 0) Then
                            Dim mappedTaxonomy As TaxonomyDetails = mappedTaxDetail.First()
                            termSetValue = mappedTaxonomy.TermSetGUID
                            taxonomyGroup = mappedTaxonomy.TermStoreGUID
                            mappingStatus = True
                            status = True
                        Else
                            errorMessage = "Unable to find the matching term set [" & Me.m_targetTermset & "] in the target SharePoint server."
                            status = False
                        End If
                    Else
                        If (String.IsNullOrEmpty(sourceTermsetName)) Then
                            errorMessage = "Unable to find the term set in the source SharePoint server."
                            status = False
                        Else
                            errorMessage = "Unable to find the term set [" & sourceTermsetName & "]  in the target SharePoint server."
                            status = False
                        End If
                    End If

                End If
                fieldSchemaAttributes.@List = listID
                Dim taxonomyCustomizationSchema As XElement = fieldSchemaAttributes.Element(fieldNamespace + "Customization")
                If (status) Then
                    ' At list level, SourceID takes the target list's Name instead of a web ID.
                    fieldSchemaAttributes.@SourceID = Me.m_targetList.Name
                    fieldSchemaAttributes.@WebId = webID.ToString()
                    If Not (taxonomyCustomizationSchema Is Nothing) Then
                        taxonomyCustomizationSchema = taxonomyCustomizationSchema.Element(fieldNamespace + "ArrayOfProperty")
                        If Not (taxonomyCustomizationSchema Is Nothing) Then
                            Dim propertyNamespace As XNamespace
                            Dim nsField As XNamespace = taxonomyCustomizationSchema.GetDefaultNamespace()
                            Dim fieldElement As XElement = taxonomyCustomizationSchema.Element(nsField + "Property")
                            propertyNamespace = fieldElement.GetDefaultNamespace()
                            Dim fieldNameElement As XElement = fieldElement.Element(propertyNamespace + "Name")
                            Dim fieldValue As String = fieldNameElement.Value
                            Dim termStoreSchema As IEnumerable(Of XElement) = taxonomyCustomizationSchema.Elements().Where(Function(schema As XElement) schema.Element(propertyNamespace + "Name").Value = "SspId").[Select](Function(schema As XElement)
                                                                                                                                                                                                                               Return schema
                                                                                                                                                                                                                           End Function)
                            If (termStoreSchema.Count() > 0) Then
                                termStoreSchema.First().Element(propertyNamespace + "Value").Value = taxonomyGroup
                            End If
                            Dim termSetSchema As IEnumerable(Of XElement) = taxonomyCustomizationSchema.Elements().Where(Function(schema As XElement) schema.Element(propertyNamespace + "Name").Value = "TermSetId").[Select](Function(schema As XElement)
                                                                                                                                                                                                                                Return schema
                                                                                                                                                                                                                            End Function)
                            If (termSetSchema.Count() > 0) Then
                                termSetSchema.First().Element(propertyNamespace + "Value").Value = termSetValue
                                status = True
                            End If
                        End If
                    End If
                End If


            ' A scope of "0" is accepted, and the User Information List of the target root web is
            ' checked for a field whose InternalName is ShowField. When that field is absent,
            ' ShowField is rewritten to "Name" instead of rejecting the column. Only a missing
            ' User Information List rejects it.
            Case "User", "UserMulti"


                Dim targetUserGroupName As String
                Dim sourceShowField As String
                Dim sourceUserScope As String
                Dim userSchemaAttributes As XElement = Me.GenerateSOMSchemaAttributes(sourceField.FieldNode)
                targetUserGroupName = String.Empty
                Dim targetGroupID As String = String.Empty
                sourceShowField = userSchemaAttributes.@ShowField
                sourceUserScope = userSchemaAttributes.@UserSelectionScope
                Dim sourceWeb As SPWeb = Nothing
                Me.m_sourceWeb.InitializeCSOMContext()
                Me.m_targetWeb.InitializeCSOMContext()
                If Not String.IsNullOrEmpty(sourceUserScope) Then
                    'Default to All
                    If String.Equals(sourceUserScope, "0", StringComparison.InvariantCultureIgnoreCase) Then
                        status = True
                        If Me.m_targetWeb.ParentWeb Is Nothing Then
                            sourceWeb = Me.m_targetWeb
                        Else
                            sourceWeb = Me.m_targetWeb.GetRootWeb(Me.m_targetWeb)
                        End If
                        If Not sourceWeb.Lists.Item("User Information List") Is Nothing Then

                            Dim userFieldCollection As IEnumerable(Of SPField) = sourceWeb.Lists.Item("User Information List").Fields.Cast(Of Object).Select(Function(field) CType(field, SPField)).Where(Function(field As SPField) String.Equals(field.InternalName, sourceShowField)).[Select](Function(field As SPField) field)

                            If userFieldCollection.Count > 0 Then
                                status = True
                            Else
                                fieldSchemaAttributes.@ShowField = "Name"
                                status = True
                            End If
                        Else
                            errorMessage = "Unable to access User Information List for this site collection."
                            status = False
                        End If

                    Else
                        ' A non-zero scope follows the site-level group mapping. The source group
                        ' is found by ID, the target group by exact name, its ID goes into
                        ' UserSelectionScope, and ShowField must exist in the User Information
                        ' List.
                        Dim groupSource As IEnumerable(Of String) = Me.m_sourceWeb.AllUserGroups.Cast(Of Object).Select(Function(userGroup) CType(userGroup, SPUserGroup)).Where(Function(userGroup As SPUserGroup) String.Equals(userGroup.ID, sourceUserScope)).[Select](Function(userGroup As SPUserGroup) userGroup.Name)
                        If (groupSource.Count > 0) Then

                            targetUserGroupName = groupSource.First()
                            Dim targetGroupSource As IEnumerable(Of String) = Me.m_targetWeb.AllUserGroups.Cast(Of Object).Select(Function(userGroup) CType(userGroup, SPUserGroup)).Where(Function(userGroup As SPUserGroup) String.Equals(userGroup.Name, targetUserGroupName)).[Select](Function(userGroup As SPUserGroup) userGroup.ID)
                            If (targetGroupSource.Count > 0) Then
                                targetGroupID = targetGroupSource.First()
                                fieldSchemaAttributes.@UserSelectionScope = targetGroupID
                                If (Me.m_targetWeb.ParentWeb Is Nothing) Then
                                    sourceWeb = Me.m_targetWeb
                                Else
                                    sourceWeb = Me.m_targetWeb.GetRootWeb(Me.m_targetWeb)
                                End If
                                Dim userFieldCollection As IEnumerable(Of SPField) = sourceWeb.Lists.Item("User Information List").Fields.Cast(Of Object).Select(Function(field) CType(field, SPField)).Where(Function(field As SPField) String.Equals(field.InternalName, sourceShowField)).[Select](Function(field As SPField) field)
                                If (userFieldCollection.Count > 0) Then
                                    status = True
                                Else
                                    status = False
                                    errorMessage = "No matching ShowField exists in the target users list."
                                End If
                            Else
                                errorMessage = "No matching group exists in the target web with name [" & targetUserGroupName & "] ."
                                status = False
                            End If
                        Else
                            errorMessage = "No matching group exists in the target web."
                        End If
                    End If
                Else
                    ' With no scope, the column is accepted when the source web is of version
                    ' family 2003 and the attribute is absent. Otherwise it is accepted only when
                    ' SourceID starts with "http". Any other case leaves the column rejected
                    ' without a message.
                    If Me.m_sourceWeb.Version.Family = SPVersionFamily.SharePoint2003 AndAlso sourceUserScope Is Nothing Then
                        status = True
                    Else
                        If Not userSchemaAttributes.@SourceID Is Nothing Then
                            If userSchemaAttributes.@SourceID.StartsWith("http") Then
                                status = True
                            End If
                        End If
                    End If
                End If



            ' Besides recording the namespace, SourceID is set to the source field's ID as a
            ' string.
            Case "TargetTo"
                Me.m_targetToNamespace = fieldSchemaAttributes.GetDefaultNamespace()
                fieldSchemaAttributes.@SourceID = sourceField.ID.ToString()
                status = True
            ' Same BDC secondary-column rule as at site level, using entries already in the
            ' collector.
            Case Else
                Dim BdcField As String = fieldSchemaAttributes.@BdcField
                If (BdcField = String.Empty) Then
                    status = True
                ElseIf (Me.m_externalDetails IsNot Nothing) Then

                    Dim externalContentTypeName As String
                    Dim secondaryFieldName As String
                    Dim displayName As String = fieldSchemaAttributes.@DisplayName
                    If (displayName.Contains(":")) Then
                        Dim splitDispName() As String = displayName.Split(":"c)
                        externalContentTypeName = splitDispName(0)
                        secondaryFieldName = splitDispName(1)
                        Dim matchingSchemas As IEnumerable(Of XElement) = Me.FieldCollectionSchema.Elements.Where(Function(fieldschema As XElement) fieldschema.Element("Field") IsNot Nothing AndAlso String.Equals(fieldschema.Element("Field").@DisplayName, externalContentTypeName, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(fieldschema As XElement)
                                                                                                                                                                                                                                                                                  Return fieldschema
                                                                                                                                                                                                                                                                              End Function)
                        If (matchingSchemas.Count > 0) Then
                            Dim targetEntityName As String
                            targetEntityName = matchingSchemas.First().Element("Field").@EntityName
                            Dim externalDetail As IEnumerable(Of ExternalDetails) = Me.m_externalDetails.Where(Function(externalDetail2 As ExternalDetails) String.Equals(externalDetail2.EntityName, targetEntityName, StringComparison.InvariantCultureIgnoreCase) AndAlso externalDetail2.SecondaryFields.Contains(secondaryFieldName)).[Select](Function(externalDetail2 As ExternalDetails)
                                                                                                                                                                                                                                                                                                                                     Return externalDetail2
                                                                                                                                                                                                                                                                                                                                 End Function)
                            If (externalDetail.Count > 0) Then
                                status = True
                            End If
                        End If
                    Else
                        status = True
                    End If
                End If
        End Select

        ' The entry is appended, and True returned, only when CreateFieldSchema builds it.
        If Object.Equals(status, True) Then

            columnSchema = Me.CreateFieldSchema(fieldSchemaAttributes)
            If columnSchema IsNot Nothing Then
                Me.m_fieldCollectionSchema.Add(columnSchema)
                success = True
            End If
            Return success
        Else
            Return success
        End If

    End Function
    ''' <summary>
    ''' Wraps a Field element in a FieldInformation entry with the children Name, Field,
    ''' DefaultView, ContentType, Action, Command and FieldType, in that order, which is the shape
    ''' GenerateSOMSchemaSite reads back. Any exception is logged and Nothing is returned, which
    ''' makes AddSiteFieldSchema return False.
    ''' </summary>
    Private Function CreateSiteFieldSchema(ByVal fieldSchema As XElement) As XElement
        Dim result As XElement = Nothing
        Dim columnSchema As XElement = Nothing
        Dim siteColumnCollschema As XElement
        Dim commandType As XElement
        Dim defaultView As XElement
        Dim idField As XElement = Nothing
        Dim actionType As XElement
        Dim defaultViewSchema As XElement
        Dim contentTypeSchema As XElement
        Dim actionSchema As XElement
        Dim contentTypeValue As String
        Dim fieldTypeSchema As XElement
        Dim fieldDisplayNameSchema As XElement
        siteColumnCollschema = Nothing
        commandType = Nothing
        defaultViewSchema = Nothing
        fieldDisplayNameSchema = Nothing
        defaultView = Nothing
        actionType = Nothing
        contentTypeSchema = Nothing
        actionSchema = Nothing
        fieldTypeSchema = Nothing
        contentTypeValue = "False"
        Try
            siteColumnCollschema = New XElement("FieldInformation", "")
            idField = New XElement("Name", "")
            defaultView = New XElement("DefaultView", "")
            contentTypeSchema = New XElement("ContentType", "")
            actionType = New XElement("Action", "")
            commandType = New XElement("Command", "")
            fieldTypeSchema = New XElement("FieldType", "")
            columnSchema = fieldSchema
            ' Name and FieldType copy the Field's Name and Type attributes. If either attribute is
            ' missing, the Value setter receives Nothing and throws, and the catch returns
            ' Nothing.
            idField.Value = columnSchema.@Name
            fieldTypeSchema.Value = columnSchema.@Type
            actionType.Value = Me.m_fieldAction.ToString()
            Dim contentTypes As SPContentTypeCollection = Me.m_sourceWeb.ContentTypes
            ' ContentType is "True" when the field's ID appears, by ordinal comparison, among the
            ' AssociatedColumns of the source web's first content type. A field without an ID, or
            ' a web without content types, gives "False".
            If (contentTypes.Count > 0) Then
                Dim firstContentType As SPContentType = Me.m_sourceWeb.ContentTypes(0)
                If (Not firstContentType Is Nothing) Then
                    Dim conassoNames As IEnumerable(Of String) = firstContentType.AssociatedColumns.Where(Function(fieldValue As String) columnSchema.@ID IsNot Nothing AndAlso String.Equals(fieldValue, columnSchema.@ID)).[Select](Function(fieldValue As String)
                                                                                                                                                                                                                                      Return fieldValue
                                                                                                                                                                                                                                  End Function)
                    If (conassoNames.Count() > 0) Then contentTypeValue = "True"
                End If
            End If
            contentTypeSchema.Value = contentTypeValue
            ' Site-level entries are always marked as not in the default view.
            defaultView.Value = "False"
            commandType.Value = Me.m_command.ToString()
            siteColumnCollschema.Add(idField)
            siteColumnCollschema.Add(columnSchema)
            siteColumnCollschema.Add(defaultView)
            siteColumnCollschema.Add(contentTypeSchema)
            siteColumnCollschema.Add(actionType)
            siteColumnCollschema.Add(commandType)
            siteColumnCollschema.Add(fieldTypeSchema)
            result = siteColumnCollschema
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCreator", "CreateSiteFieldSchema", "Field Schema is incorrect format")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' List-level version of CreateSiteFieldSchema that builds the same seven-child entry. Here
    ''' ContentType is tested against the source list's first content type, and DefaultView reflects
    ''' the source list's default view.
    ''' </summary>
    Private Function CreateFieldSchema(ByVal fieldSchema As XElement) As XElement
        Dim result As XElement = Nothing
        Dim columnSchema As XElement = Nothing
        Dim fieldSchemaCollection As XElement
        Dim commandType As XElement
        Dim defaultView As XElement
        Dim idField As XElement = Nothing
        Dim actionType As XElement
        Dim defaultViewSchema As XElement
        Dim contentTypeSchema As XElement
        Dim actionSchema As XElement
        Dim contentTypeValue As String
        Dim fieldTypeSchema As XElement
        Dim fieldDisplayNameSchema As XElement
        fieldSchemaCollection = Nothing
        commandType = Nothing
        defaultViewSchema = Nothing
        fieldDisplayNameSchema = Nothing
        defaultView = Nothing
        actionType = Nothing
        contentTypeSchema = Nothing
        actionSchema = Nothing
        fieldTypeSchema = Nothing
        contentTypeValue = "False"
        Try
            fieldSchemaCollection = New XElement("FieldInformation", "")
            idField = New XElement("Name", "")
            defaultView = New XElement("DefaultView", "")
            contentTypeSchema = New XElement("ContentType", "")
            actionType = New XElement("Action", "")
            commandType = New XElement("Command", "")
            fieldTypeSchema = New XElement("FieldType", "")
            columnSchema = fieldSchema
            idField.Value = columnSchema.@Name
            fieldTypeSchema.Value = columnSchema.@Type
            actionType.Value = Me.m_fieldAction.ToString()
            Dim contentTypes As SPContentTypeCollection = Me.m_sourceList.ContentTypes
            If (contentTypes.Count > 0) Then
                Dim firstContentType As SPContentType = Me.m_sourceList.ContentTypes(0)
                If (Not firstContentType Is Nothing) Then
                    Dim conassoNames As IEnumerable(Of String) = firstContentType.AssociatedColumns.Where(Function(fieldValue As String) columnSchema.@ID IsNot Nothing AndAlso String.Equals(fieldValue, columnSchema.@ID)).[Select](Function(fieldValue As String)
                                                                                                                                                                                                                                      Return fieldValue
                                                                                                                                                                                                                                  End Function)
                    If (conassoNames.Count() > 0) Then contentTypeValue = "True"
                End If
            End If
            contentTypeSchema.Value = contentTypeValue
            ' DefaultView is "True" when the source list's default view includes a field whose
            ' InternalName equals the Field's Name (exact, case-sensitive).
            Dim viewField As IEnumerable(Of SPField) = Me.m_sourceList.Views.DefaultView.ViewFields.Cast(Of Object).Select(Function(fieldValue) CType(fieldValue, SPField)).Where(Function(fieldValue As SPField) String.Equals(fieldValue.InternalName, columnSchema.@Name)).[Select](Function(fieldValue As SPField) fieldValue)
            If (viewField.Count > 0) Then
                defaultView.Value = "True"
            Else
                defaultView.Value = "False"
            End If

            commandType.Value = Me.m_command.ToString()

            ' ID is removed only after the content type query above has been counted, because that
            ' lazy query reads the ID attribute when it runs. The stored Field therefore carries
            ' no ID attribute.
            If (Not columnSchema.Attributes("ID") Is Nothing) Then columnSchema.Attributes("ID").Remove()

            fieldSchemaCollection.Add(idField)
            fieldSchemaCollection.Add(columnSchema)
            fieldSchemaCollection.Add(defaultView)
            fieldSchemaCollection.Add(contentTypeSchema)
            fieldSchemaCollection.Add(actionType)
            fieldSchemaCollection.Add(commandType)
            fieldSchemaCollection.Add(fieldTypeSchema)
            result = fieldSchemaCollection
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFieldCreator", "CreateFieldSchema", "Field Schema is incorrect format")
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Converts an XElement to an XmlElement by reading it through an XmlReader into a new
    ''' XmlDocument. MoveToContent places the reader on the root element, so ReadNode returns that
    ''' element with all its descendants.
    ''' </summary>
    Private Function GenerateSOMSchemaAttributes(ByVal fieldSchema As XElement) As XmlElement
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim pNode As XmlElement = Nothing
        Dim reader As XmlReader = fieldSchema.CreateReader()
        reader.MoveToContent()
        pNode = CType(xmlDoc.ReadNode(reader), XmlElement)
        Return pNode
    End Function
    ''' <summary>
    ''' Converts an XmlElement to an XElement. Taxonomy and TargetTo fields keep every namespace
    ''' declaration. Every other type first has each xmlns, xmlns:prefix and xsi:prefix attribute
    ''' removed from its text, so the result sits in no namespace and plain names such as "Field" or
    ''' "FieldRefs" find it. For example, &lt;Field xmlns="x" Type="Text" Name="Title"/&gt; parses
    ''' as &lt;Field Type="Text" Name="Title"/&gt;.
    ''' </summary>
    Private Function GenerateSOMSchemaAttributes(ByVal fieldSchema As XmlElement) As XElement
        Dim namespacePattern As String
        Dim fieldInnerSchema As String = Nothing
        namespacePattern = ("xmlns(:\w+)?=""([^""]+)""|xsi(:\w+)?=""([^""]+)""")
        If (fieldSchema.Attributes("Type").Value = "TaxonomyFieldType" OrElse fieldSchema.Attributes("Type").Value = "TaxonomyFieldTypeMulti" OrElse fieldSchema.Attributes("Type").Value = "TargetTo") Then
            Return XElement.Parse(fieldSchema.OuterXml)
        Else
            fieldInnerSchema = Regex.Replace(fieldSchema.OuterXml, namespacePattern, "")
            Return XElement.Parse(fieldInnerSchema)
        End If
    End Function
    ''' <summary>
    ''' Sort key for the Generate methods: exactly "Calculated" (case-sensitive) gives 1, and any
    ''' other value, including Nothing, gives 0.
    ''' </summary>
    Private Function GetNumFromKey(ByVal key As String) As Integer
        If (String.Equals(key, "Calculated")) Then
            Return 1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns True when the target list has a field whose InternalName equals fieldName exactly
    ''' (ordinal, case-sensitive). Display names are not checked here, unlike in IsSiteFieldExists,
    ''' and an empty field collection gives False.
    ''' </summary>
    Public Function IsExistFieldName(ByVal fieldName As String) As Boolean
        Dim is_exist As Boolean = False
        Dim fields As IEnumerable(Of SPField)
        If (Me.m_targetList.Fields.Count > 0) Then
            fields = Me.m_targetList.Fields.Cast(Of Object).Select(Function(field) CType(field, SPField)).Where(Function(field As SPField) String.Equals(fieldName, field.InternalName)).Select(Function(field As SPField) field)
            If (fields.Count > 0) Then
                is_exist = True
            End If
        End If
        Return is_exist
    End Function
    ''' <summary>
    ''' Tests for an existing site column in the target web; GenerateSOMSchemaSite calls it to skip
    ''' entries whose Field Name is already present.
    ''' </summary>
    Public Function IsSiteFieldExists(ByVal fieldName As String) As Boolean
        Dim is_exist As Boolean = False
        Dim fields As IEnumerable(Of SPField)
        If (Me.m_targetWeb.Fields.Count > 0) Then
            ' Existence is tested against InternalName and DisplayName with a case-sensitive
            ' ordinal comparison. An empty field collection gives False.
            fields = Me.m_targetWeb.Fields.Cast(Of Object).Select(Function(field) CType(field, SPField)).Where(Function(field As SPField) String.Equals(fieldName, field.InternalName) OrElse String.Equals(fieldName, field.DisplayName)).Select(Function(field As SPField) field)
            If (fields.Count > 0) Then
                is_exist = True
            End If
        End If
        Return is_exist
    End Function
    Private Sub AddSPUserGroup(ByVal groupDeatils As XElement)
    End Sub
End Class
End Namespace
