' Keeps a cache file of XML records and looks up web and template information for a SharePointWeb.
' AppendXmlRecord writes one record element per call, creating the file with a root element the
' first time and later splicing each record in just before the closing root tag; FindXmlEntry
' scans the same CacheFilePath and returns the first record whose path attribute matches. Root
' resolves the top web once through FindRoot and caches it. The template methods return visible
' site templates, using the client object model or the Sites SOAP service depending on
' Version.AccessMode.
Imports System.Text

Imports System.Xml
Imports System.IO

Imports Microsoft.SharePoint.Client

Imports Pelvera.Windows.Application.Logging

Imports Pelvera.SharePoint.Remoting.SiteManagement

Imports App.SharePointSync
Imports SharePointDefinition

Namespace SiteManagement

    Partial Public Class SharePointWeb

#Region "Private member variables"
#End Region

#Region "Private member functions"

        ''' <summary>
        ''' Looks up the cached record for filePath. Only the path attribute is compared; filePath
        ''' is not the file that gets opened, since the reader always reads CacheFilePath. The
        ''' result maps each attribute name to its value as a string.
        ''' </summary>
        Public Function FindXmlEntry(ByVal filePath As String) As Dictionary(Of String, String)

            Dim reader As XmlReader
            ' Stays empty unless a record matches, so callers can test Count to tell a hit from a
            ' miss or a read failure.
            Dim identities As New Dictionary(Of String, String)
            Dim configSettings As New XmlReaderSettings
            reader = Nothing

            Try
                Dim webId As Integer
                Dim webUrl As String
                Dim webType As String
                Dim sourcePath As String
                Dim userId As String
                Dim userType As String
                Dim isRoot As String
                Dim loginName As String
                Dim isActive As String
                Dim action As String

                ' Fragment conformance lets the reader accept the cache content without requiring
                ' a single well-formed document with a declaration.
                configSettings.ConformanceLevel = ConformanceLevel.Fragment
                reader = XmlReader.Create(CacheFilePath, configSettings)
                reader.MoveToElement()

                While reader.Read
                    ' Any element whose name differs from the root element name, compared without
                    ' regard to case, is taken as a record, whatever its own element name is.
                    If reader.NodeType = XmlNodeType.Element AndAlso Not String.Equals(ResourceStrings.RootElementName(), reader.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        ' The id goes through CInt and back through ToString below, so a stored
                        ' "007" comes back as "7". Text that cannot convert throws, which ends the
                        ' scan in the catch.
                        webId = CInt(reader.GetAttribute(ResourceStrings.IdAttribute()))
                        webUrl = reader.GetAttribute(ResourceStrings.UrlAttribute())
                        webType = reader.GetAttribute(ResourceStrings.TypeAttribute())
                        sourcePath = reader.GetAttribute(ResourceStrings.PathAttribute())
                        userId = reader.GetAttribute(ResourceStrings.UserIdAttribute())
                        userType = reader.GetAttribute(ResourceStrings.UserTypeAttribute())
                        isRoot = reader.GetAttribute(ResourceStrings.IsRootAttribute())
                        loginName = reader.GetAttribute(ResourceStrings.LoginNameAttribute())
                        isActive = reader.GetAttribute(ResourceStrings.IsActiveAttribute())
                        action = reader.GetAttribute(ResourceStrings.ActionAttribute())

                        ' Both sides are trimmed and compared ignoring case, so " C:\Docs\A.txt "
                        ' matches "c:\docs\a.txt". A record without a path attribute leaves
                        ' sourcePath as Nothing, and calling Trim on it throws into the catch.
                        If String.Equals(filePath.Trim, sourcePath.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.XmlEntryFoundMessage(), filePath, sourcePath)
                            ' Keys are the same resource attribute names that AppendXmlRecord
                            ' writes, so a caller reads a value back under the name it was stored
                            ' with.
                            identities.Add(ResourceStrings.IdAttribute(), webId.ToString())
                            identities.Add(ResourceStrings.UrlAttribute(), webUrl)
                            identities.Add(ResourceStrings.TypeAttribute(), webType)
                            identities.Add(ResourceStrings.PathAttribute(), sourcePath)
                            identities.Add(ResourceStrings.UserIdAttribute(), userId)
                            identities.Add(ResourceStrings.UserTypeAttribute(), userType)
                            identities.Add(ResourceStrings.IsRootAttribute(), isRoot)
                            identities.Add(ResourceStrings.LoginNameAttribute(), loginName)
                            identities.Add(ResourceStrings.IsActiveAttribute(), isActive)
                            identities.Add(ResourceStrings.ActionAttribute(), action)

                            ' Returns on the first match, so when several records share a path
                            ' only the earliest one in the file is seen. The Finally block still
                            ' closes the reader on this early return.
                            Return identities
                        End If
                    End If
                End While

            Catch ex As Exception
                ' A read failure is logged rather than rethrown, so the caller gets the empty
                ' dictionary built so far.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FindXmlEntryFailedMessage(), ex.Message)
            Finally
                If reader IsNot Nothing Then reader.Close()
            End Try

            ' Reached when the scan ends without a match or after a logged failure.
            Return identities
        End Function


        ''' <summary>
        ''' Passes this web and the content types to SiteHelper.ModernCollector. The optional ByRef
        ''' result is handed through so the collector can write back into the caller's variable.
        ''' </summary>
        Public Function ExecuteWithList(ByVal contentTypes As List(Of ContentTypeInfo), Optional ByRef result As String = "") As String
            Return SiteHelper.ModernCollector.ExecuteWithList(Me, contentTypes, result)
        End Function

        ''' <summary>
        ''' Single-item counterpart of ExecuteWithList, delegated to SiteHelper.ModernCollector in
        ''' the same way.
        ''' </summary>
        Public Function ExecuteSingle(ByVal contentType As ContentTypeInfo) As String
            Return SiteHelper.ModernCollector.ExecuteSingle(Me, contentType)
        End Function

        ''' <summary>
        ''' Adds one record to the cache file at CacheFilePath, writing every argument as an
        ''' attribute; Integer and Boolean values are written with CStr. For an existing file this
        ''' only works if the file ends exactly with the RootEndTag text, with nothing after it,
        ''' because that many bytes are overwritten from the end.
        ''' </summary>
        Private Sub AppendXmlRecord(ByVal webId As Integer, ByVal webUrl As String, ByVal webType As String, ByVal sourcePath As String, ByVal userId As Integer, ByVal userType As Integer, ByVal isRoot As Boolean, ByVal loginName As String, ByVal isActive As Boolean, ByVal action As String)

            Dim filePath As String = CacheFilePath
            Dim isFileExists As Boolean = False
            Dim writer As XmlTextWriter = Nothing
            Dim fs As System.IO.FileStream = Nothing

            Try

                ' The closing root tag is turned into UTF-8 bytes both to know how far to step
                ' back from the end of the file and to rewrite those same bytes after the new
                ' record.
                Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(ResourceStrings.RootEndTag())

                ' Existing-file path: the file is reopened, and no declaration or root element is
                ' written, because they are already present.
                If System.IO.File.Exists(filePath) Then
                    isFileExists = True
                    fs = System.IO.File.OpenWrite(filePath)
                    ' Moves back over the closing root tag so the new record overwrites it instead
                    ' of landing after it. For example, an 8-byte end tag in a 500-byte file puts
                    ' the write position at 492.
                    fs.Seek(-bytes.Length, SeekOrigin.End)
                    writer = New XmlTextWriter(fs, System.Text.Encoding.UTF8)
                Else
                    ' First-time path: a new file gets a standalone declaration and an open root
                    ' element, which are both closed after the record is written.
                    writer = New XmlTextWriter(filePath, System.Text.Encoding.UTF8)
                    writer.WriteStartDocument(True)
                    writer.WriteStartElement(ResourceStrings.RootElementName())
                End If

                ' The indent size and character take effect only through Indented formatting, and
                ' they apply to the record written by this call.
                writer.Indentation = 4
                writer.IndentChar = Convert.ToChar(ResourceStrings.IndentCharacter())
                writer.Formatting = Formatting.Indented

                ' Writes the record element with the attributes in the same order that
                ' FindXmlEntry reads them.
                writer.WriteStartElement(ResourceStrings.RecordElementName())
                writer.WriteAttributeString(ResourceStrings.IdAttribute(), CStr(webId))
                writer.WriteAttributeString(ResourceStrings.UrlAttribute(), webUrl)
                writer.WriteAttributeString(ResourceStrings.TypeAttribute(), webType)
                writer.WriteAttributeString(ResourceStrings.PathAttribute(), sourcePath)
                writer.WriteAttributeString(ResourceStrings.UserIdAttribute(), CStr(userId))
                writer.WriteAttributeString(ResourceStrings.UserTypeAttribute(), CStr(userType))
                writer.WriteAttributeString(ResourceStrings.IsRootAttribute(), CStr(isRoot))
                writer.WriteAttributeString(ResourceStrings.LoginNameAttribute(), loginName)
                writer.WriteAttributeString(ResourceStrings.IsActiveAttribute(), CStr(isActive))
                writer.WriteAttributeString(ResourceStrings.ActionAttribute(), action)

                writer.WriteEndElement()

                ' On a new file, the first WriteEndElement closed the record, and this one closes
                ' the root element before the document is ended.
                If Not (isFileExists) Then
                    writer.WriteEndElement()
                    writer.WriteEndDocument()
                Else
                    ' The writer must be flushed before the raw bytes are written, so that the
                    ' record text lands ahead of the restored closing tag in the stream.
                    writer.Flush()
                    writer.BaseStream.Write(bytes, 0, bytes.Length)
                End If

                ' Closing the writer here also finishes the output. The Finally block below checks
                ' WriteState, so the writer is not closed a second time.
                If writer IsNot Nothing Then writer.Flush()
                If Not writer.WriteState = WriteState.Closed Then writer.Close()

            Catch ex As Exception
                ' Write failures are logged under the XML module name and not rethrown, so a
                ' failed append leaves the caller unaware apart from the log.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.XmlModuleName(), ResourceStrings.AppendXmlRecordFailedMessage(), ex.Message)
            Finally
                Try
                    ' Closing is wrapped in its own Try so that an error during cleanup is logged
                    ' instead of escaping from the Finally block.
                    If writer IsNot Nothing AndAlso writer.WriteState <> WriteState.Closed Then writer.Close()
                Catch cex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.XmlModuleName(), ResourceStrings.AppendXmlRecordFailedMessage(), cex.Message)
                Finally
                    ' The file stream exists only on the existing-file path and is closed last,
                    ' after the writer.
                    If fs IsNot Nothing Then fs.Close()
                End Try
            End Try

        End Sub

#End Region


        ''' <summary>
        ''' Rebuilds _groupProperties from twelve resource key and value pairs. Each call replaces
        ''' the previous dictionary, and Dictionary.Add throws ArgumentException if two resource
        ''' keys are equal.
        ''' </summary>
        Private Sub InitSiteFieldMap()
            _groupProperties = New Dictionary(Of String, String)
            _groupProperties.Add(ResourceStrings.GroupPropertyKey1(), ResourceStrings.GroupPropertyValue1())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey2(), ResourceStrings.GroupPropertyValue2())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey3(), ResourceStrings.GroupPropertyValue3())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey4(), ResourceStrings.GroupPropertyValue4())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey5(), ResourceStrings.GroupPropertyValue5())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey6(), ResourceStrings.GroupPropertyValue6())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey7(), ResourceStrings.GroupPropertyValue7())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey8(), ResourceStrings.GroupPropertyValue8())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey9(), ResourceStrings.GroupPropertyValue9())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey10(), ResourceStrings.GroupPropertyValue10())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey11(), ResourceStrings.GroupPropertyValue11())
            _groupProperties.Add(ResourceStrings.GroupPropertyKey12(), ResourceStrings.GroupPropertyValue12())
        End Sub

        ''' <summary>
        ''' Rebuilds _roleProperties in the same way from the twelve role property resource pairs,
        ''' with the same rule on duplicate keys.
        ''' </summary>
        Private Sub InitWebFieldMap()
            _roleProperties = New Dictionary(Of String, String)
            _roleProperties.Add(ResourceStrings.RolePropertyKey1(), ResourceStrings.RolePropertyValue1())
            _roleProperties.Add(ResourceStrings.RolePropertyKey2(), ResourceStrings.RolePropertyValue2())
            _roleProperties.Add(ResourceStrings.RolePropertyKey3(), ResourceStrings.RolePropertyValue3())
            _roleProperties.Add(ResourceStrings.RolePropertyKey4(), ResourceStrings.RolePropertyValue4())
            _roleProperties.Add(ResourceStrings.RolePropertyKey5(), ResourceStrings.RolePropertyValue5())
            _roleProperties.Add(ResourceStrings.RolePropertyKey6(), ResourceStrings.RolePropertyValue6())
            _roleProperties.Add(ResourceStrings.RolePropertyKey7(), ResourceStrings.RolePropertyValue7())
            _roleProperties.Add(ResourceStrings.RolePropertyKey8(), ResourceStrings.RolePropertyValue8())
            _roleProperties.Add(ResourceStrings.RolePropertyKey9(), ResourceStrings.RolePropertyValue9())
            _roleProperties.Add(ResourceStrings.RolePropertyKey10(), ResourceStrings.RolePropertyValue10())
            _roleProperties.Add(ResourceStrings.RolePropertyKey11(), ResourceStrings.RolePropertyValue11())
            _roleProperties.Add(ResourceStrings.RolePropertyKey12(), ResourceStrings.RolePropertyValue12())
        End Sub

