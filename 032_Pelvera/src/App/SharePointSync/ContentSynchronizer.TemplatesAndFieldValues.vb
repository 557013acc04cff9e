' Copies a content type's template files from a path under a list's root folder, named after that
' content type, into a target folder, and sets column values on each uploaded item.
' UploadTemplateFiles drives the work. It parses the content type's schema XML once and asks
' ParseFirstBooleanAttribute whether destination paths include the content type name. It takes the
' file nodes from GetFieldElements, builds column values through BuildFieldValueMap and copies
' each file's bytes with ReadStreamToBytes. FindContentTypeIdsByParentName separately matches
' content types against parent IDs read from a list schema, and every method shares the caller's
' ClientContext.
#Region "Imports"

Imports Pelvera.Windows.Application.Logging
Imports Microsoft.SharePoint.Client

#End Region

Namespace App.SharePointSync

    Partial Public Class ContentSynchronizer
        ''' <summary>
        ''' Function to get the ids of the content types whose parent is listed in the schema xml.
        ''' </summary>
        ''' <param name="strSchemaXml">It specifies list schema xml.</param>
        ''' <param name="lstContentTypes"> It specifies sorted content types
        ''' </param>
        ''' <param name="clientContext">It specifies client context value</param>
        Private Function FindContentTypeIdsByParentName(ByVal strSchemaXml As String, ByVal lstContentTypes As ContentTypeCollection, ByVal clientContext As ClientContext) As List(Of ContentTypeId)
            ' Stays empty when the XML cannot be parsed or lists no values, because the outer
            ' Catch only logs and the list is still returned.
            Dim lstContentTypeId As New Generic.List(Of ContentTypeId)
            Try
                Dim mXname As XNamespace = SharePointDefinition.ResourceStrings.eru()
                Dim xmldoc As XDocument = XDocument.Parse(strSchemaXml)
                ' Each selected attribute value is compared below with the string form of a
                ' content type's parent ID, so the schema must store IDs in that same text form.
                Dim folderList As List(Of String) = (From xAttb In xmldoc.Descendants().Elements(SharePointDefinition.ResourceStrings.erc()).Elements(SharePointDefinition.ResourceStrings.erd()).Elements(mXname + SharePointDefinition.ResourceStrings.erv()).Elements(SharePointDefinition.ResourceStrings.erw()).Attributes(SharePointDefinition.ResourceStrings.erl()) Select xAttb.Value).ToList
                If folderList IsNot Nothing AndAlso folderList.Count > 0 Then
                    ' Results follow schema order first, then collection order, and a value listed
                    ' twice adds its matching IDs twice; lstContentTypes must already be loaded by
                    ' the caller, because it is enumerated before any query here.
                    For Each s As String In folderList
                        For Each ct As ContentType In lstContentTypes
                            Try
                                ' Each content type costs its own round trip. A failed load is
                                ' caught inside the inner loop, so one bad entry is logged and the
                                ' rest are still checked.
                                clientContext.Load(ct.Parent, Function(p) p.Id)
                                clientContext.ExecuteQuery()
                                If ct.Parent.Id.ToString() = s Then
                                    lstContentTypeId.Add(ct.Id)
                                End If
                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.ery(), SharePointDefinition.ResourceStrings.erz(), ex.Message)
                            End Try
                        Next
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.ery(), ex.Message)
            End Try
            Return lstContentTypeId
        End Function

        ''' <summary>
        ''' Function to add file in to sharePoint document library.
        ''' </summary>
        ''' <param name="DefaultContentType">It specifies default content type.</param>
        ''' <param name="strTargetFolderServerRelativeURL">It specifies targetFolder ServerRelativeURL</param>
        ''' <param name="strFileName">It specifies list of file Name</param>
        ''' <param name="lstColumnMapping">It specifies column Mapping values</param>
        ''' <param name="oList">It specifies sharepoint list object</param>
        ''' <param name="tWeb">It specifies target web</param>
        ''' <param name="clientContext">It specifies client context value</param>
        Private Sub UploadTemplateFiles(ByVal DefaultContentType As ContentType,
                       ByVal strTargetFolderServerRelativeURL As String,
                       ByVal strFileName As String,
                       ByVal lstColumnMapping As Dictionary(Of String, String),
                       ByVal oList As List,
                       ByVal tWeb As Web,
                       ByVal clientContext As ClientContext)

            Dim isRelativePath As Boolean
            Dim strRelativePath As String = String.Empty
            Dim strFinalPath As String = String.Empty
            Dim fileToBeUploaded As Microsoft.SharePoint.Client.File = Nothing
            Dim filesToBeUploaded As FileCollection
            Dim fileCreationInfo As FileCreationInformation = Nothing
            Try
                Dim fldcol As FieldCollection = Nothing
                fldcol = oList.Fields
                ' Fields, the root folder URL and the title are fetched in one round trip, because
                ' BuildFieldValueMap and the source path both need them before any file is
                ' touched.
                clientContext.Load(fldcol)
                clientContext.Load(oList, Function(n) n.RootFolder.ServerRelativeUrl, Function(n) n.Title)
                clientContext.ExecuteQuery()
                ' The source path is the list root folder, a separator and the default content
                ' type's name; each template's file name is appended to it in the loop.
                Dim strSourceSiteUrl As String = oList.RootFolder.ServerRelativeUrl & SharePointDefinition.ResourceStrings.ero() & DefaultContentType.Name
                Dim doc As XDocument = XDocument.Parse(DefaultContentType.SchemaXml)
                ' Decides for the whole call which branch below builds every destination path.
                isRelativePath = ParseFirstBooleanAttribute(doc)
                ' GetFieldElements returns a deferred query over doc, so the nodes are only read
                ' when the loop below enumerates them.
                Dim lstFields = GetFieldElements(doc)

                ' Computed once and applied to every uploaded item, so all files from this content
                ' type receive the same mapped column values.
                Dim lstPropertyDict As Dictionary(Of String, String) = BuildFieldValueMap(doc, lstColumnMapping, fldcol, clientContext)
                Dim TargetFolder As Folder

                ' The folder's Files collection must be loaded before Add can be queued against
                ' it; a missing folder fails here and ends the whole call through the outer Catch.
                TargetFolder = tWeb.GetFolderByServerRelativeUrl(strTargetFolderServerRelativeURL)
                clientContext.ExecuteQuery()
                filesToBeUploaded = TargetFolder.Files
                clientContext.Load(filesToBeUploaded)
                clientContext.ExecuteQuery()
                For Each fileNode As XElement In lstFields
                    Try
                        ' When true, the destination path also includes the content type name
                        ' between the target folder and the file name, e.g. target folder,
                        ' separator, content type name, separator, file name.
                        If isRelativePath Then
                            strFinalPath = SharePointDefinition.ResourceStrings.Ψ() & strTargetFolderServerRelativeURL & SharePointDefinition.ResourceStrings.Ψ() & DefaultContentType.Name & SharePointDefinition.ResourceStrings.erp() & fileNode.Attribute(SharePointDefinition.ResourceStrings.erq()).Value
                            strRelativePath = strFileName & SharePointDefinition.ResourceStrings.erp() & fileNode.Attribute(SharePointDefinition.ResourceStrings.erq()).Value
                        Else
                            strFinalPath = SharePointDefinition.ResourceStrings.Ψ() & strTargetFolderServerRelativeURL & SharePointDefinition.ResourceStrings.Ψ() & fileNode.Attribute(SharePointDefinition.ResourceStrings.erq()).Value
                            strRelativePath = fileNode.Attribute(SharePointDefinition.ResourceStrings.erq()).Value
                        End If
                        fileCreationInfo = New FileCreationInformation
                        ' The bytes are copied out inside the Using block, because disposing the
                        ' FileInformation ends access to its stream.
                        Using fileInfo As FileInformation = Microsoft.SharePoint.Client.File.OpenBinaryDirect(clientContext, strSourceSiteUrl & SharePointDefinition.ResourceStrings.Ψ() & fileNode.Attribute(SharePointDefinition.ResourceStrings.erq()).Value)
                            fileCreationInfo.Content = ReadStreamToBytes(fileInfo.Stream)
                            fileCreationInfo.Url = strFinalPath
                        End Using

                        fileToBeUploaded = filesToBeUploaded.Add(fileCreationInfo)
                        clientContext.Load(fileToBeUploaded)

                        ' The new file's list item proxy can be written before the file exists on
                        ' the server. The add, the loads and the field updates all go out together
                        ' in the one ExecuteQuery below.
                        Dim listItem As ListItem = fileToBeUploaded.ListItemAllFields
                        clientContext.Load(listItem)
                        ' The first column comes from the node's own attribute. A mapped value
                        ' with the same internal name, written by the loop afterwards, replaces
                        ' it.
                        listItem.Item(SharePointDefinition.ResourceStrings.eqq()) = fileNode.Attribute(SharePointDefinition.ResourceStrings.err()).Value
                        For Each _Key As KeyValuePair(Of String, String) In lstPropertyDict
                            listItem.Item(_Key.Key) = _Key.Value
                        Next
                        listItem.Update()
                        clientContext.ExecuteQuery()
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.ers(), SharePointDefinition.ResourceStrings.ert(), ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.ers(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' To Get the field property
        ''' </summary>
        ''' <param name="strSchemaXml">specified value</param>
        ''' <param name="lstColumnMapping">source document column with destination content type. </param>
        '''  <param name="oFields">list field value </param>
        ''' <param name="clientContext">Client context.</param>
        Private Function BuildFieldValueMap(ByVal strSchemaXml As XDocument, ByVal lstColumnMapping As Dictionary(Of String, String), ByVal oFields As FieldCollection, ByVal clientContext As ClientContext) As Dictionary(Of String, String)
            ' Entries are keyed by the list field's internal name and hold the mapped value looked
            ' up by that field's title. For example, a field titled "Region" whose mapping has
            ' "Region" → "North" gives InternalName → "North".
            Dim oField As Field = Nothing
            Dim mXname As XNamespace = SharePointDefinition.ResourceStrings.eri()
            Dim lstFileProperty As New Dictionary(Of String, String)
            Try
                Dim fieldList = (From xAttb In strSchemaXml.Descendants().Elements(SharePointDefinition.ResourceStrings.erc()).Elements(SharePointDefinition.ResourceStrings.erd()).Elements(mXname + SharePointDefinition.ResourceStrings.erj()).Elements(SharePointDefinition.ResourceStrings.erk()).Attributes(SharePointDefinition.ResourceStrings.erl()) Select xAttb.Value).ToList()
                If fieldList IsNot Nothing AndAlso fieldList.Count > 0 Then
                    For Each fieldName As String In fieldList
                        Try
                            ' A value that is not a valid GUID makes the Guid constructor throw. A
                            ' GUID not present in the list makes ExecuteQuery throw. Both are
                            ' caught per entry and the remaining IDs are still processed.
                            oField = oFields.GetById(New Guid(fieldName))
                            clientContext.Load(oField)
                            clientContext.ExecuteQuery()
                            ' Matching is by display title, so a field whose title is absent from
                            ' lstColumnMapping is skipped silently.
                            If oField IsNot Nothing AndAlso lstColumnMapping.ContainsKey(oField.Title) Then
                                ' Dictionary.Add throws if two IDs resolve to the same internal
                                ' name. The inner Catch then logs the error, and the first value
                                ' found is kept.
                                lstFileProperty.Add(oField.InternalName, lstColumnMapping.Item(oField.Title))
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.erm(), SharePointDefinition.ResourceStrings.ern(), ex.Message)
                        End Try
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.erm(), ex.Message)
            End Try
            Return lstFileProperty
        End Function

        ''' <summary>
        ''' To check relative path is ex/not.
        ''' </summary>
        ''' <param name="xDoc">Define the xml object.</param>
        ''' <returns>return blenableFileSave</returns>
        Private Function ParseFirstBooleanAttribute(ByVal xDoc As XDocument) As Boolean
            Dim mXname As XNamespace = SharePointDefinition.ResourceStrings.erb()
            Dim blenableFileSave As Boolean = False
            Try
                ' Only the first matching attribute in document order is used; FirstOrDefault
                ' yields Nothing when none exists.
                Dim isRelativePath = (From xAttb In xDoc.Descendants().Elements(SharePointDefinition.ResourceStrings.erc()).Elements(SharePointDefinition.ResourceStrings.erd()).Elements(mXname + SharePointDefinition.ResourceStrings.ere()).Attributes(SharePointDefinition.ResourceStrings.erg()) Select xAttb.Value).FirstOrDefault()

                ' TryParse accepts "true" or "false" in any letter case. Nothing or any other text
                ' leaves the result False, so such schemas take the non-relative branch.
                Boolean.TryParse(isRelativePath, blenableFileSave)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.erh(), ex.Message)

            End Try
            Return blenableFileSave
        End Function

        ''' <summary>
        ''' To Get the Field nodes.
        ''' </summary>
        ''' <param name="xDoc">Specified Xdocument</param>
        Private Function GetFieldElements(ByVal xDoc As XDocument) As IEnumerable(Of XElement)
            Dim mXname As XNamespace = SharePointDefinition.ResourceStrings.erb()
            ' The same element path is used by ParseFirstBooleanAttribute, which reads its flag
            ' from those parent elements while this method returns their child file nodes.
            Dim lstFields = From xEle In xDoc.Descendants().Elements(SharePointDefinition.ResourceStrings.erc()).Elements(SharePointDefinition.ResourceStrings.erd()).Elements(mXname + SharePointDefinition.ResourceStrings.ere()).Elements(SharePointDefinition.ResourceStrings.erf()) Select xEle
            Return lstFields
        End Function

        ''' <summary>
        ''' Function to Convert the StreamPath as Byte
        ''' </summary>
        ''' <param name="stream">Stream to read.</param>
        Private Function ReadStreamToBytes(ByVal stream As System.IO.Stream) As Byte()
            ' In Visual Basic the bound is the upper index, so the chunk buffer holds 32,769
            ' bytes.
            Dim bytes As Byte() = New Byte(32768) {}
            Dim result As Integer
            Using buffer As New System.IO.MemoryStream()
                Try
                    While True
                        ' Read may return fewer bytes than asked. A 70,000-byte stream read in
                        ' full chunks takes 32,769, 32,769 and 4,462 bytes, and then 0 ends the
                        ' loop.
                        result = stream.Read(bytes, 0, bytes.Length)

                        If result = 0 Then
                            Exit While
                        End If
                        buffer.Write(bytes, 0, result)
                    End While
                Catch ex As Exception
                    ' On a read error the failure is logged and rethrown, so the caller skips
                    ' this template instead of uploading a partial copy.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.ead(), SharePointDefinition.ResourceStrings.era(), ex.Message)
                    Throw
                End Try
                ' ToArray copies only the bytes written so far, so the result is exactly the
                ' stream's length, and an empty stream gives an empty array.
                Return buffer.ToArray()
            End Using
        End Function
    End Class
End Namespace
