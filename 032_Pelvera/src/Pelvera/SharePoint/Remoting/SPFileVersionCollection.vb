' Holds the version history of one SharePoint file and attaches each version's field values to it.
' A request manager drives it through the IVersionCollectRequest members: the URL, list and item
' properties describe what to fetch, and OnCollect adds one SPFileVersion for each returned
' version. AssociateFields then fetches each list field's version history in parallel. Through
' LoadFieldVersion it records every value as a MetadataVersions entry in a shared list guarded by
' a lock. AssociateMetadataforVersion must run after that: it pairs entries with versions by
' matching an entry's modified time to a version's creation time, then stores the merged table on
' each version.
Imports Pelvera.Windows.Application.Text
Imports System.Globalization
Imports Pelvera.Windows.Application.Logging
Imports System.Xml
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Versions sit in the CollectionBase inner list in the order OnCollect receives them, and
    ''' Dispose disposes each of them.
    ''' </summary>
    Public Class SPFileVersionCollection
        Inherits CollectionBase
        Implements RequestManagement.IVersionCollectRequest
        Implements IDisposable

#Region "Private Members"
        ''' <summary>
        ''' The file whose versions are held; every request property and both association passes
        ''' reach the list, web and item through it.
        ''' </summary>
        Private parentFile As SPFile
        ''' <summary>
        ''' Set by the first Dispose call, so any later call does nothing.
        ''' </summary>
        Private disposed As Boolean = False
        Private enableVersioningMetaDataMapping As Boolean = True
        ''' <summary>
        ''' A flat list of per-field, per-version values. Each AssociateFields call creates it anew,
        ''' LoadFieldVersion fills it and GetFieldValueEx reads it. It is Nothing until
        ''' AssociateFields first runs.
        ''' </summary>
        Private VersionMetadataList As List(Of MetadataVersions)
        ''' <summary>
        ''' Lock that serializes appends to VersionMetadataList from the parallel field loop, since
        ''' List(Of T) does not allow concurrent writes.
        ''' </summary>
        Private syncObject As Object = New Object()
#End Region

