' Holds the versions of one list item and builds the field values for each version. Version
' objects arrive one at a time through OnCollect, and the IVersionCollectRequest properties supply
' the request details by reading the parent item, its list and its web. AssociateFields fetches
' each field's value history in parallel and stores the values in versioncollection, stamped with
' each version's modified date. AssociateMetadataforVersion must run after that. Through
' GetFieldValueEx, it matches those values to each collected version by Created date and writes
' the merged table back to the version's Properties.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Globalization
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text

Namespace Pelvera.SharePoint.Remoting
''' <summary>
''' Collection of SPListItemVersion Objects
''' </summary>
''' <remarks></remarks>

Public Class SPListItemVersionCollection
    Inherits CollectionBase
    Implements IDisposable, IVersionCollectRequest


#Region " Variables "
    ''' <summary>
    ''' Flat list of per-field, per-version values that AssociateFields creates and LoadFieldVersion
    ''' fills. GetFieldValueEx later searches it by date. Until AssociateFields has run it is
    ''' Nothing, so GetFieldValueEx fails, logs the error and returns an empty table.
    ''' </summary>
    Private versioncollection As List(Of MetadataVersions)
    ''' <summary>
    ''' Every URL, ID, locale and web used by this class is read from this item on each access; none
    ''' of them are cached.
    ''' </summary>
    Private parentItem As SPListItem
    Private disposed As Boolean = False
    Private IsRequestSubscribed As Boolean = True
    ''' <summary>
    ''' Lock object that keeps the parallel field workers from appending to versioncollection at the
    ''' same time, because List(Of T) cannot take concurrent writes.
    ''' </summary>
    Private syncObj As New Object
#End Region

#Region " Constructor "
    ''' <summary>
    ''' The collection starts empty and gets its entries only through later OnCollect calls.
    ''' </summary>
    Friend Sub New(ByVal parentListItem As SPListItem)
        parentItem = parentListItem
    End Sub
#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Returns SPListItemVersion object stored in specific zero-based location in the collection.
    ''' </summary>
    ''' <param name="index">Zero based location</param>
    ''' <value></value>
    ''' <returns>SPListItemVersion</returns>
    ''' <remarks></remarks>

    Default Public ReadOnly Property Item(ByVal index As Integer) As SPListItemVersion
        Get
            ' Indexes straight into the underlying ArrayList, so an index outside 0 to Count-1
            ' throws ArgumentOutOfRangeException.
            Return CType(InnerList(index), SPListItemVersion)
        End Get
    End Property
    ''' <summary>
    ''' Returns the GUID that represents the list that contains the file whose version history you want to retrieve.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public ReadOnly Property ListGuid() As Guid Implements IVersionCollectRequest.ListGuid
        Get
            Return parentItem.ContainingList.ID
        End Get
    End Property
    ''' <summary>
    ''' Returns the ServerRelativeUrl that represents the list that contains the file whose version history you want to retrieve.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ServerRelativeUrl() As String Implements IVersionCollectRequest.ServerRelativeUrl
        Get
            Return parentItem.ContainingList.ServerRelativeUrl
        End Get
    End Property
    ''' <summary>
    ''' Returns the site-relative URL of the document library file whose version history you want to retrieve.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' http://Server/sites/site_name/document/filename.aspx
    ''' </remarks>
    Public ReadOnly Property RelativeUrl() As String Implements IVersionCollectRequest.RelativeUrl
        Get
            Return parentItem.Url
        End Get
    End Property

    ''' <summary>
    ''' Returns the ParentItem’s ID Property 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ItemID() As Integer Implements IVersionCollectRequest.ItemID
        Get
            Return parentItem.ID
        End Get
    End Property

    ''' <summary>
    ''' Returns the containing web’s URL. i.e., http://Server/sites/site_name
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Url() As String Implements IVersionCollectRequest.Url
        Get
            Return parentItem.ParentWeb.Url
        End Get
    End Property
    ''' <summary>
    ''' Returns the absolute URL of the folder that contains the document library
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FolderUrl() As String Implements IVersionCollectRequest.FolderUrl
        Get
            Return parentItem.ContainingList.AbsoluteUrl
        End Get
    End Property
    ''' <summary>
    ''' Returns the ParentItem’s ContainedList Template 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ListTemplate() As Integer Implements IVersionCollectRequest.ListTemplate
        Get
            Return parentItem.ContainingList.ServerTemplate
        End Get
    End Property
    ''' <summary>
    ''' Returns the absolute URL of the document library file whose version history you want to retrieve.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>
    ''' http://Server/sites/site_name/document/filename.aspx
    ''' </remarks>
    Public ReadOnly Property FileUrl() As String Implements IVersionCollectRequest.FileUrl
        Get
            Return parentItem.AbsoluteUrl
        End Get
    End Property