#Region "Public members"

        ''' <summary>
        ''' Returns the top web, computed on first use and cached in _childManager.
        ''' </summary>
        Public ReadOnly Property Root As SharePointWeb
            Get
                ' If FindRoot returns Nothing, the cache stays empty and the lookup runs again on
                ' the next access.
                If _childManager Is Nothing Then
                    _childManager = FindRoot(Me)
                End If
                Return _childManager
            End Get
        End Property

        ''' <summary>
        ''' Finds the top-level web. When the access mode is 2 or above, the root web is requested
        ''' from ModernCollector for this instance's SiteUrl, and the web argument is not used;
        ''' otherwise the RootWeb links are followed upward from web.
        ''' </summary>
        Public Function FindRoot(ByVal web As SharePointWeb) As SharePointWeb

            Dim parentWeb As SharePointWeb = Nothing
            Dim rootWeb As SharePointWeb = Nothing

            Try
                If CInt(Version.AccessMode) >= 2 Then
                    ' If the collector returns an object that is not a SharePointWeb, CType
                    ' throws, the exception is logged, and Nothing is returned.
                    rootWeb = CType(SiteHelper.ModernCollector.GetRootWeb(SiteUrl), SharePointWeb)
                Else
                    ' Each web is treated as the root until its RootWeb is found. For example, if
                    ' A.RootWeb is B and B.RootWeb is Nothing, then FindRoot(A) calls FindRoot(B),
                    ' which returns B.
                    rootWeb = web
                    parentWeb = web.RootWeb
                    If parentWeb IsNot Nothing Then
                        ' Each recursive call has its own Try, so a failure higher up the chain is
                        ' logged there and returns the last web that call had reached.
                        rootWeb = FindRoot(parentWeb)
                    Else
                        Return rootWeb
                    End If
                End If
            Catch ex As Exception
                ' A failure is logged and the method falls through to return whatever rootWeb
                ' holds at that point.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FindRootFailedMessage(), ex.Message)
            End Try

            Return rootWeb
        End Function

        ''' <summary>
        ''' Returns the titles of the site templates that are not hidden, using ListTotal as the
        ''' language identifier for the template request.
        ''' </summary>
        Public Function GetTemplateNames() As List(Of String)

            Dim factory As New Sites
            Dim templates As Template() = Nothing
            Dim resultingTemplates As New List(Of String)
            Dim lcid As UInteger

            ' Client object model path, used when the access mode is 2 or above. It always returns
            ' from inside this block, so the SOAP code below only runs for lower modes.
            If CInt(Version.AccessMode) >= 2 Then
                Try
                    Try
                        ' When ListTotal is zero or less, _languageId is set to 1033, but the
                        ' template request below still passes ListTotal and not _languageId.
                        If ListTotal <= 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesDefaultLanguageMessage(), _languageId, SiteUrl)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesDefaultLanguageMessage(), ListTotal)
                            _languageId = 1033
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesLanguageMessage(), _languageId, SiteUrl)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesLanguageMessage(), ListTotal)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.LanguageCheckFailedMessage(), ex.Message)
                    End Try

                    ' The client context is disposed when the Using block ends, including when the
                    ' query throws.
                    Using client As ClientContext = SiteHelper.GetClientContext(SiteUrl)
                        Dim clientweb As Microsoft.SharePoint.Client.Web = client.Web
                        ' The second argument, False, leaves templates from other languages out of
                        ' the collection.
                        Dim webtemplates As WebTemplateCollection = clientweb.GetAvailableWebTemplates(CUInt(ListTotal), False)
                        client.Load(webtemplates)
                        ' The template collection is filled only by ExecuteQuery; reading it
                        ' before Load and ExecuteQuery would fail.
                        client.ExecuteQuery()
                        For Each webtemplate As Microsoft.SharePoint.Client.WebTemplate In webtemplates
                            ' Hidden templates are skipped, so the list holds only titles a user
                            ' could choose.
                            If Not webtemplate.IsHidden Then
                                resultingTemplates.Add(webtemplate.Title)
                            End If
                        Next
                    End Using

                    Return resultingTemplates
                Catch ex As Exception
                    ' On failure the exception is logged, and the list that follows may already
                    ' hold titles added before the error.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesRetrievalFailedMessage(), ListTotal, ex.Message)
                End Try
                Return resultingTemplates
            End If

            Try
                ' Setting the URL of the web service
                factory.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.Site)
                ' The credentials and authentication must be applied before GetSiteTemplates,
                ' which is the first call made to the service.
                factory.Credentials = SiteHelper.Credentials
                SiteHelper.ApplySoapAuthentication(factory, SiteUrl)

                Try
                    If ListTotal <= 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesDefaultLanguageMessage(), _languageId, SiteUrl)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesDefaultLanguageMessage(), ListTotal)
                        _languageId = 1033
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesLanguageMessage(), _languageId, SiteUrl)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesLanguageMessage(), ListTotal)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.LanguageCheckFailedMessage(), ex.Message)
                End Try

                ' GetSiteTemplates fills templates through its ByRef argument. The returned
                ' identifier is kept in lcid, but nothing here reads it.
                lcid = factory.GetSiteTemplates(CUInt(ListTotal), templates)

                ' A missing or empty array causes a second request with the fixed English
                ' identifier.
                If Not templates Is Nothing AndAlso templates.Length > 0 Then
                    For Each template As Template In templates
                        If Not template.IsHidden Then
                            resultingTemplates.Add(template.Title)
                        End If
                    Next
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesFallbackMessage(), ListTotal, SiteUrl)
                    ' This retry assumes the service fills templates; if it comes back as Nothing,
                    ' the loop below throws and the catch logs the error.
                    lcid = factory.GetSiteTemplates(1033, templates)  '1033 - Language identifier - English US

                    For Each template As Template In templates
                        If Not template.IsHidden Then
                            resultingTemplates.Add(template.Title)
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Failures on the SOAP path are logged twice, first with ListTotal and then with
                ' the exception message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesRetrievalFailedMessage(), ListTotal)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateNamesFailedMessage(), ex.Message)

                Try
                    ' For a SoapException, the text of the fault detail is also logged, because it
                    ' usually holds more than the message does.
                    If Not ex Is Nothing AndAlso TypeOf ex Is System.Web.Services.Protocols.SoapException Then
                        Dim soapex As System.Web.Services.Protocols.SoapException = CType(ex, System.Web.Services.Protocols.SoapException)
                        ' Detail can be Nothing, in which case reading InnerText throws into the
                        ' inner catch, which only logs.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.SoapFaultDetailsMessage(), ex.Message, soapex.Detail.InnerText)
                    End If
                Catch cex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.SoapFaultLogFailedMessage(), cex.Message)
                End Try
            End Try

            ' Returns the titles gathered on the SOAP path, or an empty list if it failed before
            ' adding any.
            Return resultingTemplates
        End Function

        ''' <summary>
        ''' Works like GetTemplateNames, but each visible template becomes a SiteTemplateInfo
        ''' holding its name, title and description instead of just its title.
        ''' </summary>
        Public Function GetTemplateDetails() As List(Of SiteTemplateInfo)

            Dim factory As New Sites
            Dim templates As Template() = Nothing
            Dim resultingTemplates As New List(Of SiteTemplateInfo)
            Dim lcid As UInteger

            ' Client object model path, used when the access mode is 2 or above; it returns from
            ' inside this block whether it succeeds or fails.
            If CInt(Version.AccessMode) >= 2 Then
                Try
                    Try
                        If ListTotal <= 0 Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesDefaultLanguageMessage(), _languageId, SiteUrl)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesDefaultLanguageMessage(), ListTotal)
                            _languageId = 1033
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesLanguageMessage(), _languageId, SiteUrl)
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesLanguageMessage(), ListTotal)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.LanguageCheckFailedMessage(), ex.Message)
                    End Try

                    Using client As ClientContext = SiteHelper.GetClientContext(SiteUrl)
                        Dim clientweb As Microsoft.SharePoint.Client.Web = client.Web
                        ' The same request as in GetTemplateNames: ListTotal is the language
                        ' identifier, and templates from other languages are excluded.
                        Dim webtemplates As WebTemplateCollection = clientweb.GetAvailableWebTemplates(CUInt(ListTotal), False)
                        client.Load(webtemplates)
                        client.ExecuteQuery()
                        For Each webtemplate As Microsoft.SharePoint.Client.WebTemplate In webtemplates
                            If Not webtemplate.IsHidden Then
                                ' The internal Name is stored along with the title, so a caller
                                ' can show the title and still have the name that identifies the
                                ' template.
                                resultingTemplates.Add(New SiteTemplateInfo(webtemplate.Name, webtemplate.Title, webtemplate.Description))
                            End If
                        Next
                    End Using

                    Return resultingTemplates
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplatesRetrievalFailedMessage(), ListTotal, ex.Message)
                End Try
                ' Reached only after a logged failure, so the caller may get a partial or empty
                ' list.
                Return resultingTemplates
            End If

            Try
                ' Setting the URL of the web service
                factory.Url = SharePointConnection.BuildServiceUrl(SiteUrl, SharePointConnection.ManagementType.Site)
                ' Credentials and authentication are set before the first call to the service.
                factory.Credentials = SiteHelper.Credentials
                SiteHelper.ApplySoapAuthentication(factory, SiteUrl)

                Try
                    If ListTotal <= 0 Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateDetailsDefaultLanguageMessage(), _languageId, SiteUrl)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateDetailsDefaultLanguageMessage(), ListTotal)
                        _languageId = 1033
                    Else
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateDetailsLanguageMessage(), _languageId, SiteUrl)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateDetailsLanguageMessage(), ListTotal)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.LanguageCheckFailedMessage(), ex.Message)
                End Try

                ' The first attempt uses ListTotal as the language; an empty or missing result
                ' triggers the English retry below.
                lcid = factory.GetSiteTemplates(CUInt(ListTotal), templates)

                If Not templates Is Nothing AndAlso templates.Length > 0 Then
                    For Each template As Template In templates
                        If Not template.IsHidden Then
                            resultingTemplates.Add(New SiteTemplateInfo(template.Name, template.Title, template.Description))
                        End If
                    Next
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateDetailsFallbackMessage(), ListTotal, SiteUrl)
                    ' Retries with the fixed English identifier; if this returns Nothing as well,
                    ' the loop throws and the error is logged by the catch.
                    lcid = factory.GetSiteTemplates(1033, templates)  '1033 - Language identifier - English US

                    For Each template As Template In templates
                        If Not template.IsHidden Then
                            resultingTemplates.Add(New SiteTemplateInfo(template.Name, template.Title, template.Description))
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Unlike GetTemplateNames, this catch logs only the exception message before
                ' checking for a SOAP fault.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateDetailsFailedMessage(), ex.Message)

                ' Logging the fault detail is guarded by its own Try, so a SoapException whose
                ' Detail is Nothing cannot escape from the catch.
                Try
                    If Not ex Is Nothing AndAlso TypeOf ex Is System.Web.Services.Protocols.SoapException Then
                        Dim soapex As System.Web.Services.Protocols.SoapException = CType(ex, System.Web.Services.Protocols.SoapException)
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateDetailsSoapFaultMessage(), ex.Message, soapex.Detail.InnerText)
                    End If
                Catch cex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.TemplateDetailsSoapLogFailedMessage(), cex.Message)
                End Try
            End Try

            ' Returns the details gathered on the SOAP path, or an empty list if it failed early.
            Return resultingTemplates
        End Function

#End Region

    End Class

End Namespace
