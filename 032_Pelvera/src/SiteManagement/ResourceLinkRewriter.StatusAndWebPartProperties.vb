' Reads web part data into a list-field rewriter: ReadWebPartAttributes takes one XML element,
' copies its name, type, class, owner, status, sequence and link attributes into fields, calls
' VerifyStatus, then converts each list field's attribute by field type into _fieldValues and,
' when jet exists, into jet under the RPC internal name. The nested PropertyCollectCallback
' receives collected nodes and hands each kept element to ReadWebPartAttributes, so collection
' drives the reading. VerifyStatus derives target-page, alternate-URL, status and scope values
' from _propertyTable, ResetStatus marks the object unverified and unloaded, and Dispose releases
' the tables and the owned connection. LoadWebPartProperties fetches properties from the web part
' pages service, and small data classes hold web part identity, descriptors and context.
Imports System.Text
Imports System.Xml
Imports System.Web
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.WebPartPagesManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports App.SharePointSync
Imports SharePointDefinition

Namespace SiteManagement
    Partial Public Class ResourceLinkRewriter
        Implements IStatusVerifiable, IRemoteObject, IDisposable

#Region " Local Member Variable "
        '--------------------------------------------------------------
        Private _serverContext As ListDefinition
        Private _listContext As RemoteListItem
        ''' <summary>
        ''' Owned by this object: Dispose disposes it and then drops the reference, unlike the other
        ''' members, which are only released.
        ''' </summary>
        Private _connection As ItemHistoryCollection
        ''' <summary>
        ''' Property values keyed by name; VerifyStatus reads the target-page, alternate-URL, status
        ''' and scope entries from it, and ReadWebPartAttributes adds raw values for fields that jet
        ''' does not already hold.
        ''' </summary>
        Private _propertyTable As Hashtable
        ''' <summary>
        ''' Gates VerifyStatus: while False, no state is derived from _propertyTable.
        ''' </summary>
        Private _hasProperties As Boolean
        ''' <summary>
        ''' Kept as one instance once created; ResetFormParams clears it rather than replacing it.
        ''' </summary>
        Private _formParams As Specialized.NameValueCollection
        ''' <summary>
        ''' Element most recently passed to ReadWebPartAttributes, whose attributes are tested
        ''' there.
        ''' </summary>
        Private _currentElement As XmlElement
        ''' <summary>
        ''' Set from the element's attributes in ReadWebPartAttributes and emptied together with
        ''' _typeName by ClearTypeNames.
        ''' </summary>
        Private _webPartName As String
        Private _typeName As String
        ''' <summary>
        ''' Taken from _propertyTable by VerifyStatus and set to String.Empty when that entry is
        ''' absent.
        ''' </summary>
        Private _scopeValue As String
        ''' <summary>
        ''' True once ReadWebPartAttributes has passed over all fields; ResetStatus sets it back to
        ''' False.
        ''' </summary>
        Private _propertiesLoaded As Boolean
        ''' <summary>
        ''' XML returned by the web part pages service in LoadWebPartProperties; _hasWebPartData
        ''' records whether it had child nodes.
        ''' </summary>
        Private _webPartProperties As XmlNode
        Private _hasWebPartData As Boolean
        ''' <summary>
        ''' Cleared by ResetStatus together with the verification state.
        ''' </summary>
        Private _statusStale As Boolean
        ''' <summary>
        ''' Makes Dispose(Boolean) run its cleanup at most once.
        ''' </summary>
        Private _isDisposed As Boolean
#End Region ' Local Member Variable

#Region " Properties "

#Region " TimeVerified "

        '-------------------------------------------------------------------------
        ' MONIKER ** TIMEVERIFIED **
        '-------------------------------------------------------------------------
        Public ReadOnly Property TimeVerified() As Date Implements IRemoteObject.TimeVerified
            Get
                ' Reports Date.MinValue while the object is unverified, so a ResetStatus call
                ' immediately hides the last refresh time until it is verified again.
                If _connectionStatus = RemoteObjectStatus.NotVerified Then
                    Return Date.MinValue
                End If
                Return _lastRefreshTime
            End Get
        End Property

#End Region ' TimeVerified

#End Region ' Properties

#Region " Methods "

#Region " Public Methods "

#Region " FormatFieldValues "
        ''' <summary>
        ''' Turns a stored field value into one joined display string in one of two forms. When the
        ''' value contains the ResourceStrings.Α separator it is read as alternating pairs, an
        ''' integer key at each even index and its text at the next odd index; otherwise it is a
        ''' list split on ResourceStrings.env whose pieces each end in a GUID. Each resolved entry
        ''' is appended through the ResourceStrings.hit format.
        ''' </summary>
        Public Shared Function FormatFieldValues(ByVal data As FieldDefinition, ByVal value As String) As String
            Dim vals As String() = Nothing
            Dim index As Integer
            Dim buffer As New StringBuilder

            Dim lookupType As Guid
            Dim collectionType As Integer
            Dim resultValue As String = String.Empty


            If value.IndexOf(ResourceStrings.Α()) >= 0 Then
                ' Example, writing the separator as S: 3SAlphaS7SBeta splits into {3, Alpha, 7,
                ' Beta}, and the loop resolves key 3 with Alpha and key 7 with Beta; empty entries
                ' are removed by the split.
                vals = value.Split(New String() {ResourceStrings.Α()}, StringSplitOptions.RemoveEmptyEntries)

                For index = 0 To vals.Length - 1
                    Try
                        ' Only even indices start a pair and the odd entry is read as vals(index +
                        ' 1); an odd-length array makes the last key read past the end, which the
                        ' Catch logs.
                        If index Mod 2 = 0 Then
                            collectionType = CInt(vals(index))
                            ' The key is looked up through QueryListItemValue; a non-empty
                            ' returned message, or an empty resolved value, logs that message
                            ' instead of appending anything.
                            Dim strError As String = data.QueryListItemValue(CStr(collectionType), resultValue)
                            If String.IsNullOrEmpty(strError) And Not String.IsNullOrEmpty(resultValue) Then
                                buffer.AppendFormat(ResourceStrings.hit(), data.ResolveTermValue(resultValue, vals(index + 1)))
                            Else
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiu(), strError)
                            End If
                        End If
                    Catch ex As Exception
                        ' A non-integer key or any lookup failure is logged and the loop moves on,
                        ' so one bad pair does not stop the remaining pairs.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiu(), ResourceStrings.hiv(), ex.Message)
                    End Try
                Next
            Else
                Dim body As String = String.Empty
                ' Each piece is resolved from its trailing GUID with an empty second text; pieces
                ' whose GUID parses to Guid.Empty are skipped silently.
                For Each strGuid As String In value.Split(New String() {ResourceStrings.env()}, StringSplitOptions.RemoveEmptyEntries)
                    Try
                        lookupType = ParseTrailingGuid(strGuid)
                        If lookupType <> Guid.Empty Then
                            buffer.AppendFormat(ResourceStrings.hit(), data.ResolveTermValue(lookupType.ToString(), body))
                        End If
                    Catch ex As Exception
                        ' The failing piece is written to the log and the loop continues with the
                        ' next one.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hiw(), ResourceStrings.hiv(), strGuid, ex.Message)
                    End Try
                Next
            End If

            ' Trailing semicolons are trimmed from the joined result, so an empty input or one
            ' with nothing resolved gives String.Empty.
            Return buffer.ToString().TrimEnd(";"c)
        End Function