#Region "Constructors"


        ''' <summary>
        ''' Constructor for Initializing Versions of items
        ''' </summary>
        ''' <param name="parentFile">Parent file</param>
        ''' 
        Friend Sub New(ByVal parentFile As SPFile)
            Me.parentFile = parentFile
        End Sub
#End Region

#Region "Public Methods"
        ''' <summary>
        ''' To get Item Version
        ''' </summary>
        ''' <param name="index">index of List</param>
        ''' <value>SPFileVersion</value>
        Default Public ReadOnly Property Item(ByVal index As Integer) As SPFileVersion
            Get

                ' An index outside 0 to Count minus one throws ArgumentOutOfRangeException; the
                ' cast holds for items added by OnCollect, the only place in this class that adds
                ' items.
                Return CType(InnerList.Item(index), SPFileVersion)
            End Get

        End Property
        ''' <summary>
        ''' Get List Guid
        ''' </summary>
        ''' <value>Guid, Returns  List Guid</value>


        Public ReadOnly Property ListGuid() As Guid Implements IVersionCollectRequest.ListGuid
            Get
                Return Me.parentFile.ContainingList.ID
            End Get
        End Property


        ''' <summary>
        ''' Server Relative Url Of the List
        ''' </summary>
        ''' <value>List Server Relative URL</value>
        Public ReadOnly Property ServerRelativeUrl() As String Implements IVersionCollectRequest.ServerRelativeUrl
            Get
                ' A Family above zero selects the list's original server-relative URL; zero or
                ' below uses its current server-relative URL.
                If Me.parentFile.ContainingList.ParentWeb.Version.Family > 0 Then
                    Return Me.parentFile.ContainingList.OriginalServerRelativeUrl
                Else
                    Return Me.parentFile.ContainingList.ServerRelativeUrl
                End If


            End Get
        End Property


        ''' <summary>
        ''' get RelativeUrl Of Item
        ''' </summary>
        ''' <value>Relative Url Of List Item</value>
        Public ReadOnly Property RelativeUrl() As String Implements IVersionCollectRequest.RelativeUrl
            Get
                Return Me.parentFile.Url
            End Get
        End Property
        ''' <summary>
        ''' Get the parent web Url
        ''' </summary>
        ''' <value>String, Returns parent web Url</value>
        Public ReadOnly Property Url() As String Implements IVersionCollectRequest.Url
            Get
                ' The web's URL is given here, not the file's or the list's.
                Return Me.parentFile.ParentWeb.Url
            End Get
        End Property

        ''' <summary>
        ''' Get Item ID
        ''' </summary>
        ''' <value>Integer, Return  Item ID  </value>
        Public ReadOnly Property ItemID() As Integer Implements IVersionCollectRequest.ItemID
            Get
                Return Me.parentFile.ID
            End Get
        End Property


        ''' <summary>
        ''' Get List Folder Url
        ''' </summary>
        ''' <value>String, Returns  Folder Url</value>
        Public ReadOnly Property FolderUrl() As String Implements IVersionCollectRequest.FolderUrl
            Get
                ' The list's absolute URL is supplied as the folder URL.
                Return Me.parentFile.ContainingList.AbsoluteUrl
            End Get
        End Property
        ''' <summary>
        ''' Get List Template 
        ''' </summary>
        ''' <value>Integer, Return list Template ID</value>
        Public ReadOnly Property ListTemplate() As Integer Implements IVersionCollectRequest.ListTemplate
            Get
                Return Me.parentFile.ContainingList.ServerTemplate
            End Get
        End Property

        ''' <summary>
        ''' Get FileUrl 
        ''' </summary>
        ''' <value>String</value>
        Public ReadOnly Property FileUrl() As String Implements IVersionCollectRequest.FileUrl
            Get
                Dim fileRelativeUrl As String
                ' The URL is parsed only to measure its scheme, host and port prefix. Cutting that
                ' many characters from the absolute URL leaves the server-relative path with its
                ' leading slash. A string that is not an absolute URI makes the Uri constructor
                ' throw to the caller.
                Dim uri = New Uri(Me.parentFile.AbsoluteUrl)
                fileRelativeUrl = Me.parentFile.AbsoluteUrl.Substring(uri.GetLeftPart(UriPartial.Authority).Length)
                Return fileRelativeUrl

            End Get
        End Property


        ''' <summary>
        ''' To collect the query
        ''' </summary>
        ''' <param name="result">RequestResult</param>
        ''' 
        Public Sub OnCollect(ByVal result As RequestResult) Implements IVersionCollectRequest.OnCollect

            ' The cast sits outside the Try, so a result that is not a VersionRequestResult raises
            ' InvalidCastException to the caller instead of being logged.
            Dim versionResult = DirectCast(result, VersionRequestResult)

            Try
                ' Without an XML node the version is built from the FileVersion object; with a
                ' node, it is built from the node and the result's properties.
                If versionResult.VersionNode Is Nothing Then
                    InnerList.Add(New SPFileVersion(versionResult.FileVersion, parentFile))
                Else
                    ' A node lacking a version attribute, or whose version value begins with an at
                    ' sign, adds nothing.
                    If versionResult.VersionNode.HasAttribute("version") AndAlso Not versionResult.VersionNode.Attributes("version").Value.StartsWith("@") Then


                        InnerList.Add(New SPFileVersion(versionResult.VersionNode, versionResult.Properties, parentFile))
                    End If
                End If
            Catch ex As Exception
                ' A failure while building a version is logged and that version is dropped;
                ' versions already collected stay.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFileVersionCollection", "OnCollect", ex.Message)

            End Try

        End Sub



        ''' <summary>
        ''' Associate Fields
        ''' </summary>
        Friend Sub AssociateFields()


            ' The web URL, list GUID and item ID are read once here and shared by every parallel
            ' call below; the item ID comes from the item's ID field as text and is converted back
            ' to an integer for each request.
            Dim sparentList As SPList

            Dim sparentWebUrl As String = String.Empty
            Dim parentListGuid As Guid

            Dim listItemID As String = String.Empty
            Dim sPWeb As SPWeb
            sparentList = Nothing
            sPWeb = Me.parentFile.ParentWeb
            sparentWebUrl = sPWeb.Url
            sparentList = Me.parentFile.ContainingList
            parentListGuid = sparentList.ID
            listItemID = Me.parentFile("ID").ToString
            ' Each call discards values gathered by an earlier call, so
            ' AssociateMetadataforVersion sees only the latest fetch.
            VersionMetadataList = New List(Of MetadataVersions)

            Try

                Dim SPfieldcol = From Obj In sparentList.Fields

                Dim opts = New System.Threading.Tasks.ParallelOptions()
                ' Allows twice as many fields at once as there are processors, such as eight on a
                ' four-processor machine.
                opts.MaxDegreeOfParallelism = Environment.ProcessorCount * 2
                System.Threading.Tasks.Parallel.ForEach(SPfieldcol, opts, Sub(ofield)

                                                                              ' Each field of the containing list is handled on
                                                                              ' its own task, with its own SOAP request and
                                                                              ' result.
                                                                              Dim metadatarankField = DirectCast(ofield, SPField)

                                                                              Dim itemversionXmlResults As XmlElement
                                                                              Dim rpcFieldName As String
                                                                              Dim culture As CultureInfo = CultureInfo.InvariantCulture
                                                                              Dim soapService As SoapRequestManager = Nothing
                                                                              itemversionXmlResults = Nothing
                                                                              rpcFieldName = String.Empty

                                                                              soapService = Me.parentFile.ParentWeb.RequestManager.Soap
                                                                              culture = New CultureInfo(sparentList.Locale, False)

                                                                              itemversionXmlResults = Nothing
                                                                              ' This converted name is used only in the error log
                                                                              ' below; the request and LoadFieldVersion both get
                                                                              ' the plain internal name.
                                                                              rpcFieldName = RpcText.GetRpcInternalName(metadatarankField.InternalName)
                                                                              Try

                                                                                  ' Modified and Version are never requested, so their
                                                                                  ' result stays Nothing and no entries are recorded
                                                                                  ' for them.
                                                                                  If metadatarankField.InternalName <> "Modified" AndAlso metadatarankField.InternalName <> "Version" Then
                                                                                      itemversionXmlResults = soapService.GetSPListItemVersionsXmlResult(sparentWebUrl, parentListGuid, CInt(listItemID), metadatarankField.InternalName)
                                                                                  End If

                                                                              Catch Re As RemotingException

                                                                                  ' A remoting failure for one field is logged and
                                                                                  ' only that field is skipped; the other fields carry
                                                                                  ' on.
                                                                                  ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFileVersionCollection", "AssociateFields - GetListItemVersionsXmlResult (Remoting)", Re.InnerException.Message)
                                                                              Catch xcp As Exception


                                                                                  ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFileVersionCollection", "AssociateFields - GetListItemVersionsXmlResult", xcp.Message)
                                                                              End Try
                                                                              If Not itemversionXmlResults Is Nothing Then
                                                                                  Try

                                                                                      ' The whole conversion runs inside the lock, user
                                                                                      ' and term lookups included, so only the SOAP
                                                                                      ' fetches overlap. LoadFieldVersion appends to the
                                                                                      ' shared list and must not run on two threads at
                                                                                      ' once.
                                                                                      SyncLock syncObject

                                                                                          LoadFieldVersion(metadatarankField.InternalName, itemversionXmlResults, metadatarankField)


                                                                                      End SyncLock

                                                                                  Catch ex As Exception


                                                                                      ' Errors escaping LoadFieldVersion are logged with
                                                                                      ' both field names; entries already appended for
                                                                                      ' this field stay in the list.
                                                                                      ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateFields", ex.Message, metadatarankField.InternalName, rpcFieldName)
                                                                                  Finally

                                                                                  End Try

                                                                              End If
                                                                          End Sub)


            Catch re As RemotingException

                ' Exceptions that leave the loop body arrive wrapped in an AggregateException, so
                ' they reach the general handler below rather than this one.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateFields (Remoting)", re.InnerException.Message)

            Catch ex As Exception

                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersionCollection", "AssociateFields", ex.Message)

            End Try
        End Sub

        ''' <summary>
        ''' Associate Metadata for version
        ''' </summary>
        Friend Sub AssociateMetadataforVersion()
            ' The Try wraps the whole loop, so an error on one version leaves that version and
            ' every later one without new properties.
            Try
                Dim ParentList As SPList
                For Each Version As SPFileVersion In InnerList
                    ' The version's creation time is the key used to find the values that
                    ' LoadFieldVersion recorded for it.
                    Dim modif As DateTime = Version.Created
                    Dim ver As String = Version.ID.ToString()
                    ' Fetched field values form the base table; the version's existing properties
                    ' only fill keys the fetch did not supply.
                    Dim dic As Hashtable = GetFieldValueEx(modif, ver)
                    If Not Version.Properties Is Nothing Then
                        For Each xfield1 As String In Version.Properties.Keys
                            If Not dic.ContainsKey(xfield1) Then
                                dic.Add(xfield1, Version.Properties(xfield1))
                            End If
                        Next
                    End If
                    ' Each fallback is added only when its source value is present; otherwise the
                    ' key stays missing for this version.
                    If Not dic.ContainsKey("LinkFilename") AndAlso dic("FileLeafRef") IsNot Nothing Then dic.Add("LinkFilename", dic("FileLeafRef").ToString)

                    If Not dic.ContainsKey("vti_modifiedby") AndAlso dic("Editor") IsNot Nothing Then dic.Add("vti_modifiedby", dic("Editor").ToString)

                    If Not dic.ContainsKey("vti_author") AndAlso dic("Author") IsNot Nothing Then dic.Add("vti_author", dic("Author").ToString)

                    If Not dic.ContainsKey("vti_sourcecontrolversion") AndAlso dic("_UIVersionString") IsNot Nothing Then dic.Add("vti_sourcecontrolversion", dic("_UIVersionString").ToString)
                    ' The content type ID is resolved to its name through the parent list; an
                    ' unknown ID or an existing ContentType key leaves the table unchanged.
                    If dic.ContainsKey("ContentTypeId") Then
                        Dim contentType As SPContentType
                        ParentList = Me.parentFile.ContainingList
                        contentType = ParentList.ContentTypes.GetContentTypeByID(dic("ContentTypeId").ToString)
                        If Not contentType Is Nothing AndAlso Not dic.ContainsKey("ContentType") Then
                            dic.Add("ContentType", contentType.Name)
                        End If
                    End If


                    ' The merged table replaces the version's property table outright.
                    Version.Properties = dic

                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFileVersionCOllection", "AssociateMetadataforVersion", ex.Message)

            End Try

        End Sub

        ''' <summary>
        ''' Load field version
        ''' </summary>
        ''' <param name="rpcFieldName">RpcFieldname</param>
        ''' <param name="versionXmlResults">XML result</param>
        ''' <param name="metadatarankField">Field object</param>
        Private Sub LoadFieldVersion(ByVal rpcFieldName As String, ByVal versionXmlResults As XmlElement, ByVal metadatarankField As SPField)
            ' Turns one field's version-history XML into MetadataVersions entries, one per child
            ' row, each holding the display-ready value, the row's Modified time and a sequence
            ' number.
            Dim strValue As String = Nothing
            Dim Count As Integer
            Dim Modified As DateTime
            ' Nothing is recorded when the result is missing or when AssociateFields has not yet
            ' created the list.
            If Not versionXmlResults Is Nothing AndAlso Not VersionMetadataList Is Nothing Then
                Modified = DateTime.Now
                Dim strPreviousValue As String = String.Empty
                ' Rows are numbered downward from the row count: with three rows the first gets
                ' sequence 3 and the last gets 1.
                Count = versionXmlResults.ChildNodes.Count

                For Each versionResult As XmlElement In versionXmlResults.ChildNodes
                    Try

                        ' This Modified value is the date later matched against each version's
                        ' Created time; a missing or unparsable attribute jumps to the handler.
                        Modified = SPUtility.GetDateObject(versionResult.Attributes("Modified").Value)
                        ' A missing attribute (an empty value) gives an empty value.
                        strPreviousValue = versionResult.GetAttribute(rpcFieldName)
                        strValue = strPreviousValue
                        ' Note, and any field type not listed here, keeps the raw attribute text.
                        Select Case metadatarankField.Type
                            Case "Note"
                            Case "DateTime"
                                ' The tagged ID is trimmed before the date is parsed and rewritten
                                ' in the date format of the list's locale; passing False to
                                ' CultureInfo ignores user overrides of that format.
                                strValue = SPUtility.TrimTaggedID(strValue)
                                Dim dtWeb As DateTime = SPUtility.GetDateObject(strValue)
                                Dim IngCulInfo As New CultureInfo(Me.parentFile.ContainingList.Locale, False)
                                strValue = dtWeb.ToString(IngCulInfo.DateTimeFormat)
                            Case "Computed", "File"
                                strValue = SPUtility.TrimTaggedID(strValue)
                            Case "Calculated"
                                strValue = SPUtility.TrimTaggedID(strValue)
                                ' Only calculated fields with a DateTime result are reformatted;
                                ' others keep the trimmed text.
                                If metadatarankField.ResultType = "DateTime" Then
                                    Dim dtWeb1 As DateTime = SPUtility.GetDateObject(strValue)
                                    Dim InvCulExpDateFmatprov As New CultureInfo(Me.parentFile.ContainingList.Locale, False)
                                    strValue = dtWeb1.ToString(InvCulExpDateFmatprov.DateTimeFormat)
                                End If
                            Case "User"
                                ' The user value is first extracted from the raw attribute, then
                                ' resolved against the parent web.
                                strValue = SPUtility.ParseUserValueFromListItemVersionResult(strValue)
                                strValue = SPUtility.GetSingleUser(strValue, Me.parentFile.ParentWeb)
                            Case "UserMulti"
                                strValue = SPUtility.GetMultiUser(strValue, Me.parentFile.ParentWeb)
                            Case "Lookup"
                                strValue = SPUtility.GetSingleValue(strValue)
                            Case "LookupMulti"
                                strValue = SPUtility.GetMultiValue(strValue)
                            Case "TaxonomyFieldType"
                                Dim sGuid As String = String.Empty
                                Dim sItemValue As String = String.Empty
                                ' The single value is the result unless a term GUID can be read
                                ' from it, in which case the term path replaces it. An empty value
                                ' or Guid.Empty keeps the single value.
                                sItemValue = SPUtility.GetSingleValue(strValue)
                                strValue = sItemValue
                                Dim sLabelValue As String = String.Empty
                                Dim tGuid As Guid = Guid.Empty
                                If Not String.IsNullOrEmpty(sItemValue) Then
                                    ' Get term guid from the given Label Guid
                                    tGuid = SPUtility.GetTaggedTermGuid(sItemValue)
                                End If
                                If tGuid = Guid.Empty Then
                                Else
                                    sGuid = tGuid.ToString()
                                End If
                                If Not String.IsNullOrEmpty(sGuid) Then
                                    strValue = metadatarankField.GetTermPathByGuid(sGuid, sItemValue)
                                End If

                            Case "TaxonomyFieldTypeMulti"
                                strValue = SPUtility.GetMultiTaxonomyValue(metadatarankField, strValue)

                        End Select
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFileVersionCollection", "LoadFieldVersion -field", rpcFieldName, ex.Message)

                        ' A failed row still yields an entry in Finally. It is stamped with the
                        ' current UTC time instead of the row's date and holds whatever strValue
                        ' held when the error occurred.
                        Modified = DateTime.UtcNow
                    Finally
                        ' The stored name is the converted form of the internal name, so lookups
                        ' by field name in GetFieldValueEx must use the converted name.
                        Dim versionfieldname As String = RpcText.GetRpcInternalName(rpcFieldName)

                        ' Moderation status arrives as a numeric code and is stored as its status
                        ' text; a value that is not a number throws out of Finally to
                        ' AssociateFields.
                        If rpcFieldName = "_ModerationStatus" Then
                            strValue = SPUtility.GetApprovalStatusText(CInt(strValue))
                        End If

                        VersionMetadataList.Add(New MetadataVersions(versionfieldname, strValue, CStr(Count), Modified))

                        If rpcFieldName = "Title" Then
                            ' Title is recorded a second time under vti_title, with the same value
                            ' and date.
                            VersionMetadataList.Add(New MetadataVersions("vti_title", strValue, CStr(Count), Modified))
                        End If
                        ' The decrement sits in Finally so the numbering stays in step even when a
                        ' row fails.
                        Count = Count - 1
                    End Try
                Next
            End If
        End Sub

        ''' <summary>
        ''' Get Field Value based on Timestamp 
        ''' </summary>
        ''' <param name="modif">Datietime value</param>
        ''' <param name="ver">File Version</param>
        ''' <returns>Collection</returns>
        Private Function GetFieldValueEx(ByVal modif As DateTime, ByVal ver As String) As Hashtable
            ' Collects every entry whose modified time exactly equals the given one into a table
            ' keyed by field name.
            Dim val As String = String.Empty
            Dim result As Object
            Dim dic = New Hashtable
            Try
                result = (From versiondata In VersionMetadataList
                          Where versiondata.ModifiedDate = modif
                          Select versiondata)
                ' Where entries share a field name, the one added last to VersionMetadataList
                ' wins, because later values overwrite earlier ones.
                If Not result Is Nothing Then
                    For Each data As MetadataVersions In result
                        If Not dic.ContainsKey(data.FieldName) Then
                            dic.Add(data.FieldName, data.FieldValue)

                        Else
                            dic(data.FieldName) = data.FieldValue

                        End If
                    Next
                End If

            Catch ex As Exception
                ' If VersionMetadataList is Nothing the query throws; the error is logged and the
                ' table built so far is returned, which is empty in that case.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFileVersionCollection", "GetFieldValueEx", ex.Message)

            End Try
            Return dic
        End Function

        ''' <summary>
        ''' Dispose - To release the resources
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' Only a call with True disposes the held versions; a call with False just sets the
            ' flag, and any call after the first does nothing.
            If Not disposed Then
                If disposing Then
                    Dim fileVersion As SPFileVersion

                    For Each fileVersion In InnerList
                        fileVersion.Dispose()
                    Next
                    InnerList.Clear()
                    ' After clearing, TrimToSize also releases the inner list's spare capacity.
                    InnerList.TrimToSize()
                End If
            End If
            disposed = True

        End Sub
        ''' <summary>
        ''' public method to call Dispose method
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub
#End Region

    End Class

    ''' <summary>
    ''' One recorded value of one field at one version, with the row's sequence number and the
    ''' modified time that GetFieldValueEx matches on.
    ''' </summary>
    Public Class MetadataVersions
        Private mFieldName As String
        Private mFieldValue As String
        Private mSequenceID As String
        Private mVersionID As String
        ''' <summary>
        ''' The parameterless constructor leaves this at its construction time and the other fields
        ''' at Nothing.
        ''' </summary>
        Private mModifiedDate As DateTime = DateTime.Now
        ''' <summary>
        ''' Constructor for meta data versions
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' constructor with Collect meta data
        ''' </summary>
        ''' <param name="fieldName">string</param>
        ''' <param name="fieldValue">string</param>
        ''' <param name="sequenceID">string</param>
        ''' <param name="modified">DateTime</param>
        Public Sub New(ByVal fieldName As String, ByVal fieldValue As String, ByVal sequenceID As String, ByRef modified As DateTime)
            mFieldName = fieldName
            mFieldValue = fieldValue
            mSequenceID = sequenceID
            ' modified is passed by reference but only read, so the caller's variable stays
            ' unchanged.
            mModifiedDate = modified
        End Sub
        ''' <summary>
        ''' Get field Name
        ''' </summary>
        ''' <value>string</value>
        Public ReadOnly Property FieldName() As String
            Get
                Return mFieldName
            End Get

        End Property
        ''' <summary>
        ''' Get field Value
        ''' </summary>
        ''' <value>string</value>
        Public ReadOnly Property FieldValue() As String
            Get
                Return mFieldValue
            End Get
        End Property
        ''' <summary>
        ''' Get sequence ID
        ''' </summary>
        ''' <value>string</value>
        Public ReadOnly Property SequenceID() As String
            Get
                ' Holds, as text, the countdown number LoadFieldVersion assigned to the row.
                Return mSequenceID
            End Get
        End Property
        ''' <summary>
        ''' Get version ID
        ''' </summary>
        ''' <value>string</value>
        Public ReadOnly Property VersionID() As String
            Get
                Return mSequenceID
            End Get
        End Property
        ''' <summary>
        ''' Get Modified Date
        ''' </summary>
        ''' <value>datetime</value>
        Public ReadOnly Property ModifiedDate() As DateTime
            Get
                Return mModifiedDate
            End Get
        End Property
    End Class
End Namespace
