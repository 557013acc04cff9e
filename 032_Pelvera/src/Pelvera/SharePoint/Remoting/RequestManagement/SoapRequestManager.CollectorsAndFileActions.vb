' Keeps track of list item collectors and wraps list and web service calls for one request
' manager, compiled only when SL5Ready is not defined. The collector half uses a current slot, a
' second slot, and a dictionary of suspended collectors keyed by CollectorID: SuspendCollect files
' the current collector under its ID, ResumeCollect makes it current again, and
' CleanupSuspendedCollector(s) dispose stored entries. Each remote method creates a fresh Lists or
' Webs client, points it at GetManagementUrl for the web, sets credentials, calls
' AssociateCredentialConfiguration, makes the call, and disposes the client in Finally. Most of
' them rethrow SoapException as RemotingException; other exceptions are logged and a default
' result is returned.
#If Not SL5Ready Then
Imports System.Data
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Text
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging
Imports System.Threading
Imports Pelvera.SharePoint.Remoting.Impersonation
Imports Pelvera.SharePoint.Remoting.Client
Namespace Pelvera.SharePoint.Remoting.RequestManagement
    Partial Public Class SoapRequestManager

#Region "Implementation of Collector"

#If False Then ' repeat of the declaration in SoapRequestManager.WebsAndAreas/.ViewsItemsAndFileVersions
        Private _manager As HttpRequestManager
#End If

#If False Then ' repeat of the declaration in SoapRequestManager.WebsAndAreas/.ViewsItemsAndFileVersions
        Private _currentCollector As ListItemCollector
#End If

        ''' <summary>
        ''' Second collector slot; in this file it is only read, by CancelCollect, which cancels it
        ''' together with _currentCollector.
        ''' </summary>
        Private _otherCollector As ListItemCollector

#If False Then ' repeat of the declaration in SoapRequestManager.WebsAndAreas/.ViewsItemsAndFileVersions
        Private _suspendedCollectors As Dictionary(Of Guid, ListItemCollector)