#End Region ' FormatFieldValues

#Region " SetNodeTextByAttribute "

        '-------------------------------------------------------------------------
        ' Function ** SETNODETEXTBYATTRIBUTE **
        '-------------------------------------------------------------------------
        Public Shared Sub SetNodeTextByAttribute(ByVal nodeList As XmlNodeList, ByVal nonSPName As String, ByVal value As String)
            ' Only the children of the first node in the list are searched. The first child whose
            ' ResourceStrings.erq attribute equals nonSPName, compared case-sensitively, and whose
            ' text is non-empty receives value and ends the search; a match with empty text is
            ' passed over. An empty list makes nodeList(0) Nothing, and that failure, like any
            ' other, is caught and logged.
            Try
                If (nodeList(0).ChildNodes IsNot Nothing) Then
                    For Each childNode As XmlNode In nodeList(0).ChildNodes
                        If childNode.Attributes IsNot Nothing AndAlso childNode.Attributes(ResourceStrings.erq()) IsNot Nothing Then
                            ' A child without this attribute is skipped.
                            If (childNode.Attributes(ResourceStrings.erq()).Value.Equals(nonSPName)) Then
                                If (Not childNode.InnerText.Equals(String.Empty)) Then
                                    childNode.InnerText = value
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.ªЧ(), ex.Message)
            End Try
        End Sub
#End Region ' SetNodeTextByAttribute

#Region " Dispose "

#Region "IDisposable Support"

        '--------------------------------------------------------------
        ' SUB ** DISPOSE **
        '---------------------------------------------------------
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Cleanup runs only on the first call with disposing True; a later call releases
            ' nothing, and _isDisposed is set either way.
            If Not Me._isDisposed Then
                If disposing Then
                    ' The collections are cleared before the references are dropped, so any other
                    ' holder of the same Hashtable also sees it empty.
                    If _fieldValues IsNot Nothing Then
                        Me._fieldValues.Clear()
                        _fieldValues = Nothing
                    End If

                    If _propertyTable IsNot Nothing Then
                        Me._propertyTable.Clear()
                        _propertyTable = Nothing
                    End If

                    If _connection IsNot Nothing Then
                        Me._connection.Dispose()
                        _connection = Nothing
                    End If

                    Me._serverContext = Nothing
                    Me._listContext = Nothing
                    Me._currentElement = Nothing
                End If
            End If

            Me._isDisposed = True
        End Sub

        '--------------------------------------------------------------
        ' SUB ** DISPOSE **
        '--------------------------------------------------------------
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Me.Dispose(True)
            ' Tells the runtime not to finalize this object, since Dispose(True) has already run.
            GC.SuppressFinalize(Me)
        End Sub

#End Region ' IDisposable Support

#End Region ' Dispose

#Region " ResetStatus "

        '-------------------------------------------------------------------------
        ' SUB ** RESETSTATUS **
        '-------------------------------------------------------------------------
        Public Sub ResetStatus() Implements IStatusVerifiable.ResetStatus
            ' Returning to NotVerified makes TimeVerified report Date.MinValue, and clearing
            ' _propertiesLoaded marks the field values as needing another ReadWebPartAttributes
            ' pass.
            Me._connectionStatus = RemoteObjectStatus.NotVerified
            Me._propertiesLoaded = False
            Me._statusStale = False
        End Sub

#End Region ' ResetStatus