#End Region

#Region " ISPRequestManager Members "

    ''' <summary>
    ''' The cast runs before the Try, so a result that is not a VersionRequestResult throws
    ''' InvalidCastException to the caller instead of being logged.
    ''' </summary>
    Public Sub OnCollect(ByVal result As RequestResult) Implements IVersionCollectRequest.OnCollect
        Dim sprequest As VersionRequestResult = CType(result, VersionRequestResult)
        Try
            ' Only nodes that have a version attribute not starting with "@" become entries. For
            ' example "2.0" is added, while "@2.0" or a node without the attribute is dropped
            ' silently.
            If (sprequest.VersionNode.HasAttribute("version")) AndAlso Not (sprequest.VersionNode.Attributes("version").Value.StartsWith("@")) Then
                Me.InnerList.Add(New SPListItemVersion(sprequest.VersionNode, sprequest.Properties, parentItem))
            End If
        Catch ex As Exception
            ' If building the version fails, the error is logged and that node is left out, but
            ' the collection stays usable for later callbacks.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "OnCollect", ex.Message)
        End Try
    End Sub

#End Region

#Region " Friend Methods "
    ''' <summary>
    ''' Build Listitem Version(Metadata) for ListItemVersion
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub AssociateFields()
        Dim webUrl As String = String.Empty
        Dim objWeb As SPWeb = Nothing
        Dim listGuid As Guid = Nothing
        Dim listitemID As String = String.Empty
        Dim itemTargetList As SPList = Nothing
        objWeb = parentItem.ParentWeb
        webUrl = objWeb.Url
        ' The item ID goes through text here and is turned back into a number by CInt at the
        ' request. A non-numeric value fails inside each field's own Try and is logged once per
        ' field.
        listitemID = parentItem.IncrValue("ID").ToString()
        itemTargetList = parentItem.ContainingList
        listGuid = itemTargetList.ID
        ' Each call starts a new list, so the values from any earlier run are thrown away.
        versioncollection = New List(Of MetadataVersions)

        Try

            Dim fielditems = From c In itemTargetList.Fields Select c
            Dim options As ParallelOptions = New ParallelOptions()
            ' Allows two concurrent field requests per logical processor. For example, 8
            ' processors allow up to 16 SOAP calls at once.
            options.MaxDegreeOfParallelism = System.Environment.ProcessorCount * 2
            ' ForEach returns only after every field has been handled. Each field's request and
            ' load have their own Try blocks, so one failing field does not stop the others.
            Parallel.ForEach(Of Object)(fielditems, options, Sub(ofield As Object)

                                                                 Dim field As SPField = CType(ofield, SPField)
                                                                 Dim _requestCulture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.InvariantCulture
                                                                 Dim requestManager As SoapRequestManager = Nothing
                                                                 Dim result As System.Xml.XmlElement = Nothing
                                                                 Dim soapFieldName As String = String.Empty
                                                                 requestManager = parentItem.ParentWeb.RequestManager.Soap
                                                                 _requestCulture = New CultureInfo(itemTargetList.Locale, False)

                                                                 result = Nothing
                                                                 soapFieldName = RpcText.GetRpcInternalName(field.InternalName)

                                                                 result = Nothing
                                                                 soapFieldName = RpcText.GetRpcInternalName(field.InternalName)

                                                                 Try
                                                                     'We skip the Modified and Version fields because it would have already been retrieved 
                                                                     'with the _vti_history ListItemVersion Query
                                                                     If Not (field.InternalName = "Modified") AndAlso Not (field.InternalName = "Version") Then
                                                                         ' One request per field, identified by web URL, list
                                                                         ' GUID, item ID and the field's internal name.
                                                                         ' LoadFieldVersion treats each child of the returned
                                                                         ' element as one version.
                                                                         result = requestManager.GetListItemVersionsXmlResult(webUrl, listGuid, CInt(listitemID), field.InternalName)
                                                                     End If
                                                                 Catch ex As RemotingException
                                                                     ' The message is taken from the inner exception.
                                                                     ' Result stays Nothing, so this field adds nothing
                                                                     ' to versioncollection.
                                                                     ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateFields - GetListItemVersionsXmlResult (Remoting)", ex.InnerException.Message)
                                                                 Catch ex1 As Exception
                                                                     ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateFields - GetListItemVersionsXmlResult", ex1.Message)
                                                                 End Try

                                                                 ' Modified, Version and failed fields all leave
                                                                 ' result as Nothing and are skipped here.
                                                                 If (Not result Is Nothing) Then
                                                                     Try
                                                                         ' The whole LoadFieldVersion call runs under the
                                                                         ' lock, so each field's nodes go into
                                                                         ' versioncollection as one unbroken run.
                                                                         SyncLock Me.syncObj
                                                                             Call LoadFieldVersion(field.InternalName, result, field)
                                                                         End SyncLock
                                                                     Catch ex As System.Exception
                                                                         ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateFields", ex.Message, field.InternalName, soapFieldName)
                                                                     End Try
                                                                 End If
                                                             End Sub)
        Catch ex As RemotingException
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateFields (Remoting)", ex.InnerException.Message)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateFields", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Load result message into SP Collection metadata
    ''' </summary>
    ''' <param name="strNodeName"></param>
    ''' <param name="objNode"></param>
    ''' <param name="field"></param>
    ''' <remarks></remarks>
    Private Sub LoadFieldVersion(ByVal strNodeName As String, ByVal objNode As System.Xml.XmlElement, ByVal field As SPField)

        Dim strFieldValue As String
        Dim dtImportTime As DateTime
        Dim IVCount As Integer
        If Not (objNode Is Nothing) AndAlso Not (versioncollection Is Nothing) Then
            dtImportTime = DateTime.Now()
            strFieldValue = String.Empty
            ' The counter starts at the number of child nodes and goes down by one per node. With
            ' 3 nodes, the entries are labelled "3", "2" and "1" in document order.
            IVCount = objNode.ChildNodes.Count

            For Each IVNode As System.Xml.XmlElement In objNode.ChildNodes
                Dim fieldValue As String
                Try
                    ' This modified date is the key that GetFieldValueEx later compares with each
                    ' version's Created date. If the attribute is missing, the lookup throws and
                    ' the catch stamps the current UTC time instead.
                    dtImportTime = SPUtility.GetDateObject(IVNode.Attributes("Modified").Value)

                    ' A node that lacks this attribute (an empty value) gives an empty value.
                    strFieldValue = IVNode.GetAttribute(strNodeName)
                    fieldValue = strFieldValue
                    ' Turns the raw attribute text into display text according to the field type.
                    ' Note and any type not listed keep the raw value.
                    Select Case field.Type
                        Case "Note"
                        Case "DateTime"
                            ' The tagged prefix is stripped before parsing. The date is then
                            ' written with the list locale's general date and time pattern, for
                            ' example M/d/yyyy h:mm:ss tt for en-US.
                            fieldValue = SPUtility.TrimTaggedID(fieldValue)
                            Dim dateformatting As DateTime = SPUtility.GetDateObject(fieldValue)
                            Dim ci As CultureInfo = New CultureInfo(parentItem.ContainingList.Locale, False)
                            fieldValue = dateformatting.ToString(ci.DateTimeFormat)
                        Case "Computed", "File"
                            fieldValue = SPUtility.TrimTaggedID(fieldValue)
                        Case "Calculated"
                            fieldValue = SPUtility.TrimTaggedID(fieldValue)
                            ' A calculated field is reformatted as a date only when its result
                            ' type is DateTime. Any other result type keeps the trimmed text.
                            If (field.ResultType = "DateTime") Then
                                Dim formatdate As DateTime = SPUtility.GetDateObject(fieldValue)
                                Dim ci As CultureInfo = New CultureInfo(parentItem.ContainingList.Locale, False)
                                fieldValue = formatdate.ToString(ci.DateTimeFormat)
                            End If
                        ' User values are parsed out of the version result first and then resolved
                        ' against the parent web.
                        Case "User"
                            fieldValue = SPUtility.ParseUserValueFromListItemVersionResult(fieldValue)
                            fieldValue = SPUtility.GetSingleUser(fieldValue, Me.parentItem.ParentWeb)
                        Case "UserMulti"
                            fieldValue = SPUtility.GetMultiUser(fieldValue, Me.parentItem.ParentWeb)
                        Case "Lookup"
                            fieldValue = SPUtility.GetSingleValue(fieldValue)
                        Case "LookupMulti"
                            fieldValue = SPUtility.GetMultiValue(fieldValue)
                        Case "TaxonomyFieldType"

                            Dim termLabel As String = String.Empty
                            Dim formattedText As String = String.Empty
                            Dim termGuid As Guid = Guid.Empty

                            ' The taxonomy value becomes the term path only when a term GUID can
                            ' be found in the text. Otherwise the formatted text from
                            ' GetSingleValue is kept.
                            formattedText = SPUtility.GetSingleValue(fieldValue)
                            fieldValue = formattedText

                            termLabel = String.Empty
                            termGuid = Guid.Empty
                            If Not String.IsNullOrEmpty(formattedText) Then
                                termGuid = SPUtility.GetTaggedTermGuid(formattedText)
                            End If

                            ' An empty GUID leaves termLabel empty, which skips the path lookup
                            ' below.
                            If (termGuid = Guid.Empty) Then
                            Else
                                termLabel = termGuid.ToString()

                            End If

                            If Not String.IsNullOrEmpty(termLabel) Then
                                fieldValue = field.GetTermPathByGuid(termLabel, formattedText)
                            End If


                        Case "TaxonomyFieldTypeMulti"
                            fieldValue = SPUtility.GetMultiTaxonomyValue(CType(field, SPField), fieldValue)
                    End Select
                Catch ex As Exception
                    ' After a failure the Finally block still runs, so the node is recorded with
                    ' whatever fieldValue holds at that point.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "LoadFieldVersion -field", strNodeName, ex.Message)
                    dtImportTime = DateTime.UtcNow
                Finally
                    ' Every child node adds at least one entry, whether or not the conversion
                    ' above succeeded.
                    Dim _rpcFieldName As String = RpcText.GetRpcInternalName(strNodeName)
                    ' The numeric moderation code is turned into text here. Non-numeric text makes
                    ' CInt throw out of this method, which ends the loop for this field's
                    ' remaining nodes; AssociateFields logs that error.
                    If strNodeName = "_ModerationStatus" Then
                        'Reference:
                        '0 approved
                        '1 rejected
                        '2 pending
                        '3 draft
                        'scheduled    4
                        fieldValue = SPUtility.GetApprovalStatusText(CInt(fieldValue))
                    End If
                    ' The entry is stored under the field's RPC name, with the countdown label and
                    ' the date found for this node.
                    Me.versioncollection.Add(New MetadataVersions(_rpcFieldName, fieldValue, CStr(IVCount), dtImportTime))
                    If (strNodeName = "Title") Then
                        ' Title is also stored under vti_title with the same value and date.
                        Me.versioncollection.Add(New MetadataVersions("vti_title", fieldValue, CStr(IVCount), dtImportTime))
                    End If
                    IVCount = IVCount - 1
                End Try
            Next
        End If

    End Sub
    ''' <summary>
    ''' Build list of metadata for Listitem Version
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub AssociateMetadataforVersion()
        Try

            ' For each version, the values collected for its exact Created date go first. The
            ' version's own Properties then fill only the keys that are still missing, so
            ' collected values win on conflicts.
            For Each ListItemversion As SPListItemVersion In Me.InnerList
                Dim versiondate As DateTime = ListItemversion.Created
                Dim versionID As String = ListItemversion.ID.ToString()
                Dim collectedmetadata As Hashtable = GetFieldValueEx(versiondate, versionID)
                ' The null check is made on Properties after casting it to Hashtable, and the key
                ' loop below runs only when it is present.
                If (Not CType(ListItemversion.Properties, Hashtable) Is Nothing) Then
                    For Each field As String In ListItemversion.Properties.Keys
                        If Not (collectedmetadata.ContainsKey(field)) Then
                            collectedmetadata.Add(field, ListItemversion.Properties(field))
                        End If
                    Next
                End If
                'vti_history has some missing values of  SPListItemVersion
                'So map that properties with SPListItemVersion as per SharePoint 2003
                If Not collectedmetadata.ContainsKey("LinkFilename") AndAlso collectedmetadata("FileLeafRef") IsNot Nothing Then
                    ' This and the following mappings are made only when their source value
                    ' (FileLeafRef, Editor, Author, _UIVersionString) is present; otherwise the
                    ' key stays missing for this version.
                    collectedmetadata.Add("LinkFilename", collectedmetadata("FileLeafRef").ToString())
                End If
                ' The Hashtable indexer returns Nothing for a missing key, so these checks do not
                ' throw. Each alias is added only if its target key is absent and its source value
                ' exists.
                If Not collectedmetadata.ContainsKey("vti_modifiedby") AndAlso collectedmetadata("Editor") IsNot Nothing Then
                    collectedmetadata.Add("vti_modifiedby", collectedmetadata("Editor").ToString())
                End If
                If Not collectedmetadata.ContainsKey("vti_author") AndAlso collectedmetadata("Author") IsNot Nothing Then
                    collectedmetadata.Add("vti_author", collectedmetadata("Author").ToString())
                End If

                If Not collectedmetadata.ContainsKey("vti_sourcecontrolversion") AndAlso collectedmetadata("_UIVersionString") IsNot Nothing Then
                    collectedmetadata.Add("vti_sourcecontrolversion", collectedmetadata("_UIVersionString").ToString())
                End If
                ' When a content type ID is present and resolves in the list, its name is added
                ' under ContentType, unless that key already exists.
                If collectedmetadata.ContainsKey("ContentTypeId") Then
                    Dim value1 As SPContentType = parentItem.ContainingList.ContentTypes.GetContentTypeByID(collectedmetadata("ContentTypeId").ToString())
                    If Not value1 Is Nothing AndAlso Not collectedmetadata.ContainsKey("ContentType") Then
                        collectedmetadata.Add("ContentType", value1.Name)
                    End If
                End If
                ' The version's Properties is replaced by the merged table rather than updated in
                ' place.
                ListItemversion.Properties = collectedmetadata
            Next
        Catch ex As Exception
            ' One exception ends the loop, so the versions after the failing one keep their
            ' Properties unchanged.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateMetadataforVersion", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Map result message(metadata) for specific Listitem Version
    ''' </summary>
    ''' <param name="versiondate"></param>
    ''' <returns> Hashtable</returns>
    ''' <remarks></remarks>
    Friend Function GetFieldValueEx(ByVal versiondate As DateTime, ByVal versionID As String) As Hashtable
        Dim versiondata As Object
        Dim metadatault As New Hashtable()
        Try
            Dim versionsfields As String = String.Empty
            ' Matching uses exact DateTime equality. A version's Created value must equal the
            ' Modified time parsed in LoadFieldVersion down to the tick, or it gets no field
            ' values.
            versiondata = From c In versioncollection Where c.ModifiedDate = versiondate Select c

            If Not versiondata Is Nothing Then
                For Each metadata As MetadataVersions In versiondata
                    'Since File.XML is misisng the special columns
                    'only in version History, it has been added here.
                    If Not metadatault.ContainsKey(metadata.FieldName) Then
                        metadatault.Add(metadata.FieldName, metadata.FieldValue)
                    Else
                        metadatault(metadata.FieldName) = metadata.FieldValue
                    End If
                Next
            End If
        Catch ex As Exception
            ' Whatever was gathered before the failure is still returned. If versioncollection was
            ' Nothing, that is an empty table.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "GetFieldValueEx", ex.Message)
        End Try
        Return metadatault
    End Function

#End Region

#Region " IDisposable Members "
    ''' <summary>
    ''' Releases resources
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' A second call does nothing. When disposing is False, only the flag is set.
        If Not Me.disposed Then
            If disposing Then
                ' If this throws ObjectDisposedException, then the underlying
                ' object, is already disposed. Therefor, execution of Me.Dispose
                ' can be halted after this line without any issue.

                Dim obj As SPListItemVersion
                ' Each version is disposed before the list is emptied, so no disposed object can
                ' still be reached through the indexer.
                For Each obj In Me.InnerList
                    obj.Dispose()
                Next

                ' Clear and trim the collection, as a message that the collection
                ' is disposed and to clean up memory.
                Me.InnerList.Clear()
                ' Clear keeps the list's capacity, and TrimToSize then releases that memory.
                Me.InnerList.TrimToSize()
            End If
        End If
        Me.disposed = True
    End Sub


    ''' <summary>
    ''' Finalize Dispose
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The finalizer is suppressed after the explicit Dispose(True) call, since the managed
        ' cleanup has already been done.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

End Namespace
