' Holds the version history of one list item as a collection of DocumentVersion objects and
' rewrites their property tables into display values. OnCollect fills the collection from collect
' results. LoadVersionsInParallel then fetches per-field version XML for the parent item and turns
' each row into a ChangeRecord in VersiondataList, noting in ProcessedFields the fields whose row
' count does not match the collected versions plus one. GroupVersionsByDate matches those records
' back to each version by creation time and sequence number, and replaces each version's
' Properties. The other Friend methods convert one kind of field at a time on the parent item's
' Properties and on each version's Properties, logging errors per field or per version and then
' carrying on.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Xml
Imports System.Collections
Imports System.Threading.Tasks
Imports System.Globalization
Imports System.Linq
Imports App.SharePointSync
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging
Imports _Text = Pelvera.Windows.Application.Text

Namespace SiteManagement

    ''' <summary>
    ''' Typed collection over CollectionBase, so InnerList is an ArrayList of DocumentVersion
    ''' objects. It also holds the per-field change records that the Friend methods build and read.
    ''' Callers need to run LoadVersionsInParallel before GroupVersionsByDate, because only
    ''' LoadVersionsInParallel creates VersiondataList.
    ''' </summary>
    Public Class ItemHistoryCollection
        Inherits CollectionBase
        Implements IItemCollection, IDisposable

        ''' <summary>
        ''' The list item whose history this is. Every URL, list, culture, time-zone and lookup
        ''' value used below is read through it.
        ''' </summary>
        Private mParentItem As ResourceLinkRewriter
        Private _disposed As Boolean = False
        ''' <summary>
        ''' Stays Nothing until LoadVersionsInParallel creates it. Both GetequenceHistory overloads
        ''' do nothing while it is Nothing. Each row of each fetched field history becomes one
        ''' ChangeRecord here, holding a key, a label, a sequence number and a timestamp.
        ''' </summary>
        Private VersiondataList As List(Of ChangeRecord)
        ''' <summary>
        ''' Internal names of fields whose history row count differed from the collected version
        ''' count plus one. GetVersionValuesByDate handles these fields separately when it picks
        ''' values for duplicate timestamps.
        ''' </summary>
        Private ProcessedFields As List(Of String) = New List(Of String)()
        ''' <summary>
        ''' Serialises the GetequenceHistory calls made from the Parallel.ForEach body. Those calls
        ''' add to VersiondataList and ProcessedFields, which are plain List(Of T) instances and are
        ''' not safe for concurrent Add.
        ''' </summary>
        Private _syncLockForAddItems As Object = New Object()

        ''' <summary>
        ''' Friend, so only code in this assembly creates a history. The collection starts empty,
        ''' and VersiondataList stays Nothing until LoadVersionsInParallel runs.
        ''' </summary>
        Friend Sub New(parentItem As ResourceLinkRewriter)
            mParentItem = parentItem
        End Sub

        ''' <summary>
        ''' Casts the ArrayList entry back to DocumentVersion. An index outside 0 to Count minus 1
        ''' throws ArgumentOutOfRangeException from the ArrayList.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As DocumentVersion
            Get
                Return CType(InnerList(index), DocumentVersion)
            End Get
        End Property

        Public ReadOnly Property ListGuid As Guid
            Get
                Return mParentItem.ParentList.ListId
            End Get
        End Property

        Public ReadOnly Property ServerRelativeUrl() As String
            Get
                ' Chooses the path by the context's major version. Any major version above 0
                ' returns RelativeFolderPath, and 0 or below returns ParentFolder.
                If CInt(mParentItem.ParentList.Context.Version.Major) > 0 Then
                    Return mParentItem.ParentList.RelativeFolderPath
                Else
                    Return mParentItem.ParentList.ParentFolder
                End If

            End Get
        End Property

        Public ReadOnly Property RelativeUrl As String
            Get
                Return mParentItem.SiteRelativeUrl
            End Get
        End Property

        Public ReadOnly Property ItemID As Integer
            Get
                Return mParentItem.ItemId
            End Get
        End Property

        Public ReadOnly Property Url As String
            Get
                Return mParentItem.Web.SiteUrl
            End Get
        End Property

        Public ReadOnly Property FolderUrl As String
            Get
                Return mParentItem.ParentList.RootUrl
            End Get
        End Property

        Public ReadOnly Property ListTemplate() As Integer
            Get
                Return mParentItem.ParentList.TemplateType
            End Get
        End Property

        Public ReadOnly Property FileUrl As String
            Get
                Dim relativePath As String
                ' mParentItem.FileUrl has to be an absolute URI. For a relative string, the Uri
                ' constructor throws UriFormatException, and nothing here catches it.
                Dim uriobj As Uri = New Uri(mParentItem.FileUrl)
                ' GetLeftPart(UriPartial.Authority) gives the scheme, host and any explicit port.
                ' Cutting that many characters off the front leaves the path and anything after
                ' it. For example, a 20-character scheme-and-authority prefix makes this
                ' Substring(20), which begins at the first path slash.
                relativePath = mParentItem.FileUrl.Substring(uriobj.GetLeftPart(UriPartial.Authority).Length)
                Return relativePath
            End Get
        End Property


        ''' <summary>
        ''' Collects the data.
        ''' </summary>
        ''' <param name="result">The result.</param>
        Public Sub OnCollect(result As CollectResult2) Implements IItemCollection.OnCollect

            ' The parameter is widened to Object and then narrowed to CollectResult. This cast
            ' sits outside the Try, so a CollectResult2 that is not a CollectResult throws
            ' InvalidCastException to the caller instead of being logged.
            Dim collected As CollectResult = CType(CObj(result), CollectResult)
            Try
                ' A result carries either an XML row or a document. The XML form takes precedence,
                ' and Document is used only when XmlObj is Nothing.
                If collected.XmlObj IsNot Nothing Then
                    ' Keeps an XML row only when it has the eef() attribute and that attribute's
                    ' value does not start with gwb(). Rows that fail this test are dropped
                    ' without any log entry.
                    If collected.XmlObj.HasAttribute(Resources2.MessageStrings.eef()) AndAlso Not collected.XmlObj.Attributes(Resources2.MessageStrings.eef()).Value.StartsWith(Resources2.MessageStrings.gwb()) Then
                        InnerList.Add(New DocumentVersion(collected.XmlObj, collected.SpQueryDocument, mParentItem))
                    End If
                Else
                    ' For document-based results the version is built from the document alone,
                    ' with no query document.
                    InnerList.Add(New DocumentVersion(collected.Document, mParentItem))
                End If
            Catch ex As Exception
                ' If a DocumentVersion constructor throws, that version is logged and left out,
                ' and collection goes on with the next result.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.fee(), ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Does nothing. Versions are added one at a time in OnCollect, so no count or closing step
        ''' is used.
        ''' </summary>
        Public Sub OnPrepareCollect(total As Integer) Implements IItemCollection.OnPrepareCollect
        End Sub

        Public Sub OnEndCollect() Implements IItemCollection.OnEndCollect
        End Sub

        ''' <summary>
        ''' Sets the display label of the ele() field on the parent item and on each collected
        ''' version, using that field's version history. The item id comes from the parent's ebn()
        ''' value, converted through ToString and CInt.
        ''' </summary>
        Friend Sub LoadVersionHistory()
            Dim fieldName As String
            Dim historyXml As XmlElement
            Dim web As SharePointWeb = Nothing
            fieldName = Resources2.MessageStrings.ele()
            historyXml = Nothing
            Try
                web = mParentItem.Web
                ' If the fetch fails, historyXml stays Nothing and the rest of the method is
                ' skipped, so no labels change.
                historyXml = web.Connection.DataFetcher.LoadVersionCollection(web.SiteUrl, mParentItem.ParentList.ListId, CInt(mParentItem(Resources2.MessageStrings.ebn()).ToString()), fieldName)
            Catch spEx As SharePointException
                ' SharePointException is logged with its inner exception's message. Other failures
                ' are logged with their own message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvf(), spEx.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvg(), ex.Message)
            End Try

            Dim versionTable As ItemHistory.FieldVersionDataTable = Nothing
            If historyXml IsNot Nothing Then
                Dim values As Hashtable = Nothing
                Try
                    ' A new table is created for this call, and the Finally block below disposes
                    ' it.
                    versionTable = New ItemHistory.FieldVersionDataTable()
                    ' The history rows go through the table overload of GetequenceHistory. That
                    ' overload appends ChangeRecords only when VersiondataList already exists.
                    GetequenceHistory(fieldName, historyXml, versionTable)
                    values = mParentItem.Properties
                    If values IsNot Nothing Then
                        Try
                            ' The parent item is looked up by the total number of history rows.
                            ' The versions below are looked up from 1 upward. For example, 5
                            ' history rows means the parent uses 5 while the collected versions
                            ' use 1, 2, 3 and so on.
                            Dim versionText As String = GetVersioNumber(historyXml.ChildNodes.Count, versionTable)
                            If Not String.IsNullOrEmpty(versionText) Then
                                ' CInt throws on a non-numeric version text. The inner Catch logs
                                ' that, so the version loop below still runs.
                                values.Item(fieldName) = mParentItem.ParentList.GetChoiceLabel(CInt(versionText))
                            End If
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvg(), Resources2.MessageStrings.gvh(), exp.Message, fieldName)
                        End Try

                    End If

                    ' Numbering starts at 1 and follows InnerList order.
                    Dim versionIndex As Integer = 1
                    For Each docVersion As DocumentVersion In InnerList
                        Try
                            values = docVersion.Properties
                            If values IsNot Nothing Then
                                Dim currentVersionText As String = GetVersioNumber(versionIndex, versionTable)
                                If Not String.IsNullOrEmpty(currentVersionText) Then
                                    values.Item(fieldName) = mParentItem.ParentList.GetChoiceLabel(CInt(currentVersionText))
                                End If
                                ' The counter advances only for versions that have a Properties
                                ' table. For example, with three versions where the second has
                                ' Nothing, the first uses 1 and the third uses 2.
                                versionIndex = versionIndex + 1
                            End If
                        Catch exp As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvg(), Resources2.MessageStrings.gvi(), exp.Message, fieldName)
                        End Try

                    Next

                Catch updtExc As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvg(), updtExc.Message, fieldName)
                Finally
                    ' Disposal sits in Finally, so the table is released even when a lookup
                    ' throws.
                    If versionTable IsNot Nothing Then
                        versionTable.Dispose()
                        versionTable = Nothing
                    End If
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Rewrites values of fields whose TypeName is dyw() or dyx(). It does this first on the
        ''' parent item's Properties and then on each collected version's Properties, keyed by the
        ''' field's RPC internal name.
        ''' </summary>
        Friend Sub ConvertFieldValues()
            Dim parentList As ListDefinition
            Dim isTarget As Boolean
            Dim internalName As String
            Dim web As SharePointWeb = Nothing
            internalName = String.Empty
            Dim siteUrl As String = String.Empty
            parentList = Nothing
            isTarget = False

            Try
                web = mParentItem.Web
                siteUrl = web.SiteUrl
                parentList = mParentItem.ParentList
                For Each fld As FieldDefinition In parentList.Fields

                    ' The flag is reset for each field, so a match on one field cannot carry over
                    ' to the next.
                    isTarget = False
                    Try
                        Select Case fld.TypeName
                            Case Resources2.MessageStrings.dyw(), Resources2.MessageStrings.dyx()
                                isTarget = True
                        End Select

                        ' The key comes from GetRpcInternalName(fld.Name), because the property
                        ' tables are keyed by that form and not by the display name.
                        internalName = _Text.RpcText.GetRpcInternalName(fld.Name)
                        If isTarget Then
                            Dim values As Hashtable = Nothing
                            Dim currentValue As String = Nothing
                            Dim newValue As String = Nothing

                            values = mParentItem.Properties

                            If values IsNot Nothing Then
                                ' A Hashtable returns Nothing for a missing key. CStr(Nothing)
                                ' stays Nothing, so fields missing from the table are left alone.
                                currentValue = CStr(values(internalName))
                                If currentValue IsNot Nothing Then
                                    ' dyx() values are rejoined with JoinRpcValues. The other
                                    ' matched type, dyw(), is converted by the field definition
                                    ' itself.
                                    If fld.TypeName = Resources2.MessageStrings.dyx() Then
                                        values.Item(internalName) = ResourceLinkRewriter.JoinRpcValues(currentValue)
                                    Else
                                        ' QueryListItemValue is given newValue. Whatever newValue
                                        ' holds after the call is stored, and that is Nothing if
                                        ' the call does not set it.
                                        fld.QueryListItemValue(currentValue, newValue)
                                        values.Item(internalName) = newValue
                                    End If
                                End If
                            End If

                            ' Applies the same conversion to each collected version. A failure on
                            ' one version is logged with gvi() and does not stop the others.
                            For Each docVersion As DocumentVersion In InnerList
                                Try
                                    values = docVersion.Properties
                                    If values IsNot Nothing Then
                                        ' Both locals are cleared for each version, so a value
                                        ' from the previous version can never be written into this
                                        ' one.
                                        currentValue = Nothing
                                        newValue = Nothing
                                        currentValue = CStr(values(internalName))
                                        If currentValue IsNot Nothing Then
                                            If fld.TypeName = Resources2.MessageStrings.dyx() Then
                                                values.Item(internalName) = ResourceLinkRewriter.JoinRpcValues(currentValue)
                                            Else
                                                fld.QueryListItemValue(currentValue, newValue)
                                                values.Item(internalName) = newValue
                                            End If
                                        End If
                                    End If
                                Catch exp As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhu(), Resources2.MessageStrings.gvi(), exp.Message, internalName)
                                End Try

                            Next
                        End If
                    Catch fieldEx As Exception
                        ' A failure outside the version loop, such as in name conversion or in the
                        ' parent item's value, skips this field and moves on to the next.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhx(), Resources2.MessageStrings.gvp(), fieldEx.Message, fld.InternalName)
                    End Try

                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhx(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Resolves values of Ί() and Ό() typed fields on the parent item and on each collected
        ''' version. Ό() values have their numeric tokens removed, and Ί() values go through the
        ''' web's account lookup.
        ''' </summary>
        Friend Sub ResolveLookupValues()
            Dim parentList As ListDefinition
            Dim isTarget As Boolean
            Dim internalName As String
            Dim web As SharePointWeb = Nothing
            internalName = String.Empty
            parentList = Nothing
            isTarget = False

            Try
                web = mParentItem.Web
                parentList = mParentItem.ParentList
                For Each fld As FieldDefinition In parentList.Fields

                    isTarget = False
                    Try
                        internalName = _Text.RpcText.GetRpcInternalName(fld.Name)
                        Select Case fld.TypeName
                            Case Resources2.MessageStrings.Ί(), Resources2.MessageStrings.Ό()
                                isTarget = True
                        End Select

                        If isTarget Then
                            Dim values As Hashtable = Nothing
                            Dim currentValue As String = Nothing

                            values = mParentItem.Properties

                            If values IsNot Nothing Then
                                currentValue = CStr(values(internalName))
                                If currentValue IsNot Nothing Then
                                    ' Ό() values pass through StripNumericTokens, which keeps only
                                    ' the non-integer tokens, each followed by env().
                                    If fld.TypeName = Resources2.MessageStrings.Ό() Then
                                        values.Item(internalName) = StripNumericTokens(currentValue)
                                    Else
                                        ' Ί() values are replaced by whatever
                                        ' web.LookupAccountName returns for the raw stored text.
                                        values.Item(internalName) = web.LookupAccountName(currentValue)
                                    End If
                                End If
                            End If

                            For Each docVersion As DocumentVersion In InnerList
                                Try
                                    values = docVersion.Properties
                                    If values IsNot Nothing Then
                                        currentValue = Nothing
                                        currentValue = CStr(values(internalName))
                                        If currentValue IsNot Nothing Then
                                            If fld.TypeName = Resources2.MessageStrings.Ό() Then
                                                values.Item(internalName) = StripNumericTokens(currentValue)
                                            Else
                                                values.Item(internalName) = web.LookupAccountName(currentValue)
                                            End If
                                        End If
                                    End If
                                Catch exp As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhu(), Resources2.MessageStrings.gvi(), exp.Message, internalName)
                                End Try

                            Next
                        End If
                    Catch fieldEx As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhu(), Resources2.MessageStrings.hhv(), fieldEx.Message, fld.InternalName)
                    End Try

                Next
            Catch spEx As SharePointException
                ' A SharePointException from the lookups escapes the per-field Try only when it is
                ' raised outside it, which means while reading Web or ParentList. It is logged
                ' with its inner message.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhw(), spEx.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhu(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' For each field whose TypeName is gve(), fetches that field's own version history. The
        ''' field value on the parent item and on each version is then replaced by the history entry
        ''' matched by edit date, with the version path using a prefix to decide on date formatting.
        ''' </summary>
        Friend Sub FormatAllVersionDates()
            Dim parentList As ListDefinition
            Dim itemIdText As String
            Dim listGuid As Guid
            Dim internalName As String
            Dim culture As CultureInfo
            Dim fetcher As ListCollector
            Dim historyXml As XmlElement
            Dim web As SharePointWeb = Nothing
            historyXml = Nothing
            internalName = String.Empty
            Dim siteUrl As String = String.Empty
            fetcher = Nothing
            parentList = Nothing
            listGuid = Guid.Empty
            itemIdText = String.Empty
            ' Invariant culture is only the starting value. It is replaced by the list's locale
            ' once the list is known, with user overrides turned off through the False argument.
            culture = CultureInfo.InvariantCulture
            Dim versionTable As ItemHistory.FieldVersionDataTable = Nothing

            Try
                web = mParentItem.Web
                siteUrl = web.SiteUrl
                fetcher = mParentItem.Web.Connection.DataFetcher
                parentList = mParentItem.ParentList
                listGuid = parentList.ListId
                itemIdText = mParentItem(Resources2.MessageStrings.ebn()).ToString()
                ' The list's LocaleId decides how the fjj() edit stamps and the history dates are
                ' parsed and formatted for the rest of the method.
                culture = New CultureInfo(parentList.LocaleId, False)
                For Each fld As FieldDefinition In parentList.Fields
                    historyXml = Nothing
                    internalName = _Text.RpcText.GetRpcInternalName(fld.Name)
                    Try
                        Select Case fld.TypeName
                            Case Resources2.MessageStrings.gve()
                                ' Only gve() fields trigger a fetch. For any other type historyXml
                                ' stays Nothing and the field is skipped.
                                historyXml = fetcher.LoadVersionCollection(siteUrl, listGuid, CInt(itemIdText), fld.Name)
                        End Select
                    Catch spFetchEx As SharePointException
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhp(), spFetchEx.InnerException.Message)
                    Catch fetchEx As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhq(), fetchEx.Message)
                    End Try

                    ' A failed or empty fetch leaves historyXml as Nothing, so no values change
                    ' for this field.
                    If historyXml IsNot Nothing Then
                        Dim values As Hashtable = Nothing
                        ' This starting value is replaced by TryParse or CDate before any use.
                        Dim editDate As DateTime = DateTime.Now
                        Try
                            Try
                                ' versionTable is declared outside the loop. It is rebuilt for
                                ' each field and set back to Nothing in Finally, so each field
                                ' starts with a fresh table.
                                versionTable = New ItemHistory.FieldVersionDataTable()
                                GetequenceHistory(fld.Name, historyXml, versionTable)
                                values = mParentItem.Properties
                                ' The edit stamp is parsed with the list culture. AssumeUniversal
                                ' treats a stamp with no offset as UTC, and AdjustToUniversal
                                ' returns the result as UTC, so the match uses the same time base
                                ' for every stamp. If parsing fails, the parent value is left
                                ' unchanged.
                                If values IsNot Nothing AndAlso values.ContainsKey(Resources2.MessageStrings.fjj()) AndAlso DateTime.TryParse(CStr(values(Resources2.MessageStrings.fjj())), culture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, editDate) Then
                                    ' False selects the guv() filter and guw() sort in
                                    ' GetVersioNumber. The first sorted row wins.
                                    Dim versionText As String = GetVersioNumber(editDate, versionTable, False)
                                    If versionText <> String.Empty Then
                                        ' When the field looks up into an eta() typed list, the
                                        ' stripped text is parsed as a date and re-rendered in the
                                        ' list culture. Other lookups keep the stripped text.
                                        Select Case fld.LookupList
                                            Case Resources2.MessageStrings.eta()
                                                Dim dateText As String = ResourceLinkRewriter.StripPrefix(versionText)
                                                Dim lookupDate As DateTime = DateParser.ParseDate(dateText, culture)
                                                values.Item(internalName) = lookupDate.ToString(culture.DateTimeFormat)
                                            Case Else
                                                values.Item(internalName) = ResourceLinkRewriter.StripPrefix(versionText)
                                        End Select
                                    End If
                                End If

                                ' Each version keeps its own edit stamp, so different versions can
                                ' resolve to different history entries.
                                For Each docVersion As DocumentVersion In InnerList
                                    Try
                                        values = docVersion.Properties
                                        If values IsNot Nothing AndAlso values.ContainsKey(Resources2.MessageStrings.fjj()) Then
                                            ' Unlike the parent path, CDate here converts with the
                                            ' current culture and throws on text it cannot read.
                                            ' The per-version Catch logs that and moves on.
                                            editDate = CDate(values(Resources2.MessageStrings.fjj()))
                                            Dim currentVersionText As String = GetVersioNumber(editDate, versionTable, False)
                                            If currentVersionText <> String.Empty Then
                                                Dim rawText As String = currentVersionText
                                                ' The prefix is the text before the first Α()
                                                ' marker. If the marker is missing, IndexOf returns
                                                ' -1 and Substring throws
                                                ' ArgumentOutOfRangeException, which is logged for
                                                ' this version.
                                                Dim prefix As String = rawText.Substring(0, rawText.IndexOf(Resources2.MessageStrings.Α()))
                                                ' An hhr() prefix marks a date value, which is
                                                ' parsed and re-rendered in the list culture. Any
                                                ' other prefix is just stripped.
                                                Select Case prefix
                                                    Case Resources2.MessageStrings.hhr()
                                                        rawText = ResourceLinkRewriter.StripPrefix(rawText)
                                                        Dim versionDate As DateTime = DateParser.ParseDate(rawText, culture)
                                                        values.Item(internalName) = versionDate.ToString(culture.DateTimeFormat)
                                                    Case Else
                                                        values.Item(internalName) = ResourceLinkRewriter.StripPrefix(rawText)
                                                End Select
                                            End If
                                        End If
                                    Catch exp As Exception
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhs(), Resources2.MessageStrings.gvi(), exp.Message, internalName)
                                    End Try
                                Next
                            Catch updtExc As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhs(), updtExc.Message, fld.Name, internalName)
                            End Try
                        Finally
                            ' Runs whether or not the updates succeeded, so each field's table is
                            ' disposed before the next one is built.
                            If versionTable IsNot Nothing Then
                                versionTable.Dispose()
                                versionTable = Nothing
                            End If
                        End Try
                    End If
                Next
            Catch spEx As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hht(), spEx.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhs(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Refreshes eta() typed fields from each field's version history, except the field named
        ''' ebs(). Matching uses the modified-date filter of GetVersioNumber, and the stripped text
        ''' is stored for the parent item and for each collected version.
        ''' </summary>
        Friend Sub FormatDateFieldVersions()
            Dim parentList As ListDefinition
            Dim itemIdText As String
            Dim listGuid As Guid
            Dim internalName As String
            Dim culture As CultureInfo
            Dim fetcher As ListCollector
            Dim historyXml As XmlElement
            Dim web As SharePointWeb = Nothing
            historyXml = Nothing
            internalName = String.Empty
            Dim siteUrl As String = String.Empty
            fetcher = Nothing
            parentList = Nothing
            listGuid = Guid.Empty
            itemIdText = String.Empty
            culture = CultureInfo.InvariantCulture
            Dim versionTable As ItemHistory.FieldVersionDataTable = Nothing

            Try
                web = mParentItem.Web
                siteUrl = web.SiteUrl
                fetcher = mParentItem.Web.Connection.DataFetcher
                parentList = mParentItem.ParentList
                listGuid = parentList.ListId
                itemIdText = mParentItem(Resources2.MessageStrings.ebn()).ToString()
                culture = New CultureInfo(parentList.LocaleId, False)
                For Each fld As FieldDefinition In parentList.Fields
                    ' The empty Then branch skips fields that are not eta() typed or are named
                    ' ebs(). Or evaluates both sides, which has no effect here because neither
                    ' side has side effects.
                    If Not (fld.TypeName = Resources2.MessageStrings.eta()) Or fld.Name = Resources2.MessageStrings.ebs() Then
                    Else
                        historyXml = Nothing
                        internalName = _Text.RpcText.GetRpcInternalName(fld.Name)
                        Try
                            ' One fetch per matching field. Failures are logged with gvq() or
                            ' gvr(), historyXml stays Nothing, and the field is skipped.
                            historyXml = fetcher.LoadVersionCollection(siteUrl, listGuid, CInt(itemIdText), fld.Name)
                        Catch spFetchEx As SharePointException
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvq(), spFetchEx.InnerException.Message)
                        Catch fetchEx As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvr(), fetchEx.Message)
                        End Try

                        If historyXml IsNot Nothing Then
                            Dim values As Hashtable = Nothing
                            Dim editDate As DateTime = DateTime.Now
                            Try
                                Try
                                    versionTable = New ItemHistory.FieldVersionDataTable()
                                    GetequenceHistory(fld.Name, historyXml, versionTable)
                                    values = mParentItem.Properties
                                    If values IsNot Nothing AndAlso values.ContainsKey(Resources2.MessageStrings.fjj()) AndAlso DateTime.TryParse(CStr(values(Resources2.MessageStrings.fjj())), culture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, editDate) Then
                                        ' True selects the gut() filter and guu() sort in
                                        ' GetVersioNumber, which is the modified-date variant of
                                        ' the lookup.
                                        Dim versionText As String = GetVersioNumber(editDate, versionTable, True)
                                        If versionText <> String.Empty Then
                                            ' The matched history text is stored with its prefix
                                            ' stripped. No date re-parsing happens here.
                                            Dim newValue As String = ResourceLinkRewriter.StripPrefix(versionText)
                                            values.Item(internalName) = newValue
                                        End If
                                    End If

                                    For Each docVersion As DocumentVersion In InnerList
                                        Try
                                            values = docVersion.Properties
                                            ' Versions use the same culture-aware TryParse as the
                                            ' parent item. A version whose stamp is missing or
                                            ' cannot be read keeps its current value.
                                            If values IsNot Nothing AndAlso values.ContainsKey(Resources2.MessageStrings.fjj()) AndAlso DateTime.TryParse(CStr(values(Resources2.MessageStrings.fjj())), culture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal, editDate) Then
                                                Dim currentVersionText As String = GetVersioNumber(editDate, versionTable, True)
                                                If currentVersionText <> String.Empty Then
                                                    Dim currentValue As String = ResourceLinkRewriter.StripPrefix(currentVersionText)
                                                    values.Item(internalName) = currentValue
                                                End If
                                            End If
                                        Catch exp As Exception
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvs(), Resources2.MessageStrings.gvi(), exp.Message, internalName)
                                        End Try
                                    Next
                                Catch updtExc As Exception
                                    ' A failure while building the table or updating the parent is
                                    ' logged with the field name and internal name. The Finally
                                    ' below still disposes the table.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvs(), updtExc.Message, fld.Name, internalName)
                                End Try
                            Finally
                                If versionTable IsNot Nothing Then
                                    versionTable.Dispose()
                                    versionTable = Nothing
                                End If
                            End Try
                        End If
                    End If
                Next
            Catch spEx As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvt(), spEx.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvs(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Normalises separator text in two groups of field types. For fiv() and fgh() fields, both
        ''' fja() and fiz() become fir(). For eha() and egz() fields, Α() becomes env(). The parent
        ''' item is updated first, then each collected version.
        ''' </summary>
        Friend Sub NormalizeFieldSeparators()
            Dim parentList As ListDefinition
            Dim isSecondary As Boolean
            Dim isTarget As Boolean
            Dim internalName As String
            Dim web As SharePointWeb = Nothing
            internalName = String.Empty
            Dim siteUrl As String = String.Empty
            parentList = Nothing
            isTarget = False
            isSecondary = False

            Try
                web = mParentItem.Web
                siteUrl = web.SiteUrl
                parentList = mParentItem.ParentList
                For Each fld As FieldDefinition In parentList.Fields

                    isTarget = False
                    isSecondary = False
                    Try
                        Select Case fld.TypeName
                            ' The two flags are exclusive, because Select Case sets at most one of
                            ' them per field. Fields of any other type are skipped.
                            Case Resources2.MessageStrings.fiv(), Resources2.MessageStrings.fgh()
                                isTarget = True
                            Case Resources2.MessageStrings.eha(), Resources2.MessageStrings.egz()
                                isSecondary = True
                        End Select

                        internalName = _Text.RpcText.GetRpcInternalName(fld.Name)
                        If isTarget Or isSecondary Then
                            Dim values As Hashtable = Nothing
                            Dim currentValue As String = Nothing
                            Dim newValue As String = Nothing

                            values = mParentItem.Properties

                            If values IsNot Nothing Then
                                currentValue = CStr(values(internalName))
                                If currentValue IsNot Nothing Then
                                    If isTarget Then
                                        ' fja() is replaced first and fiz() second, both with
                                        ' fir(), so either input form ends up with the same
                                        ' separator.
                                        currentValue = currentValue.Replace(Resources2.MessageStrings.fja(), Resources2.MessageStrings.fir())
                                        newValue = currentValue.Replace(Resources2.MessageStrings.fiz(), Resources2.MessageStrings.fir())
                                        values.Item(internalName) = newValue
                                    ElseIf isSecondary Then
                                        ' Secondary types get a single swap from Α() to env().
                                        newValue = currentValue.Replace(Resources2.MessageStrings.Α(), Resources2.MessageStrings.env())
                                        values.Item(internalName) = newValue
                                    End If
                                End If
                            End If


                            For Each docVersion As DocumentVersion In InnerList
                                Try
                                    values = docVersion.Properties
                                    If values IsNot Nothing Then
                                        currentValue = Nothing
                                        newValue = Nothing
                                        currentValue = CStr(values(internalName))
                                        If currentValue IsNot Nothing Then
                                            If isTarget Then
                                                currentValue = currentValue.Replace(Resources2.MessageStrings.fja(), Resources2.MessageStrings.fir())
                                                newValue = currentValue.Replace(Resources2.MessageStrings.fiz(), Resources2.MessageStrings.fir())
                                                values.Item(internalName) = newValue
                                            ElseIf isSecondary Then
                                                newValue = currentValue.Replace(Resources2.MessageStrings.Α(), Resources2.MessageStrings.env())
                                                values.Item(internalName) = newValue
                                            End If
                                        End If
                                    End If
                                Catch exp As Exception
                                    ' A failure on one version is logged with hho() and gvi(), and
                                    ' the loop moves on to the next version.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hho(), Resources2.MessageStrings.gvi(), exp.Message, internalName)
                                End Try

                            Next
                        End If
                    Catch fieldEx As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hho(), Resources2.MessageStrings.gvp(), fieldEx.Message, fld.InternalName)
                    End Try

                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hho(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Runs SetFieldValue for every field of the list on every collected version that holds a
        ''' value for it. The parent item's Properties are not touched here. Missing keys, which
        ''' read as Nothing, are skipped.
        ''' </summary>
        Friend Sub ApplyFieldValues()
            Dim parentList As ListDefinition
            Dim values As Hashtable
            Dim web As SharePointWeb = Nothing
            Dim siteUrl As String = String.Empty
            parentList = Nothing
            values = Nothing

            Try
                web = mParentItem.Web
                siteUrl = web.SiteUrl
                parentList = mParentItem.ParentList
                For Each fld As FieldDefinition In parentList.Fields
                    Try
                        Dim internalName As String = _Text.RpcText.GetRpcInternalName(fld.Name)
                        ' The loop is field-major, so each version's table is revisited once per
                        ' field. A failure on one version is logged with the internal name and
                        ' does not stop the field.
                        For Each docVersion As DocumentVersion In InnerList
                            Try
                                values = docVersion.Properties
                                If values IsNot Nothing Then
                                    Dim currentValue As String = CStr(values(internalName))
                                    If currentValue IsNot Nothing Then
                                        SetFieldValue(fld, values, currentValue)
                                    End If
                                End If
                            Catch exp As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvo(), Resources2.MessageStrings.gvi(), exp.Message, internalName)
                            End Try
                        Next
                    Catch fieldEx As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvo(), Resources2.MessageStrings.gvp(), fieldEx.Message, fld.InternalName)
                    End Try
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvo(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the fet() field's version history for the parent item and copies the fet()
        ''' attribute of the first history row into the parent's fjp() property.
        ''' </summary>
        Friend Sub LoadVersionLabel()
            Dim fieldName As String
            Dim historyXml As XmlElement
            Dim web As SharePointWeb = Nothing
            fieldName = Resources2.MessageStrings.fet()
            historyXml = Nothing
            Try
                web = mParentItem.Web
                historyXml = web.Connection.DataFetcher.LoadVersionCollection(web.SiteUrl, mParentItem.ParentList.ListId, CInt(mParentItem(Resources2.MessageStrings.ebn()).ToString()), fieldName)
                If historyXml IsNot Nothing Then
                    ' Only the first row is used, because the loop exits after one pass. An empty
                    ' history leaves fjp() unchanged.
                    For Each row As XmlElement In historyXml.ChildNodes
                        Dim itemValue As String
                        ' A row without the fet() attribute makes Attributes return Nothing. The
                        ' resulting NullReferenceException is logged by the general Catch.
                        itemValue = CStr(IIf(CObj(row.Attributes(Resources2.MessageStrings.fet()).Value) IsNot DBNull.Value, row.Attributes(Resources2.MessageStrings.fet()).Value, ""))
                        mParentItem.Properties.Item(Resources2.MessageStrings.fjp()) = itemValue
                        Exit For
                    Next
                End If
            Catch spEx As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.fej(), Resources2.MessageStrings.gvm(), spEx.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.fej(), Resources2.MessageStrings.gvn(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Fetches the version history of each list field concurrently and turns every row into
        ''' ChangeRecords in a new VersiondataList. This is the step that GroupVersionsByDate and
        ''' GetVersionValuesByDate depend on.
        ''' </summary>
        Friend Sub LoadVersionsInParallel()
            Dim web As SharePointWeb = Nothing
            Dim siteUrl As String = String.Empty
            Dim parentList As ListDefinition = Nothing
            Dim listGuid As Guid = Guid.Empty
            Dim itemIdText As String = String.Empty
            ' These lookups sit outside the Try, so a missing web or list, or a non-numeric ebn()
            ' item id failing CInt, throws to the caller.
            web = mParentItem.Web
            siteUrl = web.SiteUrl
            parentList = mParentItem.ParentList
            listGuid = parentList.ListId
            itemIdText = mParentItem(Resources2.MessageStrings.ebn()).ToString()
            ' Each call starts a new list, and records from an earlier call are discarded.
            ' ProcessedFields is not reset here.
            VersiondataList = New List(Of ChangeRecord)()
            Try
                Dim fields As IEnumerable(Of Object) = parentList.Fields.Cast(Of Object)()
                Dim options As ParallelOptions = New ParallelOptions()
                ' Up to twice the logical processor count runs at once. For example, 4 processors
                ' allow 8 concurrent fetches, because most of the time is spent waiting on the
                ' server.
                options.MaxDegreeOfParallelism = Environment.ProcessorCount * 2
                Parallel.ForEach(Of Object)(fields, options,
                    Sub(ofield As Object)
                        Dim fld As FieldDefinition = CType(ofield, FieldDefinition)
                        Dim internalName As String
                        Dim culture As CultureInfo = CultureInfo.InvariantCulture
                        Dim fetcher As ListCollector = Nothing
                        Dim historyXml As XmlElement = Nothing
                        internalName = String.Empty
                        fetcher = mParentItem.Web.Connection.DataFetcher
                        culture = New CultureInfo(parentList.LocaleId, False)
                        historyXml = Nothing
                        internalName = _Text.RpcText.GetRpcInternalName(fld.Name)
                        Try
                            ' Fields named ebs() or fet() are not fetched. Their history is
                            ' handled elsewhere, by GetequenceHistory through row attributes and
                            ' by LoadVersionLabel respectively.
                            If fld.Name <> Resources2.MessageStrings.ebs() AndAlso fld.Name <> Resources2.MessageStrings.fet() Then
                                ' The fetch runs outside the lock, so several fields' requests can
                                ' be in flight at once.
                                historyXml = fetcher.LoadVersionCollection(siteUrl, listGuid, CInt(itemIdText), fld.Name)
                            End If
                        Catch fetchSpEx As SharePointException
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.fek(), fetchSpEx.InnerException.Message)
                        Catch fetchEx As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.fel(), fetchEx.Message)
                        End Try

                        If historyXml IsNot Nothing Then
                            Try
                                ' The lock covers the whole GetequenceHistory call. Rows of one
                                ' field are therefore appended together with consecutive sequence
                                ' numbers, but the order of fields in VersiondataList depends on
                                ' thread timing.
                                SyncLock _syncLockForAddItems
                                    GetequenceHistory(fld.Name, historyXml, fld)
                                End SyncLock
                            Catch addEx As Exception
                                ' A conversion failure for one field is logged with fem() and the
                                ' field name. The other fields go on.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.fej(), Resources2.MessageStrings.fem(), addEx.Message, fld.Name, internalName)
                            End Try
                        End If
                    End Sub)
            Catch spEx As SharePointException
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.fej(), Resources2.MessageStrings.gvl(), spEx.InnerException.Message)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.fej(), Resources2.MessageStrings.fem(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Rebuilds each collected version's Properties from the change records, grouping versions
        ''' that share the same Created time. A version in a group of more than one is marked as
        ''' duplicate, so GetVersionValuesByDate must pick among sequence groups instead of merging
        ''' all records for that time.
        ''' </summary>
        Friend Sub GroupVersionsByDate()
            Dim hasDuplicates As Boolean
            Dim versionCount As Integer
            Try
                versionCount = 1
                hasDuplicates = False
                ' Versions are grouped by exact Created value. Two versions saved in the same
                ' instant fall into one group.
                Dim dateGroups = From docItem As DocumentVersion In InnerList
                                 Group docItem By Created = docItem.Created Into group = Group

                For Each dateGroup In dateGroups
                    ' versionCount starts at the group size. For example, a group of 3 passes 3,
                    ' then 2, then 1 to the successive versions.
                    versionCount = dateGroup.group.Count()
                    hasDuplicates = versionCount > 1
                    For Each docVersion As DocumentVersion In dateGroup.group
                        Dim editDate As DateTime = docVersion.Created
                        Dim versionNumber As String = docVersion.Version.ToString()
                        ' The version's own Version number is passed as text. When several
                        ' sequence groups share one timestamp, it is used to choose between them.
                        Dim values As Hashtable = GetVersionValuesByDate(editDate, versionNumber, versionCount, hasDuplicates)
                        versionCount = versionCount - 1
                        If docVersion.Properties IsNot Nothing Then
                            ' Existing properties are added only under keys the history did not
                            ' supply, so history values take precedence over what the version
                            ' already held.
                            For Each key As String In docVersion.Properties.Keys
                                If Not values.ContainsKey(key) Then
                                    values.Add(key, docVersion.Properties(key))
                                End If
                            Next
                        End If
                        ' The fallback copies fill eco(), fji(), fjh() and fjp() from ebl(),
                        ' ebr(), ebp() and eeh() when the target key is absent. A missing source
                        ' key reads as Nothing, so it adds nothing.
                        If Not values.ContainsKey(Resources2.MessageStrings.eco()) AndAlso values(Resources2.MessageStrings.ebl()) IsNot Nothing Then
                            values.Add(Resources2.MessageStrings.eco(), values(Resources2.MessageStrings.ebl()).ToString())
                        End If
                        If Not values.ContainsKey(Resources2.MessageStrings.fji()) AndAlso values(Resources2.MessageStrings.ebr()) IsNot Nothing Then
                            values.Add(Resources2.MessageStrings.fji(), values(Resources2.MessageStrings.ebr()).ToString())
                        End If
                        If Not values.ContainsKey(Resources2.MessageStrings.fjh()) AndAlso values(Resources2.MessageStrings.ebp()) IsNot Nothing Then
                            values.Add(Resources2.MessageStrings.fjh(), values(Resources2.MessageStrings.ebp()).ToString())
                        End If
                        If Not values.ContainsKey(Resources2.MessageStrings.fjp()) AndAlso values(Resources2.MessageStrings.eeh()) IsNot Nothing Then
                            values.Add(Resources2.MessageStrings.fjp(), values(Resources2.MessageStrings.eeh()).ToString())
                        End If
                        ' When eqq() names a content type that ParentList can find, its
                        ' ContentTypeId is added under enr(), unless enr() is already present.
                        If values.ContainsKey(Resources2.MessageStrings.eqq()) Then
                            Dim contentType As ContentTypeInfo = mParentItem.ParentList.FindContentTypeByName(values(Resources2.MessageStrings.eqq()).ToString())
                            If contentType IsNot Nothing AndAlso Not values.ContainsKey(Resources2.MessageStrings.enr()) Then
                                values.Add(Resources2.MessageStrings.enr(), contentType.ContentTypeId)
                            End If
                        End If
                        ' The old table is replaced, not merged, so only the keys gathered above
                        ' survive.
                        docVersion.Properties = values
                    Next
                Next
            Catch ex As Exception
                ' One failure ends the whole regrouping. Versions already processed keep their new
                ' tables and later ones keep their old tables.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.hhn(), Resources2.MessageStrings.gvc(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Converts one raw history value into its display form and writes it into the given table.
        ''' Special field names are checked before field types. The prefix is stripped from the
        ''' value for every type except dyx() and Ό(), which receive the raw text.
        ''' </summary>
        Private Sub SetFieldValue(fld As FieldDefinition, values As Hashtable, fieldValue As String)
            Dim internalName As String
            Dim itemValue As String = fieldValue
            ' And evaluates both comparisons. Only dyx() and Ό() keep the raw value, because their
            ' converters read the unstripped form.
            If Not (fld.TypeName = Resources2.MessageStrings.dyx()) And Not (fld.TypeName = Resources2.MessageStrings.Ό()) Then
                itemValue = ResourceLinkRewriter.StripPrefix(fieldValue)
            End If
            internalName = _Text.RpcText.GetRpcInternalName(fld.Name)

            ' Three field names override the type-based handling, and they write to fixed keys
            ' instead of the internal name.
            Select Case fld.Name
                Case Resources2.MessageStrings.ele()
                    ' The numeric value is turned into a choice label through the parent list. A
                    ' non-numeric value makes CInt throw, and ApplyFieldValues logs that for this
                    ' version.
                    values.Item(Resources2.MessageStrings.ele()) = mParentItem.ParentList.GetChoiceLabel(CInt(itemValue))
                Case Resources2.MessageStrings.ebt()
                    ' ebt() values are stored under the fjf() key, which differs from the field's
                    ' own name.
                    values.Item(Resources2.MessageStrings.fjf()) = itemValue
                Case Resources2.MessageStrings.ebs()
                    values.Item(fld.Name) = itemValue
                Case Else
                    Select Case fld.TypeName
                        Case Resources2.MessageStrings.eta()
                            ' Dates are parsed in the list locale. A field whose StaticName equals
                            ' fjc(), ignoring case, keeps only the short date with no time-zone
                            ' shift.
                            Dim dateCulture As CultureInfo = New CultureInfo(mParentItem.ParentList.LocaleId, False)
                            Dim fieldDate As DateTime = DateParser.ParseDate(itemValue, dateCulture)
                            If String.Equals(fld.StaticName, Resources2.MessageStrings.fjc(), StringComparison.InvariantCultureIgnoreCase) Then
                                itemValue = fieldDate.ToString(dateCulture.DateTimeFormat.ShortDatePattern)
                                values.Item(internalName) = itemValue
                            Else
                                ' Other date fields are shifted by the list's TimeZoneOffset in
                                ' minutes before formatting. For example, an offset of 120 turns a
                                ' parsed 10:00 into 12:00.
                                values.Item(internalName) = fieldDate.AddMinutes(mParentItem.ParentList.TimeZoneOffset).ToString(dateCulture.DateTimeFormat)
                            End If
                        ' Uses the unstripped fieldValue and applies the same fja() and fiz() to
                        ' fir() replacements as NormalizeFieldSeparators.
                        Case Resources2.MessageStrings.fiv(), Resources2.MessageStrings.fgh()
                            itemValue = fieldValue.Replace(Resources2.MessageStrings.fja(), Resources2.MessageStrings.fir())
                            itemValue = itemValue.Replace(Resources2.MessageStrings.fiz(), Resources2.MessageStrings.fir())
                            values.Item(internalName) = itemValue
                        Case Resources2.MessageStrings.gve()
                            Select Case fld.LookupList
                                ' A lookup into an eta() typed list is re-rendered as a date in
                                ' the list culture. Any other lookup keeps the stripped text.
                                Case Resources2.MessageStrings.eta()
                                    Dim lookupCulture As CultureInfo = New CultureInfo(mParentItem.ParentList.LocaleId, False)
                                    Dim lookupDate As DateTime = DateParser.ParseDate(itemValue, lookupCulture)
                                    values.Item(internalName) = lookupDate.ToString(lookupCulture.DateTimeFormat)
                                Case Else
                                    values.Item(internalName) = itemValue
                            End Select
                        Case Resources2.MessageStrings.dyw()
                            Dim newValue As String = Nothing
                            ' Whatever QueryListItemValue leaves in newValue is stored, which is
                            ' Nothing if it sets nothing.
                            fld.QueryListItemValue(itemValue, newValue)
                            values.Item(internalName) = newValue
                        Case Resources2.MessageStrings.dyx()
                            values.Item(internalName) = ResourceLinkRewriter.JoinRpcValues(itemValue)
                        Case Resources2.MessageStrings.Ί()
                            ' The account lookup gets the text before the marker, taken from the
                            ' raw fieldValue and not the stripped one.
                            itemValue = ResourceLinkRewriter.GetBeforeMarker(fieldValue)
                            values.Item(internalName) = mParentItem.Web.LookupAccountName(itemValue)
                        Case Resources2.MessageStrings.Ό()
                            ' Ό() values are resolved by the parent item from the raw, unstripped
                            ' text.
                            values.Item(internalName) = mParentItem.ResolveIndexedNames(itemValue)
                        Case Resources2.MessageStrings.Έ()
                            If Not String.IsNullOrEmpty(itemValue) Then
                                ' A trailing GUID selects term resolution. Without one, the value
                                ' is treated as a plain label.
                                Dim termGuid As Guid = ResourceLinkRewriter.ParseTrailingGuid(itemValue)
                                Dim termLabel As String = String.Empty
                                If termGuid = Guid.Empty Then
                                    ' The label is the text before the last Ѕ() marker, or the
                                    ' whole value when the marker is absent. For example, with one
                                    ' marker at index 5 the label is the first 5 characters.
                                    Dim markerIndex As Integer = itemValue.LastIndexOf(Resources2.MessageStrings.Ѕ())
                                    If markerIndex > -1 Then
                                        termLabel = itemValue.Substring(0, markerIndex)
                                        values.Item(internalName) = termLabel
                                    Else
                                        termLabel = itemValue
                                        values.Item(internalName) = itemValue
                                    End If
                                Else
                                    ' termLabel is still empty on this path, so the term is
                                    ' resolved from the GUID alone.
                                    values.Item(internalName) = fld.ResolveTermValue(termGuid.ToString(), termLabel)
                                End If
                            End If
                        Case Resources2.MessageStrings.Ή()
                            ' An empty or null Ή() value is left unchanged instead of being
                            ' formatted.
                            If Not String.IsNullOrEmpty(fieldValue) Then
                                itemValue = ResourceLinkRewriter.FormatFieldValues(fld, fieldValue)
                                values.Item(internalName) = itemValue
                            End If
                        Case Else
                            values.Item(internalName) = itemValue
                    End Select
            End Select
        End Sub

        ''' <summary>
        ''' Splits text on Α() and keeps only the tokens that do not parse as integers, each
        ''' followed by env(). For example, tokens 12, Ann, 7 and Bo give Ann then env() then Bo
        ''' then env(). Empty input returns an empty string, and Nothing throws from Split.
        ''' </summary>
        Public Shared Function StripNumericTokens(text As String) As String
            Dim sourceText As String = text
            Dim number As Integer
            Dim result As String
            Dim tokens() As String
            ' RemoveEmptyEntries drops the empty pieces produced by adjacent or trailing
            ' separators, so they never add a stray env().
            tokens = sourceText.Split(New String() {Resources2.MessageStrings.Α()}, StringSplitOptions.RemoveEmptyEntries)
            result = String.Empty
            For Each token As String In tokens
                ' Integer.TryParse decides what is dropped. A token such as a negative number or a
                ' number with surrounding spaces that parses is removed as well.
                If Not Integer.TryParse(token, number) Then
                    result = result + token + Resources2.MessageStrings.env()
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Converts lookup text to an account name when the part before the marker resolves through
        ''' the list context. Otherwise it falls back to the text with its prefix stripped.
        ''' </summary>
        Public Function ResolveLookupText(text As String) As String
            Dim accountText As String = String.Empty
            Dim result As String = String.Empty
            accountText = ResourceLinkRewriter.GetBeforeMarker(text)
            result = ResourceLinkRewriter.StripPrefix(text)
            ' Blank account text skips the lookup. An empty or Nothing result from the lookup also
            ' leaves the stripped text as the answer.
            If accountText.Trim() <> String.Empty Then
                Dim accountName As String = mParentItem.ParentList.Context.LookupAccountName(accountText)
                If accountName IsNot Nothing AndAlso accountName <> String.Empty Then
                    result = accountName
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Turns a list of alternating ids and names, split on Α(), into names joined with env().
        ''' For example, tokens 5, Ann, 9 and Bo, where 5 resolves to X and 9 does not, give X env()
        ''' Bo env().
        ''' </summary>
        Public Function ResolveLookupIds(text As String) As String
            Dim sourceText As String = text
            Dim number As Integer
            Dim result As String
            Dim index As Integer
            Dim tokens() As String
            Dim accountName As String
            tokens = sourceText.Split(New String() {Resources2.MessageStrings.Α()}, StringSplitOptions.RemoveEmptyEntries)
            result = String.Empty
            index = 0
            For Each token As String In tokens
                ' Only integer tokens start an entry. Name tokens are used only as the fallback
                ' for the id before them.
                If Integer.TryParse(token, number) Then
                    accountName = mParentItem.ParentList.Context.LookupAccountName(CStr(number))
                    If accountName IsNot Nothing AndAlso accountName <> String.Empty Then
                        result = result + accountName + Resources2.MessageStrings.env()
                    ElseIf index + 1 < tokens.Length Then
                        accountName = tokens(index + 1)
                        result = result + accountName + Resources2.MessageStrings.env()
                    End If
                End If
                index = index + 1
            Next
            Return result
        End Function

        ''' <summary>
        ''' Appends one ChangeRecord per history row for fieldName to VersiondataList. Rows are
        ''' numbered from the row count downward, and each value is formatted as a local date, or as
        ''' the item date for ebq(). The table parameter is not read here.
        ''' </summary>
        Private Sub GetequenceHistory(fieldName As String, historyElement As XmlElement, versionTable As ItemHistory.FieldVersionDataTable)
            Dim itemValue As String
            Dim recordedAt As DateTime
            Dim sequence As Integer
            ' Without VersiondataList, meaning LoadVersionsInParallel has not run, nothing is
            ' recorded.
            If historyElement IsNot Nothing AndAlso VersiondataList IsNot Nothing Then
                recordedAt = DateTime.Now
                itemValue = String.Empty
                ' The first row gets the highest number. For example, 3 rows are numbered 3, 2 and
                ' 1.
                sequence = historyElement.ChildNodes.Count
                For Each row As XmlElement In historyElement.ChildNodes
                    Try
                        ' Each row's timestamp comes from its ebs() attribute, parsed in the list
                        ' locale.
                        recordedAt = DateParser.ParseDate(row.Attributes(Resources2.MessageStrings.ebs()).Value, New CultureInfo(mParentItem.ParentList.LocaleId))
                        itemValue = row.GetAttribute(fieldName)
                        ' Compared ignoring case. Any field other than ebq() is read as a date and
                        ' shifted by TimeZoneOffset minutes.
                        If Not String.Equals(fieldName, Resources2.MessageStrings.ebq(), StringComparison.InvariantCultureIgnoreCase) Then
                            Dim localEditDate As Date = Date.MinValue
                            ' If TryParse fails it leaves Date.MinValue, and that value is what
                            ' gets shifted and formatted.
                            Date.TryParse(itemValue, New CultureInfo(mParentItem.ParentList.LocaleId), DateTimeStyles.None, localEditDate)
                            itemValue = localEditDate.AddMinutes(mParentItem.ParentList.TimeZoneOffset).ToString(New CultureInfo(mParentItem.ParentList.LocaleId).DateTimeFormat)
                        Else
                            ' For ebq() the row value is ignored and the parent item's ItemDate is
                            ' formatted instead.
                            itemValue = mParentItem.ItemDate.ToString(New CultureInfo(mParentItem.ParentList.LocaleId).DateTimeFormat)
                        End If
                    Catch exp As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.hhm(), exp.Message)
                        ' A row that fails is stamped with the current UTC time and still recorded
                        ' by the Finally below.
                        recordedAt = Date.UtcNow
                    Finally
                        ' Adding in Finally keeps the numbering free of gaps even when a row
                        ' fails.
                        VersiondataList.Add(New ChangeRecord(fieldName, itemValue, sequence, recordedAt))
                        sequence = sequence - 1
                    End Try
                Next
            End If
        End Sub

        ''' <summary>
        ''' Appends one ChangeRecord per history row for one field, converting the raw attribute by
        ''' the field's TypeName. Choice values of the ele() field are mapped to list choice labels,
        ''' and ebt() rows are also copied under fjf(). It runs under the lock in
        ''' LoadVersionsInParallel.
        ''' </summary>
        Private Sub GetequenceHistory(fieldName As String, historyElement As XmlElement, fldField As FieldDefinition)
            Dim itemValue As String = Nothing
            If historyElement IsNot Nothing AndAlso VersiondataList IsNot Nothing Then
                Dim rawValue As String
                Dim recordedAt As DateTime = DateTime.Now
                rawValue = String.Empty
                Dim sequence As Integer = historyElement.ChildNodes.Count
                ' The row count is compared with the collected version count plus one. For
                ' example, with 4 versions collected, a field whose history has 3 rows is added to
                ' ProcessedFields.
                Dim counter As Integer = MyBase.Count + 1
                ' Contains keeps each internal name in the list at most once, even if a field's
                ' history is handled more than once.
                If sequence <> counter AndAlso Not ProcessedFields.Contains(_Text.RpcText.GetRpcInternalName(fieldName)) Then
                    ProcessedFields.Add(_Text.RpcText.GetRpcInternalName(fieldName))
                End If
                For Each row As XmlElement In historyElement.ChildNodes
                    Try
                        recordedAt = DateParser.ParseDate(row.Attributes(Resources2.MessageStrings.ebs()).Value, New CultureInfo(mParentItem.ParentList.LocaleId))
                        rawValue = row.GetAttribute(fieldName)
                        itemValue = rawValue
                        ' Conversion depends on the type. fiv() values leave through Continue For,
                        ' which still runs the Finally block, so they are recorded exactly as
                        ' read.
                        Select Case fldField.TypeName
                            Case Resources2.MessageStrings.fiv()
                                Continue For
                            Case Resources2.MessageStrings.eta()
                                itemValue = ResourceLinkRewriter.StripPrefix(itemValue)
                                ' Dates whose StaticName is fjc() are moved back by TimeZoneOffset
                                ' minus 60 minutes before taking the short date. For example, an
                                ' offset of 120 subtracts 60 minutes.
                                If String.Equals(fldField.StaticName, Resources2.MessageStrings.fjc(), StringComparison.InvariantCultureIgnoreCase) Then
                                    Dim dateCulture As CultureInfo = New CultureInfo(mParentItem.ParentList.LocaleId, False)
                                    Dim fieldDate As DateTime = DateParser.ParseDate(itemValue, dateCulture)
                                    fieldDate = fieldDate.AddMinutes(-(mParentItem.ParentList.TimeZoneOffset - 60))
                                    itemValue = fieldDate.ToString(dateCulture.DateTimeFormat.ShortDatePattern)
                                Else
                                    Dim dateCulture As CultureInfo = New CultureInfo(mParentItem.ParentList.LocaleId, False)
                                    Dim fieldDate As DateTime = DateParser.ParseDate(itemValue, dateCulture)
                                    itemValue = fieldDate.ToString(dateCulture.DateTimeFormat)
                                End If
                            ' gvj() and fqf() values only lose their prefix.
                            Case Resources2.MessageStrings.gvj(), Resources2.MessageStrings.fqf()
                                itemValue = ResourceLinkRewriter.StripPrefix(itemValue)
                            Case Resources2.MessageStrings.gve()
                                itemValue = ResourceLinkRewriter.StripPrefix(itemValue)
                                If fldField.LookupList = Resources2.MessageStrings.eta() Then
                                    Dim lookupCulture As CultureInfo = New CultureInfo(mParentItem.ParentList.LocaleId, False)
                                    Dim lookupDate As DateTime = DateParser.ParseDate(itemValue, lookupCulture)
                                    If String.Equals(fldField.StaticName, Resources2.MessageStrings.fjc(), StringComparison.InvariantCultureIgnoreCase) Then
                                        lookupDate = lookupDate.AddMinutes(-(mParentItem.ParentList.TimeZoneOffset - 60))
                                        itemValue = lookupDate.ToString(lookupCulture.DateTimeFormat.ShortDatePattern)
                                    Else
                                        itemValue = lookupDate.ToString(lookupCulture.DateTimeFormat)
                                    End If
                                End If
                            ' The segment is extracted by the data fetcher first, and
                            ' ResolveLookupText then maps it to an account name where it can.
                            Case Resources2.MessageStrings.Ί()
                                itemValue = mParentItem.Web.Connection.DataFetcher.ExtractSegment(itemValue)
                                itemValue = ResolveLookupText(itemValue)
                            ' Multi-value lookups become names joined by env() through
                            ' ResolveLookupIds.
                            Case Resources2.MessageStrings.Ό()
                                itemValue = ResolveLookupIds(itemValue)
                            Case Resources2.MessageStrings.dyw()
                                itemValue = ResourceLinkRewriter.EscapeRpcValue(itemValue)
                            Case Resources2.MessageStrings.dyx()
                                itemValue = ResourceLinkRewriter.JoinRpcValues(itemValue)
                            ' The escaped text is used directly unless a trailing GUID is found,
                            ' in which case the field resolves the term from both the GUID and the
                            ' text.
                            Case Resources2.MessageStrings.Έ()
                                Dim termId As String = String.Empty
                                Dim termText As String = String.Empty
                                termText = ResourceLinkRewriter.EscapeRpcValue(itemValue)
                                itemValue = termText
                                Dim termGuid As Guid = Guid.Empty
                                If Not String.IsNullOrEmpty(termText) Then
                                    termGuid = ResourceLinkRewriter.ParseTrailingGuid(termText)
                                End If
                                If Not termGuid = Guid.Empty Then
                                    termId = termGuid.ToString()
                                End If
                                If Not String.IsNullOrEmpty(termId) Then
                                    itemValue = fldField.ResolveTermValue(termId, termText)
                                End If
                            Case Resources2.MessageStrings.Ή()
                                itemValue = ResourceLinkRewriter.FormatFieldValues(fldField, itemValue)
                        End Select

                    Catch exp As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvk(), exp.Message)
                        recordedAt = Date.UtcNow
                    Finally
                        ' Runs for every row, including failed rows and rows skipped by Continue
                        ' For, so each row adds at least one record.
                        Dim internalName As String = _Text.RpcText.GetRpcInternalName(fieldName)
                        If fieldName = Resources2.MessageStrings.ele() Then
                            If mParentItem.ParentList.ChoiceValues IsNot Nothing Then
                                ' With choice values available, eed(), jwe(), fna(), ghm() and
                                ' gho() map to the labels stored under 0, 1, 2, 3 and 4. When that
                                ' number is absent, each falls back to the label under 2, or to an
                                ' empty string.
                                Select Case itemValue
                                    Case Resources2.MessageStrings.eed()
                                        Dim hasPrimary As Boolean = mParentItem.ParentList.ChoiceValues.ContainsValue(0)
                                        Dim primaryLabel As String = (From v In mParentItem.ParentList.ChoiceValues
                                                                      Where v.Value = 0).FirstOrDefault().Key
                                        Dim hasFallback As Boolean = mParentItem.ParentList.ChoiceValues.ContainsValue(2)
                                        Dim choice As KeyValuePair(Of String, Integer)

                                        choice = (From v In mParentItem.ParentList.ChoiceValues
                                                  Where v.Value = 2).FirstOrDefault()
                                        ' IIf evaluates all its arguments, which is harmless here
                                        ' because FirstOrDefault over key-value pairs returns a
                                        ' default pair whose Key is Nothing and does not throw.
                                        itemValue = CStr(IIf(hasPrimary, primaryLabel, IIf(hasFallback, choice.Key, String.Empty)))
                                    Case Resources2.MessageStrings.jwe()
                                        Dim hasChoice As Boolean = mParentItem.ParentList.ChoiceValues.ContainsValue(1)
                                        Dim choice As KeyValuePair(Of String, Integer)

                                        choice = (From v In mParentItem.ParentList.ChoiceValues
                                                  Where v.Value = 1).FirstOrDefault()

                                        itemValue = CStr(IIf(hasChoice, choice.Key, IIf(mParentItem.ParentList.ChoiceValues.ContainsValue(2), (From v In mParentItem.ParentList.ChoiceValues
                                                                                                                                              Where v.Value = 2).FirstOrDefault().Key, String.Empty)))
                                    Case Resources2.MessageStrings.fna()
                                        Dim hasChoice As Boolean = mParentItem.ParentList.ChoiceValues.ContainsValue(2)
                                        Dim choice As KeyValuePair(Of String, Integer)

                                        choice = (From v In mParentItem.ParentList.ChoiceValues
                                                  Where v.Value = 2).FirstOrDefault()

                                        ' For fna() the preferred number and the fallback number
                                        ' are both 2, so the result is the label under 2 or an
                                        ' empty string.
                                        itemValue = CStr(IIf(hasChoice, choice.Key, IIf(mParentItem.ParentList.ChoiceValues.ContainsValue(2), (From v In mParentItem.ParentList.ChoiceValues
                                                                                                                                              Where v.Value = 2).FirstOrDefault().Key, String.Empty)))
                                    Case Resources2.MessageStrings.ghm()
                                        Dim hasChoice As Boolean = mParentItem.ParentList.ChoiceValues.ContainsValue(3)
                                        Dim choice As KeyValuePair(Of String, Integer)

                                        choice = (From v In mParentItem.ParentList.ChoiceValues
                                                  Where v.Value = 3).FirstOrDefault()

                                        itemValue = CStr(IIf(hasChoice, choice.Key, IIf(mParentItem.ParentList.ChoiceValues.ContainsValue(2), (From v In mParentItem.ParentList.ChoiceValues
                                                                                                                                              Where v.Value = 2).FirstOrDefault().Key, String.Empty)))
                                    Case Resources2.MessageStrings.gho()
                                        Dim hasChoice As Boolean = mParentItem.ParentList.ChoiceValues.ContainsValue(4)
                                        Dim choice As KeyValuePair(Of String, Integer)

                                        choice = (From v In mParentItem.ParentList.ChoiceValues
                                                  Where v.Value = 4).FirstOrDefault()

                                        itemValue = CStr(IIf(hasChoice, choice.Key, IIf(mParentItem.ParentList.ChoiceValues.ContainsValue(2), (From v In mParentItem.ParentList.ChoiceValues
                                                                                                                                              Where v.Value = 2).FirstOrDefault().Key, String.Empty)))
                                End Select

                            Else
                                ' Without choice values, the five codes map to fixed texts eap()
                                ' through eau(). Any other value stays as converted.
                                Select Case itemValue
                                    Case Resources2.MessageStrings.eed()
                                        itemValue = Resources2.MessageStrings.eap()
                                    Case Resources2.MessageStrings.jwe()
                                        itemValue = Resources2.MessageStrings.eaq()
                                    Case Resources2.MessageStrings.fna()
                                        itemValue = Resources2.MessageStrings.eas()
                                    Case Resources2.MessageStrings.ghm()
                                        itemValue = Resources2.MessageStrings.eat()
                                    Case Resources2.MessageStrings.gho()
                                        itemValue = Resources2.MessageStrings.eau()
                                End Select
                            End If

                        End If

                        ' Records are keyed by the RPC internal name, the same key used by the
                        ' version property tables that GroupVersionsByDate fills.
                        VersiondataList.Add(New ChangeRecord(internalName, itemValue, sequence, recordedAt))
                        ' ebt() rows produce a second record under fjf() with the same label,
                        ' sequence and time, which matches the key SetFieldValue uses.
                        If fieldName = Resources2.MessageStrings.ebt() Then
                            VersiondataList.Add(New ChangeRecord(Resources2.MessageStrings.fjf(), itemValue, sequence, recordedAt))
                        End If
                        sequence = sequence - 1

                    End Try

                Next

            End If
        End Sub

        ''' <summary>
        ''' Returns the gus() text of the first row that matches the edit date, after sorting. It
        ''' returns an empty string when there is no table, no match, or a DBNull in the first row.
        ''' </summary>
        Private Function GetVersioNumber(eddt As DateTime, vTable As ItemHistory.FieldVersionDataTable, Optional isModifiedDate As Boolean = False) As String
            Dim versionText As String = String.Empty
            If vTable IsNot Nothing Then

                Dim selectString As String
                Dim QueryRows() As DataRow
                Dim sortString As String
                If isModifiedDate Then
                    ' The date is written with the invariant culture, so the filter's form does
                    ' not depend on the list locale. isModifiedDate chooses between the gut() and
                    ' guv() filter prefixes and the guu() and guw() sorts.
                    selectString = Resources2.MessageStrings.gut() + eddt.ToString(CultureInfo.InvariantCulture) + Resources2.MessageStrings.edz()
                    sortString = Resources2.MessageStrings.guu()
                Else
                    selectString = Resources2.MessageStrings.guv() + eddt.ToString(CultureInfo.InvariantCulture) + Resources2.MessageStrings.edz()
                    sortString = Resources2.MessageStrings.guw()
                End If

                ' DataTable.Select returns the filtered rows in sortString order, so the sort
                ' decides which row wins when several match.
                QueryRows = vTable.Select(selectString, sortString)
                For Each dRw As DataRow In QueryRows
                    ' Only the first row is read. A DBNull there ends the search with an empty
                    ' result instead of trying later rows.
                    If dRw(Resources2.MessageStrings.gus()) Is DBNull.Value Then
                        Exit For
                    Else
                        versionText = CStr(dRw(Resources2.MessageStrings.gus()))
                        Exit For
                    End If

                Next
            End If
            Return versionText
        End Function

        ''' <summary>
        ''' Returns the gus() text of the first row whose gur() filter matches the given number. The
        ''' number is passed through _Text.StringFormat.Quotes before it is put into the filter.
        ''' </summary>
        Private Function GetVersioNumber(ItmHty As Integer, vTable As ItemHistory.FieldVersionDataTable) As String
            Dim versionText As String = String.Empty
            If vTable IsNot Nothing Then

                Dim selectString As String = Resources2.MessageStrings.gur() + _Text.StringFormat.Quotes(ItmHty)
                Dim QueryRows() As DataRow = vTable.Select(selectString)
                For Each dRw As DataRow In QueryRows
                    If dRw(Resources2.MessageStrings.gus()) Is DBNull.Value Then
                        Exit For
                    Else
                        versionText = CStr(dRw(Resources2.MessageStrings.gus()))
                        Exit For
                    End If

                Next
            End If
            Return versionText
        End Function

        ''' <summary>
        ''' Builds a key-to-label table from the change records whose NumberText, converted to
        ''' Double, equals itmVersion. When several records share a key, the first one wins.
        ''' </summary>
        Public Function GetVersionValuesById(itmVersion As Integer) As Hashtable

            Dim values As Hashtable = New Hashtable()

            Try
                ' The query is lazy, so a NumberText that CDbl cannot convert, or a
                ' VersiondataList that is still Nothing, fails only during the loop below. The
                ' Catch then returns whatever was gathered up to that point.
                Dim dclst As IEnumerable(Of ChangeRecord) = From versiondata As ChangeRecord In VersiondataList
                                                            Where CDbl(versiondata.NumberText) = itmVersion
                                                            Select versiondata

                If dclst IsNot Nothing Then
                    For Each itmverdata As ChangeRecord In dclst
                        ' Duplicate keys keep the first label seen and do not overwrite it.
                        If Not values.ContainsKey(itmverdata.Key) Then
                            values.Add(itmverdata.Key, itmverdata.Label)
                        End If
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvb(), ex.Message)
            End Try

            Return values
        End Function

        ''' <summary>
        ''' Builds a key-to-label table from the change records stamped exactly at editDate. When
        ''' hasDuplicates is set, it picks one sequence group by matching the eeh() record to
        ''' versionNumber. It returns an empty table when nothing matches.
        ''' </summary>
        Public Function GetVersionValuesByDate(editDate As DateTime, versionNumber As String, versionCount As Integer, hasDuplicates As Boolean) As Hashtable
            Dim selectedGroup As Object = Nothing
            Dim values As Hashtable = New Hashtable()
            Try
                ' DateTime equality compares ticks and ignores Kind, so a record matches only if
                ' its parsed stamp equals Created to the tick.
                Dim dclst As IEnumerable(Of ChangeRecord) = From versiondata As ChangeRecord In VersiondataList
                                                            Where versiondata.RecordedAt = editDate
                                                            Select versiondata

                If dclst IsNot Nothing Then
                    ' Without duplicates, all records at this time are merged and the last label
                    ' per key wins.
                    If hasDuplicates Then
                        Dim sequenceGroups = From record As ChangeRecord In dclst
                                             Group record By SequenceID = record.Number Into group = Group

                        ' A single sequence group needs no choice. With several groups, the chosen
                        ' one is the first whose eeh() record, compared ignoring case, carries
                        ' this version number.
                        If sequenceGroups.Count() = 1 Then
                            selectedGroup = sequenceGroups.ElementAtOrDefault(0)
                        ElseIf sequenceGroups.Count() > 1 Then
                            For Each sequenceGroup In sequenceGroups
                                For Each groupRecord As ChangeRecord In sequenceGroup.group
                                    If String.Equals(groupRecord.Key, Resources2.MessageStrings.eeh(), StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(groupRecord.Label, versionNumber, StringComparison.InvariantCultureIgnoreCase) Then
                                        selectedGroup = sequenceGroup
                                        Exit For
                                    End If
                                Next
                                If selectedGroup IsNot Nothing Then
                                    Exit For
                                End If
                            Next
                        End If

                        If selectedGroup IsNot Nothing Then
                            ' selectedGroup is held as Object, so its records are read late-bound
                            ' through the property named by fer(). Fields listed in
                            ' ProcessedFields are skipped here.
                            For Each groupRecord As ChangeRecord In CType(CallByName(selectedGroup, Resources2.MessageStrings.fer(), CallType.Get), IEnumerable)
                                If Not values.ContainsKey(groupRecord.Key) Then
                                    If Not ProcessedFields.Contains(groupRecord.Key) Then
                                        values.Add(groupRecord.Key, groupRecord.Label)
                                    End If
                                ElseIf Not ProcessedFields.Contains(groupRecord.Key) Then
                                    values.Item(groupRecord.Key) = groupRecord.Label
                                End If
                            Next

                            Try
                                ' Each processed field takes its label from the first sequence
                                ' group that has a record for it, compared ignoring case. This is
                                ' because such fields did not line up one-to-one with versions.
                                For Each processedField As String In ProcessedFields
                                    For Each sequenceGroup In sequenceGroups
                                        Dim matches As IEnumerable(Of ChangeRecord) = From FinalRes As ChangeRecord In sequenceGroup.group
                                                                                      Where String.Equals(FinalRes.Key, processedField, StringComparison.InvariantCultureIgnoreCase)
                                                                                      Select FinalRes
                                        If matches.FirstOrDefault() IsNot Nothing Then
                                            ' Add throws if the key is already present. Such an
                                            ' error is logged with gva(), and the values gathered
                                            ' so far are still returned.
                                            values.Add(matches.FirstOrDefault().Key, matches.FirstOrDefault().Label)
                                            Exit For
                                        End If
                                    Next
                                Next
                            Catch fieldEx As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gva(), fieldEx.Message)
                            End Try
                        End If
                    Else
                        ' Records at this time go in their order in VersiondataList. A later
                        ' record for the same key replaces the earlier label.
                        For Each record As ChangeRecord In dclst
                            If Not values.ContainsKey(record.Key) Then
                                values.Add(record.Key, record.Label)
                            Else
                                values.Item(record.Key) = record.Label
                            End If
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.MessageStrings.feu(), Resources2.MessageStrings.gvb(), ex.Message)
            End Try

            Return values
        End Function

#Region " IDisposable Members "

        ''' <summary>
        ''' Disposes each held DocumentVersion only when called from Dispose(). In both cases the
        ''' instance is marked as disposed, so any later call does nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)

            If Not _disposed Then

                If disposing Then

                    Dim versionItem As DocumentVersion

                    ' Each entry is cast back to DocumentVersion and disposed before the list is
                    ' cleared and shrunk, so no disposed versions stay reachable through the
                    ' indexer.
                    For Each versionEntry As Object In InnerList
                        versionItem = CType(versionEntry, DocumentVersion)
                        versionItem.Dispose()
                    Next
                    InnerList.Clear()
                    InnerList.TrimToSize()

                End If

            End If

            ' This is set outside the disposing check, so a call with False also blocks later
            ' cleanup.
            _disposed = True

        End Sub

        ''' <summary>
        ''' Public entry point. It runs the managed cleanup and then tells the garbage collector
        ''' that no finalization is needed for this object.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose

            Dispose(True)

            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class

End Namespace