#Region " VerifyStatus "

        '-------------------------------------------------------------------------
        ' SUB ** VERIFYSTATUS **
        '-------------------------------------------------------------------------
        Public Sub VerifyStatus() Implements IStatusVerifiable.VerifyStatus
            ' Nothing is derived unless jet exists, the status is not Error and _hasProperties is
            ' set; otherwise the previous target-page, alternate-URL, status and scope values stay
            ' as they were.
            If jet IsNot Nothing AndAlso Me._connectionStatus <> RemoteObjectStatus.Error Then
                If Me._hasProperties Then
                    ' The ResourceStrings.fjm entry decides the rest: present, it becomes
                    ' _className and the other entries are read; absent, the target page and
                    ' alternate URL are cleared while _statusMessage and _scopeValue keep their
                    ' earlier values.
                    If _propertyTable.ContainsKey(ResourceStrings.fjm()) Then
                        _hasTargetPage = True
                        _className = CStr(_propertyTable(ResourceStrings.fjm()))

                        If _propertyTable.ContainsKey(ResourceStrings.hip()) Then
                            _hasAlternateUrl = True
                            _alternateUrl = CStr(_propertyTable(ResourceStrings.hip()))
                        Else
                            _hasAlternateUrl = False
                            _alternateUrl = ""
                        End If

                        If _propertyTable.ContainsKey(ResourceStrings.fjp()) Then
                            _statusMessage = CStr(_propertyTable(ResourceStrings.fjp()))
                        Else
                            ' A missing status entry falls back to the ResourceStrings.eds text
                            ' rather than an empty string.
                            _statusMessage = ResourceStrings.eds()
                        End If

                        If _propertyTable.ContainsKey(ResourceStrings.hhz()) Then
                            _scopeValue = CStr(_propertyTable(ResourceStrings.hhz()))
                        Else
                            _scopeValue = String.Empty
                        End If
                    Else
                        _hasTargetPage = False
                        _hasAlternateUrl = False
                        _alternateUrl = ""
                    End If

                End If
            End If
        End Sub

#End Region ' VerifyStatus

#Region " ResetQueryParams "

        '---------------------------------------------------------
        ' SUB ** RESETQUERYPARAMS **
        '---------------------------------------------------------
        Public Sub ResetQueryParams()
            ' After either branch the collection exists and is empty; clearing keeps the same
            ' instance for any code already holding it.
            If _queryParams IsNot Nothing Then
                Me._queryParams.Clear()
            Else
                Me._queryParams = New System.Collections.Specialized.NameValueCollection()
            End If
        End Sub

#End Region ' ResetQueryParams

#Region " ResetFormParams "


        '---------------------------------------------------------
        ' SUB ** RESETFORMPARAMS **
        '---------------------------------------------------------
        Public Sub ResetFormParams()
            ' Same rule as ResetQueryParams: the collection exists and is empty afterwards,
            ' reusing an existing instance.
            If _formParams IsNot Nothing Then
                Me._formParams.Clear()
            Else
                Me._formParams = New System.Collections.Specialized.NameValueCollection()
            End If
        End Sub

#End Region ' ResetFormParams

#End Region ' Public Methods

#Region " Local Methods "

#Region " ClearTypeNames "

        '---------------------------------------------------------
        ' SUB ** CLEARTYPENAMES **
        '---------------------------------------------------------
        Private Sub ClearTypeNames()
            ' Only the two names are cleared; class, owner, sequence and link values set by
            ' ReadWebPartAttributes stay in place.
            Me._typeName = String.Empty
            Me._webPartName = String.Empty
        End Sub

#End Region ' ClearTypeNames