#End If

        ''' <summary>
        ''' Disposes and forgets one suspended collector by ID; an unknown ID is only logged. If
        ''' _suspendedCollectors is Nothing, ContainsKey throws and the outer Catch logs it, so
        ''' nothing changes and the caller sees no error.
        ''' </summary>
        Public Sub CleanupSuspendedCollector(ByVal collectorID As Guid)
            Try

                If (_suspendedCollectors.ContainsKey(collectorID)) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CleanupSuspendedCollectors", "Cleaning up collector: ", collectorID.ToString())
                    Dim currentCollector As ListItemCollector = _suspendedCollectors(collectorID)
                    ' The entry is removed before Dispose runs, so even if Dispose throws, _suspendedCollectors no
                    ' longer holds the collector. The outer Catch only logs the failure.
                    _suspendedCollectors.Remove(collectorID)
                    currentCollector.Dispose()
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CleanupSuspendedCollector", collectorID, "Not Found")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CleanupSuspendedCollector", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Does nothing when _suspendedCollectors is Nothing. After it runs, _suspendedCollectors is empty but still usable.
        ''' </summary>
        Public Sub CleanupSuspendedCollectors()
            Try

                If (_suspendedCollectors IsNot Nothing) Then
                    ' Each Dispose has its own Try, so one collector that throws does not stop the
                    ' others from being disposed.
                    For Each currentCollector As ListItemCollector In _suspendedCollectors.Values
                        Try
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CleanupSuspendedCollectors", "Cleaning up collector: ", currentCollector.CollectorID.ToString())
                            currentCollector.Dispose()
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CleanupSuspendedCollectors", "Inner Loop", ex.Message)
                        End Try
                    Next
                    ' Clear runs only after the loop because removing entries while For Each walks
                    ' Values would throw InvalidOperationException. Every entry is dropped,
                    ' including those whose Dispose failed.
                    _suspendedCollectors.Clear()
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CleanupSuspendedCollectors", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Cancels whichever of the two slots is set and leaves both fields assigned. Both calls
        ''' share one Try, so if the first collector's CancelCollect throws, the second is not
        ''' reached and the failure is only logged.
        ''' </summary>
        Friend Sub CancelCollect()
            Try

                If (_currentCollector IsNot Nothing) Then
                    _currentCollector.CancelCollect()
                End If

                If (_otherCollector IsNot Nothing) Then
                    _otherCollector.CancelCollect()
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "CancelCollect", ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' The returned ID is the key the caller later passes to ResumeCollect or
        ''' CleanupSuspendedCollector to reach the same collector object.
        ''' </summary>
        Friend Function SuspendCollect() As Guid
            ' New Guid() is Guid.Empty. That is returned when there is no current collector, when
            ' _suspendedCollectors is Nothing, or when an exception occurs.
            SuspendCollect = New Guid()
            Try

                If (_currentCollector IsNot Nothing AndAlso _suspendedCollectors IsNot Nothing) Then
                    SuspendCollect = _currentCollector.CollectorID
                    ' The guard keeps Add from throwing ArgumentException on a duplicate key.
                    ' Suspending the same collector twice returns the same ID and stores it once.
                    ' _currentCollector is left set.
                    If (Not _suspendedCollectors.ContainsKey(_currentCollector.CollectorID)) Then
                        _suspendedCollectors.Add(_currentCollector.CollectorID, _currentCollector)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "SuspendCollect", ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Any collector already in _currentCollector is replaced without being suspended,
        ''' cancelled or disposed here.
        ''' </summary>
        Friend Sub ResumeCollect(ByVal collectorID As Guid)
            Try

                ' If _suspendedCollectors is Nothing, the NullReferenceException is caught and logged and nothing
                ' changes.
                If (_suspendedCollectors.ContainsKey(collectorID)) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "ResumeCollect", collectorID, "Found")
                    ' Resuming does not remove the entry from _suspendedCollectors, so a later
                    ' CleanupSuspendedCollectors call still disposes this collector even while it
                    ' is current again in _currentCollector.
                    _currentCollector = _suspendedCollectors(collectorID)
                    ' _currentCollector is switched before the collector's own ResumeCollect runs,
                    ' so if that call throws, the field still points at the resumed collector.
                    _currentCollector.ResumeCollect()
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "ResumeCollect", collectorID, "Not Found")
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "ResumeCollect", collectorID, ex.Message)
            End Try

        End Sub

#End Region

        ''' <summary>
        ''' Fetches the version history of one list item as raw XML. The list GUID and item ID go to
        ''' GetVersionCollection as strings, so item 42 becomes "42". A SOAP fault is logged, waited
        ''' on, and rethrown as RemotingException. Any other failure is logged and waited on, and
        ''' the method returns Nothing.
        ''' </summary>
        Friend Function GetListItemVersionsXmlResult(webUrl As String, listID As Guid, itemID As Integer, viewFields As String) As XmlElement
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim results As XmlElement = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists

                lists.Url = HttpRequestManager.GetManagementUrl(
                    webUrl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Credentials
                Me._manager.AssociateCredentialConfiguration(lists, webUrl)

                results = CType(lists.GetVersionCollection(listID.ToString(), CStr(itemID), viewFields),
                                System.Xml.XmlElement)

            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "GetListItemVersionsXmlResult-soapexception",
                    soapEx.Message, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), webUrl, listID, itemID, viewFields)
                ' The calling thread blocks for 10000 ms, ten seconds, before the
                ' RemotingException leaves the method. The same wait appears on the non-SOAP path.
                Thread.Sleep(10000)
                Throw New RemotingException("GetListItemVersions failed", soapEx)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "GetListItemVersionsXmlResult",
                    ex.Message, webUrl, listID, itemID, viewFields)
                Thread.Sleep(10000)
            Finally
                ' Runs on success, on the plain failure path and after the rethrow, so the client
                ' is disposed in every case.
                If (lists IsNot Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If

            End Try
            Return results
        End Function

        ''' <summary>
        ''' Lists the content types of one list, then calls GetListContentType once per entry and
        ''' appends an SPContentType to contentTypes immediately. Entries added before a later
        ''' failure stay in the caller's list. The ByRef parameter is never reassigned, only added
        ''' to.
        ''' </summary>
        Friend Sub GetListContentTypes(ByVal web As SPWeb, ByVal listName As String,
            ByRef contentTypes As ArrayList)
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists

                lists.Url = HttpRequestManager.GetManagementUrl(
                    web.Url, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Me._manager.Credentials
                Me._manager.AssociateCredentialConfiguration(lists, web.Url)

                Dim results As XmlElement = CType(lists.GetListContentTypes(listName, "0x1"),
                    System.Xml.XmlElement)
                Dim errorCount As Integer = 0

                ' For Each casts each child node of results to XmlElement. A missing Name or ID
                ' attribute makes .Value throw NullReferenceException. That exception, or a failed
                ' cast, lands in the outer Catch and ends the whole loop, not just the current
                ' entry.
                For Each ct As XmlElement In results
                    Dim contentTypeName As String = ct.Attributes("Name").Value
                    Dim contentTypeID As String = ct.Attributes("ID").Value

                    Try
                        Dim contentTypeDetails As XmlElement = CType(lists.GetListContentType(listName.ToString(), contentTypeID),
                            System.Xml.XmlElement)
                        contentTypes.Add(New SPContentType(contentTypeName, contentTypeID, contentTypeDetails, web))
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            "SoapRequestManager",
                            "GetListContentTypes (details)",
                            ex.Message)
                        ' Only the first four detail failures sleep, because errorCount goes
                        ' 0→1→2→3→4 and the test fails at 4. That adds at most 40 seconds of
                        ' waiting. Later failures are logged without delay.
                        If (errorCount <= 3) Then
                            Thread.Sleep(10000)
                            errorCount = errorCount + 1
                        End If
                    End Try
                Next

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "GetListContentTypes",
                    ex.Message)
                ' An outer failure is logged and waited on, then the Sub returns normally.
                ' contentTypes keeps whatever was added before the failure.
                Thread.Sleep(10000)
            Finally
                If (lists IsNot Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If

            End Try
        End Sub

        ''' <summary>
        ''' Builds the web's content types in two forms. ctXml receives a block of detail XML, and
        ''' contentTypes is appended with SPContentType objects. Each object also receives the
        ''' shared element r.
        ''' </summary>
        Friend Sub GetWebContentTypes(web As SPWeb, ByRef ctXml As StringBuilder, ByRef contentTypes As ArrayList)

            Dim ctRootElement As XElement = New XElement(XName.Get("ContentTypes", ""))
            ctRootElement.Add("")
            ' r is the same object as ctRootElement. Because SPContentType objects created early
            ' in the loop hold that reference, they also see the summaries that later iterations
            ' add.
            Dim r As XElement = ctRootElement
            Dim webs As Pelvera.SharePoint.Remoting.WebManagement.Webs = Nothing

            Try
                webs = New Pelvera.SharePoint.Remoting.WebManagement.Webs

                webs.Url = HttpRequestManager.GetManagementUrl(
                    web.Url, HttpRequestManager.SPWebServiceManagementName.Web)
                webs.Credentials = Me._manager.Credentials
                Me._manager.AssociateCredentialConfiguration(webs, web.Url)

                Dim results As XmlElement = CType(webs.GetContentTypes(), System.Xml.XmlElement)
                ' ctXml and contentTypes are updated only after the whole loop completes. If
                ' GetContentTypes or the loop throws, the caller's ctXml and contentTypes are
                ' left as they were.
                Dim newCtXml As StringBuilder = New StringBuilder()
                Dim newContentTypes As ArrayList = New ArrayList()
                newCtXml.AppendLine("<ContentTypes>")
                For Each ct As XmlElement In results
                    Dim contentTypeName As String = ct.Attributes("Name").Value
                    Dim contentTypeID As String = ct.Attributes("ID").Value

                    Try
                        Dim contentTypeDetails As XmlElement = CType(webs.GetContentType(contentTypeID),
                            System.Xml.XmlElement)
                        newContentTypes.Add(New SPContentType(contentTypeName, contentTypeID, contentTypeDetails, r, web))
                        ' Lines are added with AppendLine. For two content types, the result is
                        ' the "<ContentTypes>" line, then each detail OuterXml on its own line,
                        ' then "</ContentTypes>".
                        newCtXml.AppendLine(contentTypeDetails.OuterXml)
                    Catch soapEx As SoapException
                        ' A per-item SOAP fault is logged with its detail text when present,
                        ' otherwise with its message. The loop then moves on. No sleep happens
                        ' here, and the entry is left out of newCtXml and newContentTypes.
                        If (soapEx.Detail IsNot Nothing) Then
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                "SoapRequestManager",
                                "GetWebContentTypes (details)-Soapex",
                                soapEx.Detail.InnerText)
                        Else
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                "SoapRequestManager",
                                "GetWebContentTypes (details)-Soapex - detail null",
                                soapEx.Message)
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            "SoapRequestManager",
                            "GetWebContentTypes (details)",
                            ex.Message)
                    End Try
                    ' This runs after the inner Try, so the summary of every entry is appended to
                    ' r, even one whose details call failed. XElement.Add with a string adds text
                    ' content, not parsed child elements.
                    r.Add(ct.OuterXml)
                Next
                newCtXml.AppendLine("</ContentTypes>")
                ctXml = newCtXml
                ' AddRange keeps the caller's existing entries. ctXml is replaced first, so if
                ' contentTypes is Nothing, ctXml has already changed when the
                ' NullReferenceException reaches the outer Catch.
                contentTypes.AddRange(newContentTypes)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "GetWebContentTypes",
                    ex.Message)
            Finally
                If (webs IsNot Nothing) Then
                    webs.Dispose()
                    webs = Nothing
                End If

            End Try

        End Sub

        ''' <summary>
        ''' Checks in the file at webUrl joined with fileUrl by a single slash, for example "site"
        ''' plus "Docs/a.txt" gives "site/Docs/a.txt", and "site/" gives the same. The method
        ''' returns the Boolean from CheckInFile, or False when a non-SOAP exception was logged.
        ''' </summary>
        Friend Function CheckIn(ByVal webUrl As String, ByVal fileUrl As String, ByVal comments As String,
            ByVal checkInType As CheckInType) As Boolean
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim result As Boolean = False
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists

                lists.Url = HttpRequestManager.GetManagementUrl(
                    webUrl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Credentials
                Me._manager.AssociateCredentialConfiguration(lists, webUrl)

                Dim checkinfileurl As String = String.Empty

                If webUrl.Trim().EndsWith("/") Then
                    checkinfileurl = webUrl + fileUrl
                Else
                    checkinfileurl = webUrl + "/" + fileUrl
                End If
                ' The enum is sent as its underlying integer text, so a CheckInType member whose
                ' value is 1 is passed as "1".
                result = lists.CheckInFile(checkinfileurl, comments, String.Format("{0}", CType(checkInType, Integer)))

            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "CheckIn",
                    soapEx.Message, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), webUrl, fileUrl, comments, checkInType)

                ' SOAP faults are rethrown with the fault detail (or the fault message when there
                ' is no detail) as the message. Any other exception is logged and the method
                ' returns False.
                Throw New RemotingException(If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), soapEx)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "CheckIn",
                    ex.Message, webUrl, fileUrl, comments, checkInType)
            Finally
                If (lists IsNot Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Checks out the file with the same URL joining as CheckIn. A SOAP fault is rethrown with
        ''' its detail text as the message. Any other exception is logged and the method returns
        ''' False.
        ''' </summary>
        Friend Function CheckOut(ByVal webUrl As String, ByVal fileUrl As String) As Boolean
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim result As Boolean = False
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists

                lists.Url = HttpRequestManager.GetManagementUrl(
                    webUrl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Credentials
                Me._manager.AssociateCredentialConfiguration(lists, webUrl)

                Dim checkoutfileUrl As String = String.Empty

                If webUrl.Trim().EndsWith("/") Then
                    checkoutfileUrl = webUrl + fileUrl
                Else
                    checkoutfileUrl = webUrl + "/" + fileUrl
                End If

                ' CStr(False) produces the string "False", and the third argument is Nothing.
                result = lists.CheckOutFile(checkoutfileUrl, CStr(False), Nothing)

            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "CheckOut",
                    soapEx.Message, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), webUrl, fileUrl)

                Throw New RemotingException(If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), soapEx)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "CheckOut",
                    ex.Message, webUrl, fileUrl)
            Finally
                If (lists IsNot Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Undoes a checkout with the same URL joining and the same error handling as CheckOut, and
        ''' returns the service's Boolean.
        ''' </summary>
        Friend Function UndoCheckOut(ByVal webUrl As String, ByVal fileUrl As String) As Boolean
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Dim result As Boolean = False
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists

                lists.Url = HttpRequestManager.GetManagementUrl(
                    webUrl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Credentials
                Me._manager.AssociateCredentialConfiguration(lists, webUrl)

                Dim undoCheckoutfileUrl As String = String.Empty

                If webUrl.Trim().EndsWith("/") Then
                    undoCheckoutfileUrl = webUrl + fileUrl
                Else
                    undoCheckoutfileUrl = webUrl + "/" + fileUrl
                End If

                result = lists.UndoCheckOut(undoCheckoutfileUrl)

            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "UndoCheckOut",
                    soapEx.Message, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), webUrl, fileUrl)

                Throw New RemotingException(If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), soapEx)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "UndoCheckOut",
                    ex.Message, webUrl, fileUrl)
            Finally
                If (lists IsNot Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Renames an item by sending one Update command, carrying the item ID and a new BaseName,
        ''' through this class's UpdateListItems. There is no Try here, so anything UpdateListItems
        ''' throws goes straight to the caller.
        ''' </summary>
        Friend Function Rename(ByVal weburl As String, ByVal newname As String,
            ByVal itemid As String, ByVal listid As String) As Boolean
            Dim renameMethod As New Schema.XMethodListItem
            renameMethod.Cmd = "Update"
            ' CInt("1") is 1, the ID of the single method in the batch.
            renameMethod.ID = CInt("1")
            renameMethod.Field.Add(New Schema.XFieldListItem("ID", itemid))
            renameMethod.Field.Add(New Schema.XFieldListItem("BaseName", newname))
            Dim Browse As Boolean
            Dim CORXMLDoc As XmlElement = UpdateListItems(weburl, String.Empty,
                listid.ToString(), String.Empty, renameMethod)
            ' The default indexer returns the first child element named ErrorText, or Nothing.
            ' Browse is True only when the first node of the response has no such child; otherwise
            ' it stays False and the error text is logged.
            If CORXMLDoc.FirstChild("ErrorText") Is Nothing Then
                Browse = True
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SoapRequestManager", "Rename", CORXMLDoc.FirstChild("ErrorText").InnerText)
            End If
            Return Browse
        End Function

        ''' <summary>
        ''' Returns the web's column definitions from the Webs client. A SOAP fault becomes a
        ''' RemotingException without the original as inner exception. Other failures are logged and
        ''' the method returns Nothing. Log entries here use the method name "CheckIn".
        ''' </summary>
        Friend Function GetWebColumns(ByVal webUrl As String) As XmlElement
            Dim web As Pelvera.SharePoint.Remoting.WebManagement.Webs = Nothing
            Dim result As XmlElement = Nothing

            Try
                web = New Pelvera.SharePoint.Remoting.WebManagement.Webs

                web.Url = HttpRequestManager.GetManagementUrl(
                    webUrl, HttpRequestManager.SPWebServiceManagementName.Web)
                web.Credentials = Credentials
                Me._manager.AssociateCredentialConfiguration(web, webUrl)

                result = CType(web.GetColumns(), System.Xml.XmlElement)
            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "CheckIn",
                    soapEx.Message, If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message), webUrl)

                Throw New RemotingException(If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "CheckIn",
                    ex.Message, webUrl)
            Finally
                If (web IsNot Nothing) Then
                    web.Dispose()
                    web = Nothing
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Turns each dictionary entry into an attribute on a List element, using the value's
        ''' ToString. For example, Title "Docs" and EnableVersioning True give &lt;List Title="Docs"
        ''' EnableVersioning="True" /&gt;. That element goes to UpdateList, and the ListProperties
        ''' child of the reply is returned.
        ''' </summary>
        Friend Function UpdateListProperties(ByVal webUrl As String, ByVal listId As String, ByVal propertiesToChange As Dictionary(Of String, Object)) As XmlNode
            Dim result As XmlNode = Nothing
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing
            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists

                lists.Url = HttpRequestManager.GetManagementUrl(
                    webUrl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Me._manager.Credentials
                Me._manager.AssociateCredentialConfiguration(lists, webUrl)

                Dim propertiesToUpdate As New XmlDocument()
                ' The element is created by the XmlDocument but never appended to it; only the
                ' standalone node is sent.
                Dim x As XmlNode = propertiesToUpdate.CreateNode(XmlNodeType.Element, "List", "")
                For Each k As KeyValuePair(Of String, Object) In propertiesToChange
                    Dim temp As XmlAttribute = CType(propertiesToUpdate.CreateNode(XmlNodeType.Attribute, k.Key, ""), XmlAttribute)
                    ' A Nothing value throws NullReferenceException here. The general Catch logs
                    ' it and the method returns Nothing without calling the service.
                    temp.Value = k.Value.ToString()
                    x.Attributes.Append(temp)
                Next
                Dim prop As XmlNode = lists.UpdateList(listId.ToString(), x, Nothing, Nothing, Nothing, Nothing)

                ' This takes the first child element named ListProperties, or Nothing when the
                ' reply has none.
                result = prop("ListProperties")
            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "UpdateListProperties",
                    If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
                Throw New RemotingException(If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "UpdateListProperties",
                    ex.Message)
            Finally
                If (lists IsNot Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If
            End Try
            Return result
        End Function


        ''' <summary>
        ''' Wraps the caller's method body in a Fields envelope. For example, "&lt;Field Name='X'
        ''' /&gt;" becomes &lt;Fields&gt;&lt;Method ID="1"&gt;&lt;Field Name='X'
        ''' /&gt;&lt;/Method&gt;&lt;/Fields&gt;. The result is True whenever UpdateList returns
        ''' without throwing, and the reply is not inspected.
        ''' </summary>
        Friend Function UpdateField(ByVal weburl As String, ByVal propertiesToChange As String, ByVal listid As String) As Boolean
            Dim Browse As Boolean = False
            Dim lists As Pelvera.SharePoint.Remoting.ListManagement.Lists = Nothing

            Try
                lists = New Pelvera.SharePoint.Remoting.ListManagement.Lists

                lists.Url = HttpRequestManager.GetManagementUrl(
                    weburl, HttpRequestManager.SPWebServiceManagementName.List)
                lists.Credentials = Me._manager.Credentials
                Me._manager.AssociateCredentialConfiguration(lists, weburl)

                Dim myFields As String = "<Fields><Method ID=""1"">" + propertiesToChange + "</Method></Fields>"

                Dim cop As New XmlDocument
                ' Only SoapException is caught in this method, so malformed propertiesToChange
                ' makes LoadXml throw XmlException. That exception reaches the caller after
                ' Finally disposes the client.
                cop.LoadXml(myFields)
                ' "./Fields" from the document node selects the root Fields element, which is
                ' passed as the fourth UpdateList argument.
                lists.UpdateList(listid, Nothing, Nothing, cop.SelectSingleNode("./Fields"), Nothing, "")
                Browse = True
            Catch soapEx As SoapException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "SoapRequestManager",
                    "UpdateField",
                    If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
                Throw New RemotingException(If(soapEx.Detail IsNot Nothing, soapEx.Detail.InnerText, soapEx.Message))
            Finally
                If (lists IsNot Nothing) Then
                    lists.Dispose()
                    lists = Nothing
                End If

            End Try
            Return Browse
        End Function


        ''' <summary>
        ''' Builds one Update command holding the item ID plus one field per key whose value is
        ''' neither Nothing nor empty. For example, Title "A", Note "" and id "7" send ID=7 and
        ''' Title=A only, so a field cannot be blanked through this method.
        ''' </summary>
        Friend Function UpdateListItem(ByVal webUrl As String, ByVal listId As String, ByVal fieldsToChange As System.Collections.Specialized.NameValueCollection, ByVal id As String) As XmlNode

            Dim prop As XmlNode = Nothing

            Dim fieldsToUpdate As New Schema.XMethodListItem
            fieldsToUpdate.Cmd = "Update"
            fieldsToUpdate.ID = CInt("1")
            fieldsToUpdate.Field.Add(New Schema.XFieldListItem("ID", id))

            Dim fieldsNames As System.Collections.IEnumerator = fieldsToChange.Keys.GetEnumerator()

            Try
                While fieldsNames.MoveNext()
                    Dim fieldInternalName As String = CStr(fieldsNames.Current)
                    If Not String.IsNullOrEmpty(fieldsToChange(fieldInternalName)) Then
                        ' The NameValueCollection indexer joins several values stored under one
                        ' key with commas, so such a key is sent as one comma-separated value.
                        fieldsToUpdate.Field.Add(New Schema.XFieldListItem(fieldInternalName, fieldsToChange(fieldInternalName)))
                    End If
                End While
            Finally
                ' The enumerator is disposed the way a For Each loop would do it, even if adding a
                ' field throws.
                If TypeOf fieldsNames Is IDisposable Then
                    CType(fieldsNames, IDisposable).Dispose()
                End If
            End Try

            ' There is no Try here, so exceptions from UpdateListItems reach the caller, and its
            ' reply is returned unchanged.
            prop = UpdateListItems(webUrl, "", listId, "", fieldsToUpdate)

            Return prop
        End Function

    End Class
End Namespace
#End If
