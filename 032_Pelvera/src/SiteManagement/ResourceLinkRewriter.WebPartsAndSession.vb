' Manages one remote page item: it clears or reads the web parts on its page and keeps its status
' and field values up to date. Each method branches on the site's server version family.
' SharePoint2010 and later go through the connection's ModernCollector and client object model
' data. Older families use SOAP and RequestClient calls. RefreshStatus, VerifyRemoteObject,
' ResetConnection and LoadFieldValues all write the shared _connectionStatus, _propertyValues and
' _lastRefreshTime fields. LoadFieldValues rebuilds both value tables from a pair of dictionaries:
' one holds each field's string form and the other its typed object, both keyed by field name.
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports App.SharePointSync
Imports SiteManagement.Resources2
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging

Namespace SiteManagement
    Partial Public Class ResourceLinkRewriter
        Implements IStatusVerifiable, IRemoteObject, IDisposable

#Region "Private Field Declarations"

        ''' <summary>
        ''' Key to value table rebuilt from scratch by each LoadFieldValues call. RefreshStatus
        ''' reads its Id entry.
        ''' </summary>
        Private _fieldValues As Hashtable

        ''' <summary>
        ''' Holds the same field keys as _fieldValues, plus extra entries such as list class,
        ''' alternate URL, status message and description. The older-family GetItemProperties calls
        ''' also fill it.
        ''' </summary>
        Private _propertyValues As Hashtable

        ''' <summary>
        ''' The status message entry is removed after each VerifyRemoteObject and ResetConnection
        ''' call that completes without an exception.
        ''' </summary>
        Private _queryParams As Specialized.NameValueCollection

        Private _className As String

        Private _statusMessage As String

        Private _ownerName As String

        Private _description As String

        ''' <summary>
        ''' Resolved display value of the primary lookup user field. _contentLink keeps that field's
        ''' lookup id and _primaryRawValue its string form.
        ''' </summary>
        Private _primaryLookupValue As String

        Private _secondaryLookupValue As String

        Private _contentLink As String

        Private _secondaryLookupId As String

        ''' <summary>
        ''' Taken from the Id entry of the typed dictionary in LoadFieldValues. CInt turns a null
        ''' value into 0.
        ''' </summary>
        Private _sequence As Integer

        ''' <summary>
        ''' Set to Verified or Error by the refresh, verify and load methods. On older families
        ''' RefreshStatus skips the remote fetch while this is Verified.
        ''' </summary>
        Private _connectionStatus As Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus

        ''' <summary>
        ''' False when the content type field value is empty or starts with the no-target prefix,
        ''' otherwise true.
        ''' </summary>
        Private _hasTargetPage As Boolean

        Private _hasAlternateUrl As Boolean

        Private _alternateUrl As String

        Private _primaryRawValue As String

        Private _secondaryRawValue As String

        ''' <summary>
        ''' Stamped at the start of every refresh, verify and reset call, so it also moves when the
        ''' call then fails.
        ''' </summary>
        Private _lastRefreshTime As DateTime

#End Region

        ''' <summary>
        ''' Returns Nothing when nothing failed at page level, and also for families below
        ''' SharePoint2007, which are not handled. It returns the exception message when the SOAP
        ''' session itself fails.
        ''' </summary>
        Public Function RemoveWebParts() As String

            ' The family comparison relies on the enum order, so every family at or above
            ' SharePoint2010 takes the ModernCollector path.
            If OwnerList.Site.ServerInfo.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                Return Connection.ModernCollector.RemoveWebParts(PageUrl, OwnerList.Site)
            End If

            If OwnerList.Site.ServerInfo.VersionFamily = SPVersionFamily.SharePoint2007 Then

                Dim oWebPartPagesWebService As WebPartPagesManagement.WebPartPagesWebService = Nothing
                Try
                    oWebPartPagesWebService = New WebPartPagesManagement.WebPartPagesWebService()

                    oWebPartPagesWebService.Credentials = Connection.Credentials

                    oWebPartPagesWebService.Url = SharePointConnection.BuildServiceUrl(Site.Url, SharePointConnection.ManagementType.WebPart)

                    Connection.ApplySoapAuthentication(oWebPartPagesWebService, Site.Url)

                    ' Reads the shared (not personal) web parts of the page. Each child node
                    ' describes one web part.
                    Dim oNodes As XmlNode = oWebPartPagesWebService.GetWebPartProperties2(PageUrl, WebPartPagesManagement.Storage.Shared, WebPartPagesManagement.SPWebServiceBehavior.Version3)
                    For Each l_node As XmlNode In oNodes.ChildNodes
                        Dim aText As String
                        Dim idText As String
                        ' A failure for one web part is logged and the loop moves on, so the
                        ' remaining parts are still deleted. A node missing the id or title
                        ' attribute, or with an id that is not a GUID, throws here and is left on
                        ' the page.
                        Try
                            idText = l_node.Attributes(MessageStrings.IdKey()).Value
                            aText = l_node.Attributes(MessageStrings.TitleAttribute()).InnerText
                            oWebPartPagesWebService.DeleteWebPart(PageUrl, New Guid(idText), WebPartPagesManagement.Storage.Shared)

                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.DeleteWebPartFailed(), ex.Message, PageUrl)
                        End Try
                    Next
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.RemoveWebPartsFailed(), ex.Message, PageUrl)
                    Return ex.Message

                End Try
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Only the SharePoint2010-and-later path can produce XML. Older families get a logged
        ''' notice and a Nothing result.
        ''' </summary>
        Public Function GetWebPartXml() As String

            If OwnerList.Site.ServerInfo.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                Return Connection.ModernCollector.GetWebPartXml(PageUrl, OwnerList.Site)
            End If

            ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.WebPartXmlNotSupported(), MessageStrings.WebPartXmlNotSupportedDetail())

            Return Nothing

        End Function

        ''' <summary>
        ''' On the two older families the item is fetched only while the status is not Verified.
        ''' Once verified, later calls just update the timestamp.
        ''' </summary>
        Friend Sub RefreshStatus()

            Dim sequence As Integer = _sequence

            Try
                Me._lastRefreshTime = DateTime.Now

                Dim relativeUrl As String = TrimSiteRoot(PageUrl)

                If _fieldValues IsNot Nothing AndAlso _fieldValues.Contains(MessageStrings.IdKey()) Then
                    sequence = CInt(_fieldValues(MessageStrings.IdKey()))
                End If

                ' The SharePoint2003 and SharePoint2007 branches do the same thing.
                ' GetItemProperties fills _propertyValues, and its Boolean result decides Verified
                ' or Error.
                If Site.ServerInfo.VersionFamily = SPVersionFamily.SharePoint2003 Then

                    If _connectionStatus <> Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified Then
                        If Site.Connection.RequestClient.GetItemProperties(Site.Url, relativeUrl, _propertyValues) Then
                            _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified
                        Else
                            _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
                        End If
                        Exit Sub
                    End If

                ElseIf Site.ServerInfo.VersionFamily = SPVersionFamily.SharePoint2007 Then
                    If _connectionStatus <> Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified Then
                        If Site.Connection.RequestClient.GetItemProperties(Site.Url, relativeUrl, _propertyValues) Then
                            _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified
                        Else
                            _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
                        End If
                        Exit Sub
                    End If
                ElseIf Site.ServerInfo.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                    If _connectionStatus <> Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified Then
                        ResetConnection()
                    End If
                End If


            Catch ex As Exception

                _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error

                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.RefreshStatusFailed(), ex.Message)

            End Try

        End Sub

        ''' <summary>
        ''' Unlike RefreshStatus, fetches the item properties every time, whatever the current
        ''' status is. It is meant for the older RequestClient path.
        ''' </summary>
        Friend Sub VerifyRemoteObject()
            Dim strObjId As String = Nothing

            Try
                _lastRefreshTime = DateTime.Now

                ' TrimSiteRoot turns the page URL into the site-relative path that
                ' GetItemProperties expects.
                strObjId = TrimSiteRoot(PageUrl)

                If Site.Connection.RequestClient.GetItemProperties(Site.Url, strObjId, _propertyValues) Then
                    _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified
                Else
                    _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
                End If

                ' Reached for both Verified and Error outcomes, so a stale status message entry is
                ' dropped either way.
                _queryParams.Remove(MessageStrings.StatusMessageKey())
            Catch ex As Exception
                _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.LoadPropertiesFailed(), ex.Message, ex.StackTrace, strObjId)

            End Try
        End Sub

        ''' <summary>
        ''' Reloads the item's data through RetrieveDataUsingCsom. The status message entry is
        ''' cleared only if that call returns normally.
        ''' </summary>
        Friend Sub ResetConnection()
            Dim strObjId As String

            Try
                _lastRefreshTime = DateTime.Now

                Me.RetrieveDataUsingCsom()

                _queryParams.Remove(MessageStrings.StatusMessageKey())
            Catch ex As Exception
                _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.LoadPropertiesFailed(), ex.Message, ex.StackTrace, strObjId)
            End Try
        End Sub

        ''' <summary>
        ''' propertiesSPO carries each field's string form and propertiesCSO the typed client object
        ''' model values. Both are keyed by field name. Each string entry becomes one table entry
        ''' whose value is picked according to the field definition's type.
        ''' </summary>
        Friend Sub LoadFieldValues(ByVal propertiesSPO As Dictionary(Of String, String),
                                   ByVal propertiesCSO As Dictionary(Of String, Object))
            Try
                ' Clearing and then recreating both tables means every call starts empty, so
                ' values from an earlier load never survive.
                _propertyValues = Nothing
                _fieldValues = Nothing
                If _propertyValues Is Nothing Then

                    _propertyValues = New Hashtable

                End If

                If _fieldValues Is Nothing Then
                    _fieldValues = New Hashtable

                End If

                ' Per-field work runs in its own Try, so one bad field is logged and skipped while
                ' the rest still load.
                For Each d As KeyValuePair(Of String, String) In propertiesSPO

                    Try
                        If d.Value IsNot Nothing Then

                            ' OwnerList.Fields must know every key in the string dictionary. An
                            ' unknown key throws and that field is logged and skipped.
                            Dim scoWithOutValue As FieldDefinition = OwnerList.Fields(d.Key)
                            ' sValue starts as the string form and keeps it for any type not
                            ' matched below.
                            Dim sValue As String = String.Empty
                            sValue = d.Value
                            Dim sPropertyType As String = scoWithOutValue.TypeName

                            If sPropertyType = MessageStrings.UserFieldType() Then

                                ' The two named lookup fields keep their lookup id, their raw
                                ' string and a resolved display value. Other user fields resolve
                                ' from LookupValue instead of LookupId.
                                Dim fieldUV As FieldUserValue = propertiesCSO(scoWithOutValue.Name)
                                sValue = String.Empty
                                If fieldUV Is Nothing Then
                                    sValue = String.Empty
                                ElseIf String.Equals(scoWithOutValue.Name, MessageStrings.PrimaryLookupField(), StringComparison.InvariantCultureIgnoreCase) Then
                                    _contentLink = CStr(fieldUV.LookupId)
                                    _primaryRawValue = d.Value
                                    _primaryLookupValue = Site.ResolveLookupValue(CStr(fieldUV.LookupId))
                                    sValue = _primaryLookupValue
                                ElseIf String.Equals(scoWithOutValue.Name, MessageStrings.SecondaryLookupField(), StringComparison.InvariantCultureIgnoreCase) Then
                                    _secondaryLookupId = CStr(fieldUV.LookupId)
                                    _secondaryRawValue = d.Value
                                    _secondaryLookupValue = Site.ResolveLookupValue(CStr(fieldUV.LookupId))
                                    sValue = _secondaryLookupValue
                                Else
                                    If fieldUV IsNot Nothing Then
                                        sValue = Site.ResolveLookupValue(fieldUV.LookupValue)
                                    End If
                                End If

                            ElseIf sPropertyType = MessageStrings.UserMultiFieldType() Then
                                ' Each resolved user is followed by the separator. For two users
                                ' resolving to A and B, the result is A, separator, B, separator,
                                ' with a trailing separator.
                                Dim entryColl As Object = propertiesCSO(scoWithOutValue.Name)

                                sValue = String.Empty

                                If entryColl IsNot Nothing Then
                                    Dim listColl As FieldUserValue() = entryColl
                                    For Each fls As FieldUserValue In listColl
                                        Dim sCurrent As String = Site.ResolveLookupValue(CStr(fls.LookupId))
                                        If sValue = String.Empty Then
                                            sValue = sCurrent & MessageStrings.MultiValueSeparator()
                                        Else
                                            sValue = sValue & sCurrent & MessageStrings.MultiValueSeparator()
                                        End If
                                    Next
                                End If

                            ElseIf sPropertyType = MessageStrings.MultiChoiceFieldType() Then

                                ' After the loop a leading separator is added. Choices X and Y
                                ' become separator, X, separator, Y, separator, so every choice is
                                ' wrapped on both sides.
                                Dim entryColl As Object = propertiesCSO(scoWithOutValue.Name)

                                sValue = String.Empty

                                If entryColl IsNot Nothing Then
                                    Dim arrColl As String() = entryColl

                                    For Each arr As String In arrColl
                                        If sValue = String.Empty Then
                                            sValue = arr & MessageStrings.ChoiceSeparator()
                                        Else
                                            sValue = sValue & arr & MessageStrings.ChoiceSeparator()
                                        End If

                                    Next
                                    sValue = MessageStrings.ChoiceSeparator() & sValue
                                End If
                            ElseIf sPropertyType = MessageStrings.DateTimeFieldType() Then
                                ' A value equal to Nothing, which is DateTime.MinValue, is treated
                                ' as no date and stored as an empty string.
                                Dim dtResult As DateTime = Nothing
                                Try
                                    If propertiesCSO.TryGetValue(scoWithOutValue.Name, dtResult) Then

                                        If dtResult <> Nothing Then
                                            ' The field with the raw date static name keeps the
                                            ' server's string form. Other dates are formatted with
                                            ' the list's regional culture.
                                            If String.Equals(scoWithOutValue.StaticName, MessageStrings.RawDateStaticName(), StringComparison.InvariantCultureIgnoreCase) Then
                                                sValue = propertiesSPO.Item(scoWithOutValue.Name)
                                            Else
                                                sValue = dtResult.ToString(New System.Globalization.CultureInfo(OwnerList.RegionalCulture).DateTimeFormat)
                                            End If

                                        Else
                                            sValue = String.Empty
                                        End If

                                    Else
                                        ' When the typed dictionary has no entry for the date
                                        ' field, the string form already in sValue is kept and the
                                        ' miss is logged.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.DateValueMissing(), scoWithOutValue.Name, dtResult.ToString)
                                    End If

                                Catch ex As Exception

                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.DateValueFailed(), d.Key, dtResult.ToString)

                                End Try
                            ElseIf sPropertyType = MessageStrings.TextFieldType() Then
                                ' For these simple types the typed value replaces the string form
                                ' and is converted back to String through the ByRef argument.
                                propertiesCSO.TryGetValue(scoWithOutValue.Name, sValue)

                            ElseIf sPropertyType = MessageStrings.NoteFieldType() Then

                                propertiesCSO.TryGetValue(scoWithOutValue.Name, sValue)

                            ElseIf sPropertyType = MessageStrings.ChoiceFieldType() Then
                                propertiesCSO.TryGetValue(scoWithOutValue.Name, sValue)


                            ElseIf sPropertyType = MessageStrings.NumberFieldType() Then

                                propertiesCSO.TryGetValue(scoWithOutValue.Name, sValue)

                            ElseIf sPropertyType = MessageStrings.BooleanFieldType() Then

                                propertiesCSO.TryGetValue(scoWithOutValue.Name, sValue)

                            ElseIf sPropertyType = MessageStrings.UrlFieldType() Then

                                Dim urlObj As Object = Nothing
                                propertiesCSO.TryGetValue(scoWithOutValue.Name, urlObj)
                                ' A FieldUrlValue gives just its Url part. Any other object is
                                ' stored through CStr.
                                Dim urlValue As FieldUrlValue = TryCast(urlObj, FieldUrlValue)
                                sValue = If(urlValue IsNot Nothing, urlValue.Url, CStr(urlObj))

                            ElseIf sPropertyType = MessageStrings.IntegerFieldType() Then
                                propertiesCSO.TryGetValue(scoWithOutValue.Name, sValue)
                            End If

                            If String.IsNullOrEmpty(sValue) Then
                                Try
                                    propertiesCSO.TryGetValue(scoWithOutValue.Name, IIf(sValue Is Nothing, "", sValue))
                                Catch ex As Exception
                                End Try
                            End If

                            ' For the content type field, the string value is looked up as a
                            ' content type. When none is found, neither the id nor the field
                            ' itself is added to the tables.
                            If String.Equals(scoWithOutValue.Name, MessageStrings.ContentTypeField(), StringComparison.InvariantCultureIgnoreCase) Then
                                Dim contentType As ContentTypeInfo
                                contentType = OwnerList.GetContentType(d.Value)
                                If contentType IsNot Nothing Then

                                    'Adding the value to the collection.
                                    _propertyValues.Add(MessageStrings.ContentTypeIdKey(), contentType.Id)
                                    _fieldValues.Add(MessageStrings.ContentTypeIdKey(), contentType.Id)
                                    'Adding the key and value to the collection.
                                    _propertyValues.Add(d.Key, sValue)
                                    _fieldValues.Add(d.Key, sValue)
                                End If

                                ' The target page flag follows the content type field value. For
                                ' example, an empty value or one starting with the no-target
                                ' prefix gives False.
                                If String.IsNullOrEmpty(sValue) Then
                                    _hasTargetPage = False
                                Else
                                    If sValue.StartsWith(MessageStrings.NoTargetPrefix()) Then
                                        _hasTargetPage = False
                                    Else
                                        _hasTargetPage = True
                                    End If
                                End If

                            ElseIf String.Equals(scoWithOutValue.Name, MessageStrings.RawValueField(), StringComparison.InvariantCultureIgnoreCase) AndAlso propertiesCSO.Item(MessageStrings.RawValueField()) IsNot Nothing Then

                                _propertyValues.Add(d.Key, propertiesCSO.Item(MessageStrings.RawValueField()).ToString)
                                _fieldValues.Add(d.Key, propertiesCSO.Item(MessageStrings.RawValueField()).ToString)

                            Else

                                'Adding the key and value to the collection.
                                _propertyValues.Add(d.Key, sValue)
                                _fieldValues.Add(d.Key, sValue)

                            End If
                        Else
                            _propertyValues.Add(d.Key, String.Empty)
                            _fieldValues.Add(d.Key, String.Empty)
                        End If

                    Catch ex As Exception

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.FieldValueFailed(), d.Key, ex.Message)
                    End Try

                Next

                ' Dictionary.Item throws when a key is absent, so the class name, owner name,
                ' status message and Id entries must exist in the typed dictionary. Otherwise the
                ' outer catch marks the object Error after the field values are already loaded.
                _className = CStr(propertiesCSO.Item(MessageStrings.ClassNameField()))
                _ownerName = CStr(propertiesCSO.Item(MessageStrings.OwnerNameField()))
                _statusMessage = CStr(propertiesCSO.Item(MessageStrings.StatusMessageField()))

                _sequence = CInt(propertiesCSO.Item(MessageStrings.IdKey()))

                ' These fallback entries are added only if the field loop did not already store
                ' the same key, so a field value wins over the typed dictionary value.
                If Not _fieldValues.ContainsKey(MessageStrings.ItemUrlKey()) Then
                    ' Unlike the owner name, the item URL and class name have no null guard here,
                    ' so a null typed value throws and ends in Error.
                    _fieldValues.Add(MessageStrings.ItemUrlKey(), propertiesCSO.Item(MessageStrings.ItemUrlField()).ToString)

                End If

                If Not _fieldValues.ContainsKey(MessageStrings.OwnerNameKey()) Then
                    If propertiesCSO.Item(MessageStrings.OwnerNameField()) IsNot Nothing Then

                        _fieldValues.Add(MessageStrings.OwnerNameKey(), propertiesCSO.Item(MessageStrings.OwnerNameField()).ToString)
                    End If

                End If

                If Not _fieldValues.ContainsKey(MessageStrings.ClassNameKey()) Then

                    _fieldValues.Add(MessageStrings.ClassNameKey(), propertiesCSO.Item(MessageStrings.ClassNameField()).ToString)

                End If

                If Not _propertyValues.ContainsKey(MessageStrings.ItemUrlKey()) Then
                    _propertyValues.Add(MessageStrings.ItemUrlKey(), propertiesCSO.Item(MessageStrings.ItemUrlField()).ToString)

                End If

                If Not _propertyValues.ContainsKey(MessageStrings.OwnerNameKey()) Then
                    If propertiesCSO.Item(MessageStrings.OwnerNameField()) IsNot Nothing Then

                        _propertyValues.Add(MessageStrings.OwnerNameKey(), propertiesCSO.Item(MessageStrings.OwnerNameField()).ToString)

                    End If

                End If

                If Not _propertyValues.ContainsKey(MessageStrings.ClassNameKey()) Then
                    _propertyValues.Add(MessageStrings.ClassNameKey(), propertiesCSO.Item(MessageStrings.ClassNameField()).ToString)

                End If

                If Not _propertyValues.ContainsKey(MessageStrings.ListClassKey()) Then
                    ' VB string comparison treats Nothing as equal to an empty string, so a null
                    ' class name also skips the list class entry.
                    If _className <> String.Empty Then
                        _propertyValues.Add(MessageStrings.ListClassKey(), _className)

                    End If
                End If

                If propertiesCSO.Item(MessageStrings.AlternateUrlField()) IsNot Nothing Then
                    ' The alternate URL field is read as a user value and only its LookupValue is
                    ' kept. When the field is null, _alternateUrl keeps whatever it held before.
                    _alternateUrl = (CType(propertiesCSO.Item(MessageStrings.AlternateUrlField()), FieldUserValue)).LookupValue
                End If

                If propertiesCSO.Item(MessageStrings.DescriptionField()) IsNot Nothing Then
                    ' Presence is checked in the typed dictionary, but the value comes from the
                    ' string dictionary, whose Item lookup throws if the key is missing there.
                    _description = propertiesSPO.Item(MessageStrings.DescriptionField())
                End If


                If String.IsNullOrEmpty(_alternateUrl) Then
                    _hasAlternateUrl = False
                Else
                    _hasAlternateUrl = True
                End If

                If Not _propertyValues.ContainsKey(MessageStrings.AlternateUrlKey()) Then
                    _propertyValues.Add(MessageStrings.AlternateUrlKey(), _alternateUrl)

                End If

                If Not _propertyValues.ContainsKey(MessageStrings.StatusMessageKey()) Then
                    _propertyValues.Add(MessageStrings.StatusMessageKey(), _statusMessage)

                End If

                If Not _propertyValues.ContainsKey(MessageStrings.DescriptionKey()) Then
                    _propertyValues.Add(MessageStrings.DescriptionKey(), _description)

                End If

                ' Verified is set only after every step above has completed. Any thrown exception
                ' leaves the status as Error.
                _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified
            Catch ex As Exception

                _connectionStatus = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.LoadFieldValuesFailed(), ex.Message)

            End Try

        End Sub

        ''' <summary>
        ''' From SharePoint2010 on, a session is just a full reload through ResetConnection. For
        ''' older families the only work is constructing a PropertyCollectCallback around this
        ''' instance.
        ''' </summary>
        Friend Sub StartSession()
            Dim callback As PropertyCollectCallback

            Try
                If Site.ServerInfo.VersionFamily >= SPVersionFamily.SharePoint2010 Then
                    ResetConnection()

                    Exit Sub

                End If

                callback = New PropertyCollectCallback(Me)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(MessageStrings.LogSource(), MessageStrings.StartSessionFailed(), ex.Message)

            Finally
                ' The local callback reference is released in Finally, so it is dropped whether
                ' construction succeeded or threw.
                callback = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Passes the handler to ModernCollector together with this item's site, list id and item
        ''' id. The item id goes as a string.
        ''' </summary>
        Public Sub Dispatch(ByVal handler As IAssignmentHandler)
            Connection.ModernCollector.Dispatch(handler, Site, OwnerList.ListId, ItemId.ToString())
        End Sub

    End Class

End Namespace