#Region " ReadWebPartAttributes "

        '-------------------------------------------------------------------------
        ' SUB ** READWEBPARTATTRIBUTES **
        '-------------------------------------------------------------------------
        Private Sub ReadWebPartAttributes(ByVal xe As XmlElement)
            ' Attribute-level values are read first, then VerifyStatus runs, then every field in
            ' ListContext.Fields is converted into _fieldValues and, when jet exists, into jet.
            Me._currentElement = xe

            If Me._currentElement.HasAttribute(ResourceStrings.gxm()) Then
                Me._webPartName = xe.Attributes(ResourceStrings.gxm()).Value
                ' The text after the first # is kept and prefixed with ResourceStrings.Ψ; without
                ' a #, IndexOf gives -1 and the whole value is kept. Example: abc#Part becomes
                ' ResourceStrings.Ψ followed by Part.
                Me._webPartName = ResourceStrings.Ψ() + Me._webPartName.Substring(Me._webPartName.IndexOf("#"c) + 1)
            ElseIf Me._currentElement.HasAttribute(ResourceStrings.gxn()) Then
                Me._webPartName = xe.Attributes(ResourceStrings.gxn()).Value
            End If

            ' The three type attributes are tried in order and only the first one present is used;
            ' only the gxo value is cut after its first #.
            If Me._currentElement.HasAttribute(ResourceStrings.gxo()) Then
                Me._typeName = xe.Attributes(ResourceStrings.gxo()).Value
                Me._typeName = Me._typeName.Substring(Me._typeName.IndexOf("#"c) + 1)
            ElseIf Me._currentElement.HasAttribute(ResourceStrings.gxp()) Then
                Me._typeName = xe.Attributes(ResourceStrings.gxp()).Value
            ElseIf Me._currentElement.HasAttribute(ResourceStrings.gxq()) Then
                Me._typeName = xe.Attributes(ResourceStrings.gxq()).Value
            End If

            If Me._currentElement.HasAttribute(ResourceStrings.gxt()) Then
                _className = xe.Attributes(ResourceStrings.gxt()).Value
                ' Only the text after the first ResourceStrings.edz match is kept; without a match
                ' IndexOf gives -1 and the whole value stays.
                _className = _className.Substring(_className.IndexOf(ResourceStrings.edz()) + 1)
            End If

            If Me._currentElement.HasAttribute(ResourceStrings.hij()) Then
                _ownerName = xe.Attributes(ResourceStrings.hij()).Value
            End If

            If Me._currentElement.HasAttribute(ResourceStrings.gxu()) Then
                _statusMessage = xe.Attributes(ResourceStrings.gxu()).Value
            End If

            If Me._currentElement.HasAttribute(ResourceStrings.gks()) Then
                ' CInt throws on a non-numeric value, and this part of the method has no Catch, so
                ' the error reaches the caller.
                _sequence = CInt(xe.Attributes(ResourceStrings.gks()).Value)
            End If

            If Me._currentElement.HasAttribute(ResourceStrings.gxv()) Then
                _contentLink = xe.Attributes(ResourceStrings.gxv()).Value
                ' Everything from the first ResourceStrings.env onward is cut off and the rest
                ' trimmed; a value without that separator makes Substring throw.
                _contentLink = _contentLink.Substring(0, _contentLink.IndexOf(ResourceStrings.env())).Trim()
            End If

            If Me._currentElement.HasAttribute(ResourceStrings.gxw()) Then
                _secondaryLookupId = xe.Attributes(ResourceStrings.gxw()).Value
                ' Cut the same way as the content link, with the same need for the
                ' ResourceStrings.env separator.
                _secondaryLookupId = _secondaryLookupId.Substring(0, _secondaryLookupId.IndexOf(ResourceStrings.env())).Trim()
            End If

            ' The table is reused and cleared for each element, so values from a previous element
            ' never carry over.
            If _fieldValues Is Nothing Then
                _fieldValues = New Hashtable()
            Else
                _fieldValues.Clear()
            End If

            ' Called before the field loop, so the derived target-page and alternate-URL state
            ' reflects _propertyTable before this element's values are added to it.
            VerifyStatus()

            ' Each field is handled in its own Try, so one bad value is logged and the remaining
            ' fields are still read.
            For Each row As FieldDefinition In ListContext.Fields
                Try
                    ' The attribute name is ResourceStrings.frj joined with the field name,
                    ' HTML-decoded before the lookup.
                    Dim attrName As String = HttpUtility.HtmlDecode(ResourceStrings.frj() + row.Name)

                    ' Every field gets a key even when its attribute is missing; a missing
                    ' attribute ends as String.Empty in the Else below.
                    If Not _fieldValues.ContainsKey(row.Name) Then
                        _fieldValues.Add(row.Name, Nothing)
                    End If

                    If xe.HasAttribute(attrName) Then
                        ' This one attribute holds a choice index: it is converted with CInt and
                        ' replaced by ListContext.GetChoiceLabel before storing.
                        If attrName = ResourceStrings.gxy() Then
                            Dim fieldsValue As String = xe.Attributes(attrName).Value
                            _fieldValues(row.Name) = ListContext.GetChoiceLabel(CInt(fieldsValue))

                            ' Without jet only _fieldValues is set for this field.
                            If jet Is Nothing Then Continue For

                            jet(RpcText.GetRpcInternalName(row.Name)) = ListContext.GetChoiceLabel(CInt(fieldsValue))
                        Else
                            ' The field's TypeName chooses the conversion; each case stores its
                            ' result in _fieldValues, and most also copy it into jet under the RPC
                            ' internal name.
                            Dim propertyType As String = row.TypeName
                            Dim propertyValue As String = xe.Attributes(attrName).Value


                            Select Case propertyType
                                Case ResourceStrings.fiv(), ResourceStrings.fgh()
                                    _fieldValues(row.Name) = propertyValue
                                    ' If jet already holds a non-empty value for this field, that
                                    ' value wins over the attribute: ResourceStrings.fja and fiz
                                    ' are both replaced by fir, and the result goes into jet and
                                    ' _fieldValues. If jet has no such key, the raw attribute
                                    ' value goes to _propertyTable instead.
                                    If jet IsNot Nothing Then
                                        Dim rpcInternalName = RpcText.GetRpcInternalName(row.Name)
                                        If jet.ContainsKey(rpcInternalName) Then
                                            Dim propValue As String = CStr(jet(rpcInternalName))
                                            If propValue IsNot Nothing Then
                                                If Not propValue = String.Empty Then
                                                    propValue = propValue.Replace(ResourceStrings.fja(), ResourceStrings.fir())
                                                    propValue = propValue.Replace(ResourceStrings.fiz(), ResourceStrings.fir())
                                                    jet(rpcInternalName) = propValue
                                                    _fieldValues(row.Name) = propValue
                                                End If
                                            End If
                                        Else
                                            _propertyTable(RpcText.GetRpcInternalName(row.Name)) = propertyValue
                                        End If
                                    End If
                                Case ResourceStrings.eta()
                                    propertyValue = StripPrefix(propertyValue)
                                    ' False asks for the culture's default formats without user
                                    ' overrides, so parsing and output follow ListContext.LocaleId
                                    ' only.
                                    Dim localeIdentifier As New Globalization.CultureInfo(ListContext.LocaleId, False)

                                    Dim propertyDate As Date = DateParser.aik(propertyValue, localeIdentifier)

                                    If String.Equals(row.StaticName, ResourceStrings.fjc(), StringComparison.InvariantCultureIgnoreCase) Then
                                        ' For the fjc field the date moves by 60 minus
                                        ' TimeZoneOffset minutes and only the short date is kept.
                                        ' Example: with TimeZoneOffset 180, 120 minutes are
                                        ' subtracted; with 60 there is no shift.
                                        propertyDate = propertyDate.AddMinutes(-(ListContext.TimeZoneOffset - 60))
                                        _fieldValues(row.Name) = propertyDate.ToString(localeIdentifier.DateTimeFormat.ShortDatePattern)
                                    Else
                                        _fieldValues(row.Name) = propertyDate.ToString(localeIdentifier.DateTimeFormat)
                                    End If


                                    ' jet receives the same text as _fieldValues for this field.
                                    If jet IsNot Nothing Then
                                        If String.Equals(row.StaticName, ResourceStrings.fjc(), StringComparison.InvariantCultureIgnoreCase) Then
                                            jet(RpcText.GetRpcInternalName(row.Name)) = propertyDate.ToString(localeIdentifier.DateTimeFormat.ShortDatePattern)
                                        Else
                                            jet(RpcText.GetRpcInternalName(row.Name)) = propertyDate.ToString(localeIdentifier.DateTimeFormat)
                                        End If

                                        ' Both conditions are evaluated; when jmb.jkm is at least
                                        ' 1 and the field is ResourceStrings.ebs, the full date is
                                        ' also copied into jet under ResourceStrings.fjj.
                                        If _serverContext.Context.jmb.jkm >= 1 And row.Name.Equals(ResourceStrings.ebs(), StringComparison.InvariantCultureIgnoreCase) Then
                                            jet(ResourceStrings.fjj()) = propertyDate.ToString(localeIdentifier.DateTimeFormat)
                                        End If
                                    End If

                                ' These types only lose their prefix; jet is not updated for them.
                                Case ResourceStrings.gvj(), ResourceStrings.fqf()
                                    _fieldValues(row.Name) = StripPrefix(propertyValue)
                                Case ResourceStrings.gve()
                                    propertyValue = StripPrefix(propertyValue)
                                    _fieldValues(row.Name) = propertyValue
                                    ' A lookup whose LookupList equals the date type name is
                                    ' reparsed as a date with the list's culture; other lookups
                                    ' keep the stripped text.
                                    If row.LookupList = ResourceStrings.eta() Then
                                        Dim lookupCulture As New Globalization.CultureInfo(ListContext.LocaleId, False)
                                        Dim lookupDate As Date = DateParser.aik(propertyValue, lookupCulture)
                                        _fieldValues(row.Name) = lookupDate.ToString(lookupCulture.DateTimeFormat)
                                        If jet IsNot Nothing Then
                                            jet(RpcText.GetRpcInternalName(row.Name)) = lookupDate.ToString(lookupCulture.DateTimeFormat)
                                        End If
                                    End If
                                Case ResourceStrings.Ί()
                                    Dim fieldName As String = row.Name
                                    If fieldName.Equals(ResourceStrings.ebr(), StringComparison.InvariantCultureIgnoreCase) Then
                                        ' For the ebr and ebp fields the text after the first edz
                                        ' match is kept raw, before ResolveDisplayName changes
                                        ' propertyValue.
                                        _secondaryRawValue = propertyValue.Substring(propertyValue.IndexOf(ResourceStrings.edz()) + 1)
                                    End If

                                    If fieldName.Equals(ResourceStrings.ebp(), StringComparison.InvariantCultureIgnoreCase) Then
                                        _primaryRawValue = propertyValue.Substring(propertyValue.IndexOf(ResourceStrings.edz()) + 1)
                                    End If

                                    propertyValue = ResolveDisplayName(propertyValue)
                                    _fieldValues(row.Name) = propertyValue

                                    If jet IsNot Nothing Then
                                        jet(RpcText.GetRpcInternalName(row.Name)) = propertyValue

                                        ' On SharePoint2007 the resolved names of these two fields
                                        ' are also mirrored into the fji and fjh entries.
                                        If _serverContext.Context.jmb.jkm = SPVersionFamily.SharePoint2007 And row.Name.Equals(ResourceStrings.ebr(), StringComparison.InvariantCultureIgnoreCase) Then
                                            jet(ResourceStrings.fji()) = propertyValue
                                        End If
                                        If _serverContext.Context.jmb.jkm = SPVersionFamily.SharePoint2007 And row.Name.Equals(ResourceStrings.ebp(), StringComparison.InvariantCultureIgnoreCase) Then
                                            jet(ResourceStrings.fjh()) = propertyValue
                                        End If
                                    End If
                                Case ResourceStrings.Ό()
                                    propertyValue = ResolveIndexedNames(propertyValue)
                                    _fieldValues(row.Name) = propertyValue
                                    If jet IsNot Nothing Then
                                        jet(RpcText.GetRpcInternalName(row.Name)) = propertyValue
                                    End If
                                Case ResourceStrings.dyw()
                                    propertyValue = EscapeRpcValue(propertyValue)
                                    _fieldValues(row.Name) = propertyValue
                                    If jet IsNot Nothing Then
                                        jet(RpcText.GetRpcInternalName(row.Name)) = propertyValue
                                        ' On SharePoint2003 the escaped ResourceStrings.eko value
                                        ' is also copied into the fjj entry, the same entry the
                                        ' date case fills for ResourceStrings.ebs.
                                        If _serverContext.Context.jmb.jkm = SPVersionFamily.SharePoint2003 And row.Name.Equals(ResourceStrings.eko(), StringComparison.InvariantCultureIgnoreCase) Then
                                            jet(ResourceStrings.fjj()) = propertyValue
                                        End If
                                    End If
                                Case ResourceStrings.dyx()
                                    propertyValue = JoinRpcValues(propertyValue)
                                    _fieldValues(row.Name) = propertyValue
                                    If jet IsNot Nothing Then
                                        jet(RpcText.GetRpcInternalName(row.Name)) = propertyValue
                                    End If
                                Case ResourceStrings.Έ()
                                    Dim strError As String
                                    Dim itemGuid As Guid, listGuid As Guid
                                    Dim strItemGuid As String = String.Empty, strFieldDependantGroup As String = String.Empty

                                    ' _fieldValues gets the escaped text, while jet first gets the
                                    ' raw value and then, once a GUID is found, the term resolved
                                    ' from that GUID and the escaped text.
                                    strFieldDependantGroup = EscapeRpcValue(propertyValue)
                                    _fieldValues(row.Name) = strFieldDependantGroup
                                    strError = String.Empty
                                    listGuid = Guid.Empty

                                    ' ExtractGuidReference reports problems through strError,
                                    ' which is logged only when no GUID is found from either
                                    ' source.
                                    itemGuid = ExtractGuidReference(row, propertyValue, strError)

                                    If jet IsNot Nothing Then
                                        Dim rpcinternalName = RpcText.GetRpcInternalName(row.Name)
                                        If jet.ContainsKey(rpcinternalName) Then
                                            ' The old jet value is read before it is overwritten,
                                            ' and a GUID at its end takes priority over itemGuid.
                                            Dim strValue As String = CStr(jet(rpcinternalName))
                                            jet(rpcinternalName) = propertyValue
                                            If Not String.IsNullOrEmpty(strValue) Then listGuid = ParseTrailingGuid(strValue)
                                        End If

                                        ' Order of choice: the GUID from the earlier jet value,
                                        ' else itemGuid; with neither, the failure is logged and
                                        ' jet keeps the raw value.
                                        If listGuid = Guid.Empty Then
                                            If itemGuid = Guid.Empty Then
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.eeo(), ResourceStrings.Έ(), strError)
                                            Else
                                                strItemGuid = itemGuid.ToString()
                                            End If
                                        Else
                                            strItemGuid = listGuid.ToString()
                                        End If

                                        If Not String.IsNullOrEmpty(strItemGuid) Then jet(rpcinternalName) = row.ResolveTermValue(strItemGuid, strFieldDependantGroup)
                                    End If

                                Case ResourceStrings.Ή()
                                    ' Goes through FormatFieldValues, so the pair form and the
                                    ' GUID-list form described there both apply.
                                    propertyValue = FormatFieldValues(row, propertyValue)
                                    _fieldValues(row.Name) = propertyValue
                                    If jet IsNot Nothing Then jet(RpcText.GetRpcInternalName(row.Name)) = propertyValue
                                ' Other types keep the attribute text unchanged and are not copied
                                ' into jet.
                                Case Else
                                    _fieldValues(row.Name) = propertyValue
                            End Select
                        End If
                    Else
                        _fieldValues(row.Name) = String.Empty
                    End If
                Catch ex As Exception
                    ' The log names the field that failed, and the loop continues with the next
                    ' one.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.eeo(), row.Name, ex.Message)
                End Try
            Next

            ' Set even when some fields failed and were only logged.
            Me._propertiesLoaded = True
        End Sub

#End Region ' ReadWebPartAttributes

#Region " LoadWebPartProperties "

        '---------------------------------------------------------
        ' SUB ** LOADWEBPARTPROPERTIES **
        '---------------------------------------------------------
        Private Sub LoadWebPartProperties()
            Try
                ' The service client gets its URL from the site connection's jlo and its
                ' credentials and SOAP authentication from SiteHelper before any call.
                Dim objWSWP As New WebPartPagesWebService()
                objWSWP.Url = SharePointConnection.BuildServiceUrl(SiteConnection.jlo, SharePointConnection.ManagementType.WebPart)
                objWSWP.Credentials = SiteHelper.Credentials
                SiteHelper.ApplySoapAuthentication(objWSWP, SiteConnection.jlo)

                ' When SiteHelper.SharePointVersion is above zero the GetWebPartProperties2 call
                ' with Version3 behaviour is used, otherwise GetWebPartProperties; both read
                ' shared storage for jer.
                If (SiteHelper.SharePointVersion > 0) Then

                    _webPartProperties = objWSWP.GetWebPartProperties2(jer,
                                                               Storage.Shared,
                                                               SPWebServiceBehavior.Version3)

                Else
                    _webPartProperties = objWSWP.GetWebPartProperties(jer, Storage.Shared)

                End If

                ' A result with no child nodes counts as no web part data.
                If _webPartProperties.HasChildNodes Then
                    _hasWebPartData = True
                Else
                    _hasWebPartData = False
                End If
            Catch ex As Exception
                ' On any failure the error is logged and _hasWebPartData keeps its previous value.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.gyi(), ResourceStrings.hii(), ex.Message)
            End Try
        End Sub

#End Region ' LoadWebPartProperties


#Region " TrimSiteRoot "

        '------------------------------------------------------------------------------
        'Function** Handle relative and Absolute URL 
        '------------------------------------------------------------------------------
        'Function  ** TrimSiteRoot **
        '---------------------------------------------------------------------------
        Private Function TrimSiteRoot(ByVal baseUrl As String) As String

            ' Strips the site part from a URL so the remainder is relative to the list's folder.
            Dim relativeUrl As String = baseUrl
            Dim subSiteUrl As String = String.Empty

            ' When jmb.jkm is above 1 the list's RelativeFolderPath is the base, except for URLs
            ' ending in ResourceStrings.hig or hih, which use ParentFolder; otherwise ParentFolder
            ' is the base.
            If ListContext.Context.jmb.jkm > 1 Then
                subSiteUrl = ListContext.RelativeFolderPath
                If baseUrl.EndsWith(ResourceStrings.hig(), StringComparison.InvariantCultureIgnoreCase) Or baseUrl.EndsWith(ResourceStrings.hih(), StringComparison.InvariantCultureIgnoreCase) Then
                    subSiteUrl = ListContext.ParentFolder
                End If
            Else
                subSiteUrl = ListContext.ParentFolder
            End If

            ' The prefix match ignores case, and a URL outside the base is kept whole. Example:
            ' with base sites/a, the URL SITES/A/x loses its first seven characters.
            If baseUrl.StartsWith(subSiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                relativeUrl = baseUrl.Substring(subSiteUrl.Length)
            End If

            ' Only one leading character is removed, and only when the remainder starts with
            ' ResourceStrings.Ψ.
            If relativeUrl.StartsWith(ResourceStrings.Ψ()) Then
                relativeUrl = relativeUrl.Substring(1)
            End If

            Return relativeUrl
        End Function

#End Region 'TrimSiteRoot

#Region " TrimRootPrefix "

        '------------------------------------------------------------------------------
        'Function** Handle Base URL
        '------------------------------------------------------------------------------
        'Function  ** TrimRootPrefix **
        '---------------------------------------------------------------------------
        Private Function TrimRootPrefix(ByVal baseUrl As String) As String

            ' Same trimming as TrimSiteRoot, but ParentFolder is the base whatever the version.
            Dim relativeUrl As String = baseUrl
            Dim subSiteUrl As String = String.Empty

            subSiteUrl = ListContext.ParentFolder


            If baseUrl.StartsWith(subSiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
                relativeUrl = baseUrl.Substring(subSiteUrl.Length)
            End If

            If relativeUrl.StartsWith(ResourceStrings.Ψ()) Then
                relativeUrl = relativeUrl.Substring(1)
            End If

            Return relativeUrl
        End Function

#End Region 'TrimRootPrefix

#Region " PassThrough "

        Private Shared Function PassThrough(ByVal info As WebPartInfo) As WebPartInfo
            ' Returns its argument unchanged.
            Return info
        End Function

#End Region ' PassThrough

#End Region ' Local Methods

#End Region ' Methods

#Region " PropertyCollectCallback "

        '-------------------------------------------------------------------------
        ' CLASS ** PROPERTYCOLLECTCALLBACK **
        '-------------------------------------------------------------------------
        Partial Friend Class PropertyCollectCallback
            Implements ICollectListener

            ''' <summary>
            ''' The rewriter whose ReadWebPartAttributes, TrimSiteRoot and ListContext this listener
            ''' uses.
            ''' </summary>
            Private _owner As ResourceLinkRewriter
            Private _viewQuery As ConnectionSettings

            Friend Sub New(ByVal owner As ResourceLinkRewriter)
                _owner = owner
                bmw()
            End Sub

            ''' <summary>
            ''' The prepare, end, notify and ignore callbacks do nothing; only OnCollect acts on
            ''' results.
            ''' </summary>
            Public Sub OnPrepareCollect() Implements ICollectListener.OnPrepareCollect
            End Sub

            Public Sub OnPrepareCollect(ByVal total As Integer) Implements ICollectListener.OnPrepareCollect
            End Sub

            Public Sub OnEndCollect() Implements ICollectListener.OnEndCollect
            End Sub

            Public Sub OnCollect(ByVal result As CollectResult2) Implements ICollectListener.OnCollect
                Dim skip As Boolean
                Dim element As XmlElement
                ' The result must be a CollectedNode; DirectCast throws for any other type.
                Dim node As CollectedNode = DirectCast(result, CollectedNode)
                element = node.izd
                skip = False
                ' Only an element whose ggw attribute ends with ggz is skipped and logged; every
                ' other element, with or without ggx, goes to the owner's ReadWebPartAttributes.
                If element.HasAttribute(ResourceStrings.ggw()) Then
                    Dim attrValue As String = element.Attributes(ResourceStrings.ggw()).Value
                    skip = attrValue.EndsWith(ResourceStrings.ggz())
                ElseIf element.HasAttribute(ResourceStrings.ggx()) Then
                    skip = Not element.HasAttribute(ResourceStrings.ggx())
                Else
                    skip = False
                End If

                If skip Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.hfr(), ResourceStrings.fee(), ResourceStrings.hif())
                Else
                    _owner.ReadWebPartAttributes(element)
                End If
            End Sub

            Public Sub OnEndCollect(ByVal state As ListItemCollectState) Implements ICollectListener.OnEndCollect
            End Sub

            Public Sub OnNotify(ByVal notificationEventType As NotificationEventType) Implements ICollectListener.OnNotify
            End Sub

            Public ReadOnly Property RelativeUrl() As String Implements ICollectListener.RelativeUrl
                Get
                    ' The owner's jeq is cut at its last ResourceStrings.Ψ to keep the folder
                    ' part, then made relative with TrimSiteRoot; jeq must contain that text or
                    ' Substring throws.
                    Dim folderUrl As String = _owner.jeq.Substring(0, _owner.jeq.LastIndexOf(ResourceStrings.Ψ()))
                    Dim relative As String = _owner.TrimSiteRoot(folderUrl)
                    Return relative
                End Get
            End Property

            Public ReadOnly Property ViewGuid() As Guid Implements ICollectListener.ViewGuid
                Get
                    ' viewId is never assigned, so Guid.Empty is returned.
                    Dim viewId As Guid
                    Return viewId
                End Get
            End Property

            Public ReadOnly Property ViewQuery() As ConnectionSettings Implements ICollectListener.ViewQuery
                Get
                    Return _viewQuery
                End Get
            End Property

            Public ReadOnly Property ListGuid() As Guid Implements ICollectListener.ListGuid
                Get
                    ' The list identity and the site URL both come from the owner's ListContext.
                    Return _owner.ListContext.ListId
                End Get
            End Property

            Public ReadOnly Property Url() As String Implements ICollectListener.Url
                Get
                    Return _owner.ListContext.Context.jlo
                End Get
            End Property

            Public ReadOnly Property CollectFolderOnly() As Boolean Implements ICollectListener.CollectFolderOnly
                Get
                    ' Items are collected as well as folders, and results are requested as raw
                    ' XML.
                    Return False
                End Get
            End Property

            Public ReadOnly Property CollectResultType() As RequestResultType Implements ICollectListener.CollectResultType
                Get
                    Return RequestResultType.RawXml
                End Get
            End Property

            Public Sub OnIgnore(ByVal result As CollectResult2) Implements ICollectListener.OnIgnore
            End Sub
        End Class

#End Region ' PropertyCollectCallback

#Region " NameFilter "

        '-------------------------------------------------------------------------
        ' CLASS ** NAMEFILTER **
        '-------------------------------------------------------------------------
        Friend Class NameFilter
            ''' <summary>
            ''' Compared with a web part's Id text by MatchesRecordId.
            ''' </summary>
            Public TargetName As String

            Public Sub New(ByVal source As NameFilter)
                ' Copies the target from source; a Nothing source leaves TargetName Nothing, and
                ' then no Id matches.
                If source IsNot Nothing Then
                    TargetName = source.TargetName
                End If
            End Sub

            Public Function MatchesRecordId(ByVal info As WebPartInfo) As Boolean
                ' Guid.ToString gives the hyphenated form without braces, so TargetName must use
                ' that form; letter case is ignored.
                Return String.Equals(info.Id.ToString(), TargetName, StringComparison.InvariantCultureIgnoreCase)
            End Function
        End Class

#End Region ' NameFilter

    End Class

#Region " WebPartInfo "

    '-------------------------------------------------------------------------
    ' CLASS ** WEBPARTINFO **
    '-------------------------------------------------------------------------
    Public Class WebPartInfo
        ''' <summary>
        ''' Id and Scope stay Guid.Empty unless the full constructor sets them.
        ''' </summary>
        Public Id As Guid
        Public Name As String
        Public Ordinal As Integer
        Public Url As String
        Public Scope As Guid

        Public Sub New()
            ' Name starts as ResourceStrings.ªЌ and Ordinal as 0; Url stays Nothing.
            Me.Name = ResourceStrings.ªЌ()
            Me.Ordinal = 0
        End Sub

        Public Sub New(ByVal webPartId As Guid, ByVal partName As String, ByVal partOrdinal As Integer, ByVal partUrl As String, ByVal scopeId As Guid)
            ' The defaults are set first and then overwritten, so every field ends with the passed
            ' value, a Nothing partName included.
            Me.Name = ResourceStrings.ªЌ()
            Me.Ordinal = 0
            Me.Id = webPartId
            Me.Name = partName
            Me.Ordinal = partOrdinal
            Me.Url = partUrl
            Me.Scope = scopeId
        End Sub
    End Class

#End Region ' WebPartInfo

#Region " WebPartDescriptor "

    '-------------------------------------------------------------------------
    ' CLASS ** WEBPARTDESCRIPTOR **
    '-------------------------------------------------------------------------
    Public Class WebPartDescriptor
        Private _zoneName As String
        Private _partTitle As String
        Private _connectionId As String
        Private _description As String
        Private _contentId As String
        Private _isHidden As Boolean
        Private _pageUrl As String

        Public Sub New()
            ' Every string starts empty rather than Nothing and IsHidden starts False; the setters
            ' store whatever is passed, Nothing included.
            Me._zoneName = String.Empty
            Me._partTitle = String.Empty
            Me._connectionId = String.Empty
            Me._description = String.Empty
            Me._contentId = String.Empty
            Me._isHidden = False
            Me._pageUrl = String.Empty
        End Sub

        Public Property ZoneName() As String
            Get
                Return Me._zoneName
            End Get
            Set(ByVal value As String)
                Me._zoneName = value
            End Set
        End Property
        Public Property PartTitle() As String
            Get
                Return Me._partTitle
            End Get
            Set(ByVal value As String)
                Me._partTitle = value
            End Set
        End Property
        Public Property ContentId() As String
            Get
                Return Me._contentId
            End Get
            Set(ByVal value As String)
                Me._contentId = value
            End Set
        End Property
        Public Property IsHidden() As Boolean
            Get
                Return Me._isHidden
            End Get
            Set(ByVal value As Boolean)
                Me._isHidden = value
            End Set
        End Property
        Public Property PageUrl() As String
            Get
                Return Me._pageUrl
            End Get
            Set(ByVal value As String)
                Me._pageUrl = value
            End Set
        End Property
        Public Property ConnectionId() As String
            Get
                Return Me._connectionId
            End Get
            Set(ByVal value As String)
                Me._connectionId = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return Me._description
            End Get
            Set(ByVal value As String)
                Me._description = value
            End Set
        End Property
    End Class

#End Region ' WebPartDescriptor

#Region " WebPartContext "

    '-------------------------------------------------------------------------
    ' CLASS ** WEBPARTCONTEXT **
    '-------------------------------------------------------------------------
    Public Class WebPartContext
        Private _server As ListDefinition
        Private _label As String

        Public Sub New()
            ' Server starts as Nothing and Label as an empty string; both setters store the passed
            ' value as is.
            Me._server = Nothing
            Me._label = String.Empty
        End Sub

        Public Property Label() As String
            Get
                Return Me._label
            End Get
            Set(ByVal value As String)
                Me._label = value
            End Set
        End Property
        Public Property Server() As ListDefinition
            Get
                Return Me._server
            End Get
            Set(ByVal value As ListDefinition)
                Me._server = value
            End Set
        End Property
    End Class

#End Region ' WebPartContext
End Namespace
