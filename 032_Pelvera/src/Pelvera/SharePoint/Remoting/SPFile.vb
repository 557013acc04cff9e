' Represents one document in a remote SharePoint list, loading its metadata along a path chosen by
' version family: SOAP list services for 2003 and 2007, CSOM for 2010 and later, or the ows_
' attributes of a list row passed to LoadProperties. Values are read lazily into fields and
' hashtables, and m_Status and m_ListItemStatus decide when a getter reloads; ResetStatus clears
' both so the next read goes back to the server. Pending column values collect in m_Metadata
' through the SetMetadataValue methods and are written by SaveBinary (RPC, CSOM or REST upload) or
' by Update (SOAP UpdateListItems or CSOM). For .aspx pages, LoadWebParts fetches the page's web
' part list, and CreateWebPart copies each part from a source file onto this page, moving list
' references to the target web by list title. The nested ListItemPropertiesCollector queries the
' list for this file's single row and feeds it back into LoadProperties.
Imports System.IO
Imports System.Linq
Imports System.Text
Imports System.Xml
Imports Pelvera.Windows.Application
Imports Pelvera.SharePoint.Remoting.AccessControlManagement
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Schema
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.WebPartPagesManagement
Imports System.Web.Services.Protocols
Imports Microsoft.SharePoint.Client

Namespace Pelvera.SharePoint.Remoting
Partial Public Class SPFile
    Implements RequestManagement.IRemoteStatus, RequestManagement.IRemoteObject, IDisposable

#Region " Member Variables "
    'Cache variable
    Private m_ContainingList As SPList
    ''' <summary>
    ''' Set by the constructors; when left Nothing, ParentFolder builds a folder object from the
    ''' parent path of m_Url on first use.
    ''' </summary>
    Private m_ParentFolder As SPFolder
    ''' <summary>
    ''' Filled once by FileVersions and disposed by Dispose; while it is non-Nothing the versions
    ''' are not requested again.
    ''' </summary>
    Private m_FileVersions As SPFileVersionCollection = Nothing

    'Property variable
    Private m_ListItemProperties As System.Collections.Hashtable = Nothing
    ''' <summary>
    ''' Property bag read from the server, keyed by the names the service returns (for example "File
    ''' Size" or the vti_ keys). The Properties getter rebuilds it whenever m_Status is NotVerified.
    ''' </summary>
    Private m_MetadataProperties As System.Collections.Hashtable = Nothing
    ''' <summary>
    ''' Pending column values to write back, keyed by internal or RPC name. The SetMetadataValue
    ''' methods fill it, while SaveBinary and Update send it and MetadataSize measures it.
    ''' </summary>
    Private m_Metadata As System.Collections.Specialized.NameValueCollection
    ''' <summary>
    ''' Only ClearSystemMetadata creates or empties this collection.
    ''' </summary>
    Private m_SysMetadata As System.Collections.Specialized.NameValueCollection
    ''' <summary>
    ''' Last list row element given to LoadProperties; AssociatedItem builds its SPListItem from
    ''' this node.
    ''' </summary>
    Private m_FileXMLNode As System.Xml.XmlElement
    ''' <summary>
    ''' Date.MinValue marks a date not yet parsed; TimeCreated and TimeModified parse on demand and
    ''' keep the result.
    ''' </summary>
    Private m_TimeCreated As Date = Date.MinValue
    Private m_TimeLastModified As Date = Date.MinValue
    ''' <summary>
    ''' Cached byte count as text, shared by MetadataSize and MetadataSizeFromProperties, so
    ''' whichever runs first fixes the value both return.
    ''' </summary>
    Private m_MetadataSize As String = String.Empty
    Private m_ActualFile As Microsoft.SharePoint.Client.File = Nothing
    Private m_Title As String = String.Empty
    Private m_Url As String = String.Empty
    ''' <summary>
    ''' The four temp strings hold, in order: the text returned by Remarks, the UI version label
    ''' read by Version, the file size text parsed by Size, and the check-in comment returned by
    ''' CheckInComment and written into vti_sourcecontrolcheckincomment.
    ''' </summary>
    Private m_TempStr1 As String = String.Empty
    Private m_TempStr2 As String = String.Empty
    Private m_TempStr3 As String = String.Empty
    Private m_TempStr4 As String = String.Empty
    Private m_FileType As String = String.Empty
    Private m_CreatedBy As String = String.Empty
    Private m_ModifiedBy As String = String.Empty
    ''' <summary>
    ''' "-1" until LoadProperties or the dictionary LoadMetadata stores the user lookup id of the
    ''' author or editor.
    ''' </summary>
    Private m_AuthorID As String = "-1"
    Private m_EditorID As String = "-1"
    ''' <summary>
    ''' Nothing means the value has not been looked up yet. The lazy getters fill it from
    ''' ListItemProperties, and an exception leaves an empty string so the lookup is not repeated.
    ''' </summary>
    Private m_ContentType As String = Nothing
    Private m_ApprovalStatus As String = Nothing
    Private m_LinkUrl As String = Nothing
    Private m_AproverComments As String = Nothing
    ''' <summary>
    ''' Zero until a loader reads the item ID; the 2003 path of LoadMetadata passes ID &lt;&gt; 0 to
    ''' the SOAP load.
    ''' </summary>
    Private m_ID As Integer = 0
    ''' <summary>
    ''' Web part list returned by GetWebParts in LoadWebParts. WebParts wraps it, and CreateWebPart
    ''' reads it from the source file rather than from itself.
    ''' </summary>
    Private m_WebPartsESXNode As System.Xml.XmlNode = Nothing
    Private m_HasWebParts As Boolean = False
    Private mWebParts As SPWebPartCollection = Nothing
    ''' <summary>
    ''' Zone placements loaded by LoadWebPartZones during CreateWebPart and reset to Nothing when
    ''' that method finishes.
    ''' </summary>
    Private m_WebPartZones As List(Of WebPartZoneDetails)
    ''' <summary>
    ''' Per-column DateTimeKind set through SetDateTimeList and passed to the CSOM update in Update;
    ''' Friend so other types in the assembly can reach it.
    ''' </summary>
    Friend m_DateTimeKindList As New Dictionary(Of String, DateTimeKind)


    ''' <summary>
    ''' NotVerified until a load succeeds; Verified stops LoadMetadata, LoadMetadataCSOM and
    ''' VerifyStatusCSOM from going back to the server, and Error records a failed load.
    ''' </summary>
    Private m_Status As RequestManagement.RemoteObjectStatus = RemoteObjectStatus.NotVerified
    Private m_FileExists As Boolean = False
    ''' <summary>
    ''' True once list item properties were fetched or loaded from a row; ListItemProperties only
    ''' fetches while this is False.
    ''' </summary>
    Private m_ListItemStatus As Boolean = False
    Private m_IsCheckoutStatusUpdated As Boolean = False
    Private m_IsCheckedOut As Boolean = False
    Private m_CheckedOutBy As String = ""

    'Export helper variables
    Private m_DateParsingMask As String = "" 'Used to store the date parsing mask, applicable only if date information is stored in string format, the export helper majory turns the the date information into system date using this field.
    'Unresolved taxonomy field variables, resolution incase of cross site copy
    Private m_UnresolvedTaxanomyField As New List(Of SPField)
    ''' <summary>
    ''' Built once by AssociatedItem and kept for later calls.
    ''' </summary>
    Private m_AssociatedListItem As SPListItem = Nothing
    ''' <summary>
    ''' Raw Author and Editor text as delivered by the server, before any name resolution; filled by
    ''' the dictionary LoadMetadata and handed to SPUtility.LoadProperties.
    ''' </summary>
    Private m_OriginalAuthor As String = String.Empty
    Private m_OriginalEditor As String = String.Empty
    Private m_IsDisposed As Boolean
    ''' <summary>
    ''' Stamped at each load attempt; TimeVerified reports it unless the status is NotVerified.
    ''' </summary>
    Private m_VerifiedTime As Date = Date.Now
#End Region

#Region " Constructors "
    ''' <summary>
    ''' Builds the file from a name and URL and loads its metadata at once. containingList must not
    ''' be Nothing, because ParentWeb and so the version check below are reached through it.
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal url As String, ByVal parentFolder As SPFolder, ByVal containingList As SPList)
        m_Title = name
        m_Url = url
        m_ParentFolder = parentFolder
        m_ContainingList = containingList
        m_Metadata = New System.Collections.Specialized.NameValueCollection
        ' 2010 and later families load through LoadFileMetadata; earlier families use the SOAP
        ' item-property load, which also sets m_Status.
        If ParentWeb.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
            LoadFileMetadata()
        Else
            LoadItemProperties()
        End If
        ' FileType is set only by the loaders, so if nothing filled it the comparison fails and no
        ' web part request is made; only .aspx pages fetch their web part list.
        If FileType.Equals("aspx", StringComparison.InvariantCultureIgnoreCase) Then
            LoadWebParts()
        End If
    End Sub

    ''' <summary>
    ''' Builds the file from values already fetched by CSOM: fileDetails maps field names to display
    ''' text and itemDetails maps internal names to raw values, so no extra round trip is needed for
    ''' 2010 and later.
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal url As String, ByVal fileDetails As Dictionary(Of String, String), ByVal itemDetails As Dictionary(Of String, Object), ByVal parentFolder As SPFolder, ByVal containingList As SPList)
        m_Title = name
        m_Url = url
        m_ParentFolder = parentFolder
        m_ContainingList = containingList
        m_Metadata = New System.Collections.Specialized.NameValueCollection
        If ParentWeb.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 Then
            LoadMetadata(fileDetails, itemDetails)
        Else
            LoadItemProperties()
        End If
        If FileType.Equals("aspx", StringComparison.InvariantCultureIgnoreCase) Then
            LoadWebParts()
        End If
    End Sub

    ''' <summary>
    ''' Builds the file from a list row element. InitStatuses clears the title and URL so that only
    ''' the row's ows_ attributes set them, and LoadProperties marks the object Verified.
    ''' </summary>
    Friend Sub New(ByVal fileNode As System.Xml.XmlElement, ByVal parentFolder As SPFolder, ByVal containingList As SPList)
        InitStatuses()
        m_ParentFolder = parentFolder
        m_ContainingList = containingList
        m_Metadata = New System.Collections.Specialized.NameValueCollection
        LoadProperties(fileNode)
        If FileType.Equals("aspx", StringComparison.InvariantCultureIgnoreCase) Then
            LoadWebParts()
        End If
    End Sub
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Reached through the containing list, so it throws a NullReferenceException after Dispose has
    ''' set m_ContainingList to Nothing; nearly every member depends on it.
    ''' </summary>
    Public ReadOnly Property ParentWeb() As SPWeb
        Get
            Return m_ContainingList.ParentWeb
        End Get
    End Property

#Region " Remote Access Layer "
    ''' <summary>
    ''' Shared with the parent web; all SOAP, CSOM, RPC and REST calls below go through this one
    ''' request manager.
    ''' </summary>
    Public ReadOnly Property RequestManager() As Pelvera.SharePoint.Remoting.RequestManagement.HttpRequestManager Implements RequestManagement.IRemoteObject.RequestManager
        Get
            Return Me.ParentWeb.RequestManager
        End Get
    End Property
#End Region

    Public ReadOnly Property ContainingList() As SPList
        Get
            Return m_ContainingList
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return m_Title
        End Get
    End Property

    Public ReadOnly Property HasWebParts() As Boolean
        Get
            Return m_HasWebParts
        End Get
    End Property

    ''' <summary>
    ''' Creates the collection on first read, and only for .aspx files, from the node that
    ''' LoadWebParts stored; for any other file type it returns Nothing.
    ''' </summary>
    Public ReadOnly Property WebParts() As SPWebPartCollection
        Get
            If m_FileType.Equals("aspx", StringComparison.InvariantCultureIgnoreCase) AndAlso mWebParts Is Nothing Then
                mWebParts = New SPWebPartCollection(m_WebPartsESXNode, ParentWeb, AbsoluteUrl)
            End If

            Return mWebParts
        End Get
    End Property

    ''' <summary>
    ''' Joins every pending m_Metadata value and counts its ASCII bytes, so values "ab" and "cde"
    ''' give "5". The result is cached, so later SetMetadataValue calls do not change it, and any
    ''' exception is swallowed, returning whatever the cache held.
    ''' </summary>
    Public ReadOnly Property MetadataSize() As String
        Get
            Try
                If String.IsNullOrEmpty(m_MetadataSize) Then
                    Dim sb As New StringBuilder
                    For Each Key As String In m_Metadata.Keys
                        Dim columnValue As String = m_Metadata.Item(Key)
                        sb.Append(columnValue)
                    Next
                    m_MetadataSize = System.Text.Encoding.ASCII.GetBytes(sb.ToString).Length.ToString
                End If
            Catch ex As Exception
            End Try
            Return m_MetadataSize
        End Get
    End Property

    ''' <summary>
    ''' Same measure over m_MetadataProperties instead. When that table is Nothing the loop throws,
    ''' the exception is swallowed, and the empty cached text is returned.
    ''' </summary>
    Public ReadOnly Property MetadataSizeFromProperties() As String
        Get
            Try
                If String.IsNullOrEmpty(m_MetadataSize) Then
                    Dim sb As New StringBuilder
                    For Each Key As String In m_MetadataProperties.Keys
                        Dim columnValue As String = CType(m_MetadataProperties.Item(Key), String)
                        sb.Append(columnValue)
                    Next
                    m_MetadataSize = System.Text.Encoding.ASCII.GetBytes(sb.ToString).Length.ToString
                End If
            Catch ex As Exception
            End Try
            Return m_MetadataSize
        End Get
    End Property


    ''' <summary>
    ''' When no folder was supplied, derives one from the parent path of m_Url through
    ''' GetRelativeTreeLocation and keeps it for later calls.
    ''' </summary>
    Public ReadOnly Property ParentFolder() As SPFolder
        Get
            If m_ParentFolder Is Nothing Then
                Dim folderRelativeUrl As String = HttpRequestManager.GetRelativeTreeLocation(m_Url)
                m_ParentFolder = New SPFolder(String.Empty, folderRelativeUrl, Nothing, Me.ContainingList)
            End If
            Return m_ParentFolder
        End Get
    End Property

    Public ReadOnly Property Title() As String
        Get
            Return m_Title
        End Get
    End Property

    Public ReadOnly Property Url() As String
        Get
            Return m_Url
        End Get
    End Property

    ''' <summary>
    ''' Prepends "/" to m_Url on the stored field itself, so Url also changes after the first call.
    ''' If the web URL ends with the list's server-relative URL, that suffix is cut off before the
    ''' file path is appended: a web URL ending in "/Docs", list URL "/Docs" and file "/Docs/a.txt"
    ''' give the web URL without "/Docs" followed by "/Docs/a.txt". Otherwise the file path is
    ''' appended to the web URL unchanged.
    ''' </summary>
    Public ReadOnly Property AbsoluteUrl() As String
        Get
            If Not (m_Url.StartsWith("/")) Then
                m_Url = "/" & m_Url
            End If
            Dim webUrl As String = ParentWeb.Url
            Dim listRelUrl As String = ContainingList.ServerRelativeUrl
            'Check for Root Sites
            If webUrl.EndsWith(listRelUrl, True, System.Globalization.CultureInfo.InvariantCulture) Then
                Return webUrl.Remove(webUrl.LastIndexOf(listRelUrl, StringComparison.InvariantCultureIgnoreCase)) & m_Url
            Else
                Return webUrl & m_Url
            End If
        End Get
    End Property


    ''' <summary>
    ''' Requests the version list once. The collection is assigned before the request, so a failure
    ''' is logged and the empty or partial collection is kept and returned on later calls without
    ''' retrying.
    ''' </summary>
    Public ReadOnly Property FileVersions() As SPFileVersionCollection
        Get
            Try
                If m_FileVersions Is Nothing Then
                    m_FileVersions = New SPFileVersionCollection(Me)
                    Me.ParentWeb.RequestManager.SendRequest(Pelvera.SharePoint.Remoting.RequestManagement.RequestType.CollectFileVersions, m_FileVersions, False, "")
                    ' Back-links and version IDs are set only when at least one version came back.
                    If m_FileVersions.Count > 0 Then
                        m_FileVersions.SetParentFile()
                        m_FileVersions.SetVersionID()
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "FileVersions", Me.AbsoluteUrl, ex.Message)
            End Try
            Return m_FileVersions
        End Get
    End Property

    ''' <summary>
    ''' Reloads when the table is missing or the status is NotVerified, so ResetStatus forces a
    ''' fresh load. The new Hashtable is created before LoadMetadata because the 2007 SOAP path
    ''' fills this table directly. Or evaluates both sides, which is harmless here.
    ''' </summary>
    Public ReadOnly Property Properties() As System.Collections.Hashtable
        Get
            If m_MetadataProperties Is Nothing Or m_Status = RemoteObjectStatus.NotVerified Then
                m_MetadataProperties = New System.Collections.Hashtable
                LoadMetadata()
            End If
            Return m_MetadataProperties
        End Get
    End Property


    ''' <summary>
    ''' Fetches once; the flag is set even if the fetch failed, so a failure is not retried until
    ''' ResetStatus clears it.
    ''' </summary>
    Public ReadOnly Property ListItemProperties() As System.Collections.Hashtable
        Get
            If Not (m_ListItemStatus) Then
                FetchListItemProperties()
                m_ListItemStatus = True
            End If
            Return m_ListItemProperties
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for a column absent from the table, since Hashtable yields Nothing for
    ''' missing keys.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal internalName As String) As Object
        Get
            If m_ListItemProperties Is Nothing Then
                m_ListItemProperties = New System.Collections.Hashtable()
                ' Reading ListItemProperties is what triggers FetchListItemProperties when
                ' m_ListItemStatus is False; the IIf result itself is discarded.
                IIf(Nothing Is Me.ListItemProperties, True, False)
            End If
            Return m_ListItemProperties.Item(internalName)
        End Get
    End Property

    Public ReadOnly Property AssociatedItem() As SPListItem
        Get
            ' And evaluates both sides, so the ListItemProperties getter runs, and may fetch, on
            ' every call, even when the item is already cached.
            If (m_AssociatedListItem Is Nothing) And (Not Me.ListItemProperties Is Nothing) Then

                m_AssociatedListItem = New SPListItem(m_FileXMLNode, Nothing, Me.ContainingList)
            End If
            Return m_AssociatedListItem
        End Get
    End Property

    Public ReadOnly Property ID() As Integer
        Get
            Return m_ID
        End Get
    End Property

    ''' <summary>
    ''' Parsed once and cached. For 2003 the Created_x0020_Date text is parsed with the invariant
    ''' culture as UTC; later families parse Created with the list's locale. A failed TryParse
    ''' leaves Date.MinValue, so the next call tries again, while an exception caches the current
    ''' UTC time instead.
    ''' </summary>
    Public ReadOnly Property TimeCreated() As Date
        Get
            If m_TimeCreated = Date.MinValue Then
                Dim htUserInfo As Hashtable = Nothing
                Try
                    htUserInfo = Me.ListItemProperties

                    If Not htUserInfo Is Nothing Then
                        If ((ParentWeb.Version.Family = SPVersionFamily.SharePoint2003) AndAlso (htUserInfo.ContainsKey("Created_x0020_Date"))) Then
                            Date.TryParse(htUserInfo.Item("Created_x0020_Date"), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal Or System.Globalization.DateTimeStyles.AssumeUniversal, m_TimeCreated)
                        ElseIf htUserInfo.ContainsKey("Created") Then
                            Dim language = New System.Globalization.CultureInfo(Me.ContainingList.Locale, False)
                            Date.TryParse(htUserInfo.Item("Created"), language, System.Globalization.DateTimeStyles.None, m_TimeCreated)
                        End If
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "TimeCreated", ex.Message)
                    m_TimeCreated = Date.UtcNow
                Finally
                    htUserInfo = Nothing
                End Try
            End If
            Return m_TimeCreated
        End Get
    End Property

    ''' <summary>
    ''' Same scheme as TimeCreated using Last_x0020_Modified for 2003 and Modified otherwise; an
    ''' exception caches the current UTC time.
    ''' </summary>
    Public ReadOnly Property TimeModified() As Date
        Get
            If m_TimeLastModified = Date.MinValue Then
                Dim htUserInfo As Hashtable = Nothing
                Try
                    htUserInfo = ListItemProperties

                    If Not htUserInfo Is Nothing Then
                        If ((ParentWeb.Version.Family = SPVersionFamily.SharePoint2003) AndAlso (htUserInfo.ContainsKey("Last_x0020_Modified"))) Then
                            Date.TryParse(htUserInfo.Item("Last_x0020_Modified"), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AdjustToUniversal Or System.Globalization.DateTimeStyles.AssumeUniversal, m_TimeLastModified)
                        ElseIf htUserInfo.ContainsKey("Modified") Then
                            Dim language = New System.Globalization.CultureInfo(Me.ContainingList.Locale, False)
                            Date.TryParse(htUserInfo.Item("Modified"), language, System.Globalization.DateTimeStyles.None, m_TimeLastModified)
                        End If
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "TimeModified", ex.Message)
                    m_TimeLastModified = Date.UtcNow
                Finally
                    htUserInfo = Nothing
                End Try
            End If
            Return m_TimeLastModified
        End Get
    End Property

    ''' <summary>
    ''' A value containing "\" is kept as it is; any other value is passed to QueryUserName as a
    ''' display name. An empty result leaves the field empty, so the lookup runs again on the next
    ''' call.
    ''' </summary>
    Public ReadOnly Property Author() As String
        Get
            If m_CreatedBy = String.Empty Then
                Dim htTemp As Hashtable = Nothing
                Try
                    htTemp = ListItemProperties
                    If Not htTemp Is Nothing AndAlso htTemp.ContainsKey("Author") Then
                        m_CreatedBy = htTemp.Item("Author").ToString
                        If Not m_CreatedBy.Contains("\") Then
                            m_CreatedBy = ParentWeb.QueryUserName(m_CreatedBy, UserNameQueryType.DisplayName)
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Author", ex.Message)
                    m_CreatedBy = ""
                Finally
                    htTemp = Nothing
                End Try
            End If
            Return m_CreatedBy
        End Get
    End Property

    ''' <summary>
    ''' Same resolution as Author, using the Editor column.
    ''' </summary>
    Public ReadOnly Property ModifiedBy() As String
        Get
            If m_ModifiedBy = String.Empty Then
                Dim htTemp As Hashtable = Nothing
                Try
                    htTemp = ListItemProperties
                    If Not htTemp Is Nothing AndAlso htTemp.ContainsKey("Editor") Then
                        m_ModifiedBy = htTemp.Item("Editor").ToString
                        If Not m_ModifiedBy.Contains("\") Then
                            m_ModifiedBy = ParentWeb.QueryUserName(m_ModifiedBy, UserNameQueryType.DisplayName)
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "ModifiedBy", ex.Message)
                    m_ModifiedBy = ""
                Finally
                    htTemp = Nothing
                End Try
            End If
            Return m_ModifiedBy
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing when the ContentType key is absent, so each call checks the table again; the
    ''' dictionary loader stores the content type's name under this key.
    ''' </summary>
    Public ReadOnly Property ContentTypeName() As String
        Get
            If m_ContentType Is Nothing Then
                Dim htTemp As Hashtable = Nothing
                Try
                    htTemp = ListItemProperties
                    If Not htTemp Is Nothing AndAlso htTemp.ContainsKey("ContentType") Then
                        m_ContentType = htTemp.Item("ContentType").ToString
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "ContentTypeName", ex.Message)
                    m_ContentType = ""
                Finally
                    htTemp = Nothing
                End Try
            End If
            Return m_ContentType
        End Get
    End Property

    Public ReadOnly Property FileType() As String
        Get
            Return m_FileType
        End Get
    End Property

    Public ReadOnly Property AuthorID() As String
        Get
            Return m_AuthorID
        End Get
    End Property

    Public ReadOnly Property EditorID() As String
        Get
            Return m_EditorID
        End Get
    End Property

    Public ReadOnly Property LinkUrl() As String
        Get
            Return m_LinkUrl
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw _ModerationStatus text; a missing key leaves Nothing and the next call
    ''' checks again.
    ''' </summary>
    Public ReadOnly Property ApprovalStatus() As String
        Get
            If m_ApprovalStatus Is Nothing Then
                Dim htTemp As Hashtable = Nothing
                Try
                    htTemp = ListItemProperties
                    If Not htTemp Is Nothing AndAlso htTemp.ContainsKey("_ModerationStatus") Then
                        m_ApprovalStatus = htTemp.Item("_ModerationStatus").ToString
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "ApprovalStatus", ex.Message)
                    m_ApprovalStatus = ""
                Finally
                    htTemp = Nothing
                End Try
            End If
            Return m_ApprovalStatus
        End Get
    End Property

    ''' <summary>
    ''' A key present with a Nothing value becomes an empty string, so the field is no longer
    ''' Nothing and is not looked up again.
    ''' </summary>
    Public ReadOnly Property ApproverComments() As String
        Get
            If m_AproverComments Is Nothing Then
                Dim htTemp As Hashtable = Nothing
                Try
                    htTemp = ListItemProperties
                    If Not htTemp Is Nothing AndAlso htTemp.ContainsKey("_ModerationComments") Then
                        If Not htTemp.Item("_ModerationComments") Is Nothing Then
                            m_AproverComments = htTemp.Item("_ModerationComments").ToString
                        Else
                            m_AproverComments = String.Empty
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "ApprovalStatus", ex.Message)
                    m_AproverComments = ""
                Finally
                    htTemp = Nothing
                End Try
            End If
            Return m_AproverComments
        End Get
    End Property

    ''' <summary>
    ''' Before 2010, VerifyStatus reads Properties and may trigger a SOAP load. From 2010,
    ''' VerifyStatusCSOM queries only while the status is not Verified, and because the loaders mark
    ''' the object Verified, this usually returns the cached flag until ResetStatus is called.
    ''' </summary>
    Public ReadOnly Property Exists() As Boolean
        Get
            If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                VerifyStatus()
            Else
                VerifyStatusCSOM()
            End If
            Return m_FileExists
        End Get
    End Property

    ''' <summary>
    ''' Strips every "V" from the cached UI version label and converts the rest with
    ''' SPUtility.ConvertToVersion; both families read the same field.
    ''' </summary>
    Public ReadOnly Property Version() As System.Version
        Get
            If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
                Return SPUtility.ConvertToVersion(m_TempStr2.Replace("V", ""))
            Else
                Return SPUtility.ConvertToVersion(m_TempStr2.Replace("V", ""))
            End If
        End Get
    End Property


    ''' <summary>
    ''' Asks the server through CSOM on every call; nothing is cached.
    ''' </summary>
    Public ReadOnly Property VersionCount() As Integer
        Get
            Return Me.ParentWeb.RequestManager.CSOM.GetVersionsCount(Me.Url, ParentWeb)
        End Get
    End Property

    Public ReadOnly Property Remarks() As String
        Get
            Return m_TempStr1
        End Get
    End Property

    ''' <summary>
    ''' Parses the cached size text; empty or non-numeric text yields 0.
    ''' </summary>
    Public ReadOnly Property Size() As Long
        Get
            Dim fileSize As Long = 0
            Long.TryParse(m_TempStr3, fileSize)
            Return fileSize
        End Get
    End Property

    Public ReadOnly Property CheckInComment() As String
        Get
            Return m_TempStr4
        End Get
    End Property

    Public ReadOnly Property IsCheckedOut() As Boolean
        Get
            Return m_IsCheckedOut
        End Get
    End Property

    ''' <summary>
    ''' Reads Properties, which may trigger a load, and returns True only when ContentTypeId starts
    ''' with the prefix 0x010108.
    ''' </summary>
    Public ReadOnly Property IsWikiPage() As Boolean
        Get
            If Me.Properties.ContainsKey("ContentTypeId") Then
                If (Me.Properties("ContentTypeId").ToString.StartsWith("0x010108")) Then
                    Return True
                Else

                End If
            Else
                Return False
            End If
        End Get

    End Property

    Public ReadOnly Property CheckedOutBy() As String
        Get
            Return m_CheckedOutBy
        End Get
    End Property


    Public Property DateParsingMask() As String
        Get
            Return m_DateParsingMask
        End Get
        Set(ByVal value As String)
            m_DateParsingMask = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the live list rather than a copy, so callers add their unresolved fields to this
    ''' object directly.
    ''' </summary>
    Public ReadOnly Property UnresolvedTaxonomyFields() As List(Of SPField)
        Get
            Return m_UnresolvedTaxanomyField
        End Get
    End Property
    ''' <summary>
    ''' Setting Nothing makes the next SetMetadataValue or SetMetadataValueIfUnavail create a new
    ''' collection and reload item properties.
    ''' </summary>
    Public Property Metadata() As System.Collections.Specialized.NameValueCollection
        Get
            Return m_Metadata
        End Get
        Set(ByVal value As System.Collections.Specialized.NameValueCollection)
            m_Metadata = value
        End Set
    End Property
    Public ReadOnly Property OrginialCreatedBy() As String
        Get
            Return Me.m_OriginalAuthor
        End Get
    End Property
    Public ReadOnly Property OrginialModifiedBy() As String
        Get
            Return Me.m_OriginalEditor
        End Get
    End Property
    Public ReadOnly Property FileXMLNode() As System.Xml.XmlElement
        Get
            Return m_FileXMLNode
        End Get
    End Property

#End Region

#Region " Public Methods "
    ''' <summary>Checkout input file path</summary>'
    Public Function CheckOut() As Boolean
        ' 2007 and earlier check out over SOAP with the list-relative path from
        ' ConvertToServerRelativeURL; later families pass Url to CSOM unchanged.
        If ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
            Return ParentWeb.RequestManager.Soap.CheckOut(ParentWeb.Url, ConvertToServerRelativeURL(Url))
        Else
            Return ParentWeb.RequestManager.CSOM.CheckOut(Me.ParentWeb, Me.Url)
        End If
    End Function

    ''' <summary>Checkin input file path</summary>
    ''' <param name="comments">set to empty string</param>
    Public Function CheckIn(ByVal comments As String) As Boolean

        ' This overload always performs a minor check-in.
        If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
            Return Me.ParentWeb.RequestManager.Soap.CheckIn(Me.ParentWeb.Url, ConvertToServerRelativeURL(Me.Url), comments, RequestManagement.CheckInType.MinorCheckin)
        Else
            Return ParentWeb.RequestManager.CSOM.CheckIn(Me.ParentWeb, Me.Url, comments, Microsoft.SharePoint.Client.CheckinType.MinorCheckIn)
        End If
    End Function

    ''' <summary>
    ''' Passes the library's own CheckInType to either channel; the result is returned as Object.
    ''' </summary>
    Public Function CheckIn(ByVal comments As String, ByVal versioning As Pelvera.SharePoint.Remoting.RequestManagement.CheckInType) As Object

        If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
            Return Me.ParentWeb.RequestManager.Soap.CheckIn(Me.ParentWeb.Url, ConvertToServerRelativeURL(Me.Url), comments, versioning)
        Else
            Return ParentWeb.RequestManager.CSOM.CheckIn(Me.ParentWeb, Me.Url, comments, versioning)
        End If

    End Function

    ''' <summary>Undo checkout input file path</summary>'
    Public Function UndoCheckOut() As Boolean
        If ParentWeb.RequestManager.VersionFamily <= SPVersionFamily.SharePoint2007 Then
            Return ParentWeb.RequestManager.Soap.UndoCheckOut(ParentWeb.Url, ConvertToServerRelativeURL(Url))
        Else
            Return ParentWeb.RequestManager.CSOM.UndoCheckOut(Me.ParentWeb, Me.Url)
        End If
    End Function

    Public Function OverwriteCheckIn(ByVal comments As String) As Boolean
        ' On 2010 and later this performs an overwrite check-in through CSOM. Earlier families
        ' send the overwrite type over SOAP.
        If ParentWeb.Version.Family <= SPVersionFamily.SharePoint2007 Then
            Return ParentWeb.RequestManager.Soap.CheckIn(ParentWeb.Url, ConvertToServerRelativeURL(Url), comments, RequestManagement.CheckInType.OverwriteCheckin)
        Else
            Return ParentWeb.RequestManager.CSOM.CheckIn(Me.ParentWeb, Me.Url, comments, Microsoft.SharePoint.Client.CheckinType.OverwriteCheckIn)
        End If
    End Function


    ''' <summary>Get file contents in the form of Stream</summary>
    Public Function OpenBinary() As IO.Stream
        Dim contentStream As New MemoryStream
        If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
            contentStream = ParentWeb.RequestManager.CSOM.GetFileContent(ParentWeb, m_Url)
        Else
            contentStream = ParentWeb.RequestManager.DownloadDocument(ParentWeb.Url, AbsoluteUrl, Nothing)
        End If
        contentStream.Position = 0
        Return contentStream
    End Function

    ''' <summary>The actual binary data of the file.
    ''' The client can use HTTP GET to get the file and be informed about the result. The body of the HTTP response is the file content.</summary>
    Public Function WriteBinaryTo(ByVal writer As BinaryWriter) As Boolean
        ' The 2010 and later result comes from CSOM; the older path returns True regardless of how
        ' DownloadDocument went.
        If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
            Return ParentWeb.RequestManager.CSOM.GetFileContent(ParentWeb, m_Url, writer)
        Else
            ParentWeb.RequestManager.DownloadDocument(ParentWeb.Url, AbsoluteUrl, writer)
            Return True
        End If
    End Function

    ''' <summary>Save a file</summary>
    ''' <param name="contentStream">A stream containing the bytes of the file after update.</param>
    ''' <param name="comment">Information for check-in</param>
    ''' <param name="refillMetadata">Fill metadata after upload</param>
    ''' <param name="allowWriteStreamBuffering">Enable write stream buffering while uploading to increase the upload speed on raw stream</param>
    ''' <remarks></remarks>
    Public Function SaveBinary(ByVal contentStream As IO.Stream, ByVal comment As String, ByVal refillMetadata As Boolean, Optional ByVal allowWriteStreamBuffering As Boolean = True) As Boolean
        m_TempStr4 = comment 'Used for metadata update  when file upload is successful

        ' Buffering is on if either the caller or the request manager asks for it, so passing
        ' False only turns it off when the manager's setting is also off.
        allowWriteStreamBuffering = (allowWriteStreamBuffering Or ParentWeb.RequestManager.AllowWriteStreamBuffering)

        Dim value As Boolean = False
        ' With refillMetadata the path passed is made list-relative by ConvertToServerRelativeURL;
        ' otherwise ConvertURLToServerRelativeURL is used and the size text m_TempStr3 is passed
        ' as well. Both calls send the pending m_Metadata and the version text m_TempStr2.
        If refillMetadata Then
            value = ParentWeb.RequestManager.Rpc.UploadDocument_WithMetadata(ParentWeb.Url, ConvertToServerRelativeURL(Me.Url), contentStream, comment, m_Metadata, m_TempStr2, allowWriteStreamBuffering)
        Else
            value = ParentWeb.RequestManager.Rpc.UploadDocument(ParentWeb.Url, ConvertURLToServerRelativeURL(m_Url), contentStream, comment, m_Metadata, m_TempStr2, m_TempStr3, allowWriteStreamBuffering)
        End If

        Return value
    End Function

    ''' <summary>
    ''' Strips the list's ServerRelativeUrl prefix, compared case-insensitively, then one leading
    ''' slash. For list "/sites/a/Docs" and "/sites/a/Docs/Sub/b.txt" it returns "Sub/b.txt"; a URL
    ''' without that prefix only loses its leading slash. Unlike ConvertToServerRelativeURL it never
    ''' uses OriginalServerRelativeUrl.
    ''' </summary>
    Private Function ConvertURLToServerRelativeURL(ByVal url As String) As String
        Dim newUrl As String = url
        Dim listServerRootUrl As String = String.Empty
        listServerRootUrl = Me.ContainingList.ServerRelativeUrl

        If (url.StartsWith(listServerRootUrl, StringComparison.InvariantCultureIgnoreCase)) Then
            newUrl = url.Substring(listServerRootUrl.Length)
        End If

        If (newUrl.StartsWith("/")) Then
            newUrl = newUrl.Substring(1)
        End If

        Return newUrl

    End Function


    ''' <summary>
    ''' The Using block disposes the caller's stream on every path. 2013 uploads through CreateFile
    ''' and converts its returned text with CType, so that text must convert to a Boolean; 2010
    ''' uploads through CSOM with the pending metadata. Other families reach End Using with no
    ''' Return and yield False.
    ''' </summary>
    Public Function SaveBinary(ByVal contentStream As IO.Stream, ByVal comment As String) As Boolean
        Using stream As IO.Stream = contentStream
            m_TempStr4 = comment 'Used for  metadata update  when file upload is successful
            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2013 Then
                Return CType(Me.CreateFile(stream), Boolean)
            ElseIf ParentWeb.Version.Family = SPVersionFamily.SharePoint2010 Then
                Return ParentWeb.RequestManager.CSOM.SaveBinary(ParentWeb, Me.Name, stream, Url, m_Metadata, m_TempStr2, m_TempStr3, comment)
            End If
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole stream into memory and attaches it over SOAP to the item with itemId, using
    ''' this file's Name as the attachment name.
    ''' </summary>
    Public Function SaveAttachment(ByVal itemId As String, ByVal stream As IO.Stream) As Boolean
        Dim bytes() As Byte = SPUtility.ToByteArray(stream)
        Return Me.ParentWeb.RequestManager.Soap.AddAttachments(Me.ParentWeb.Url, Me.ContainingList.ID.ToString, itemId, Me.Name, bytes)
    End Function


    ''' <summary>
    ''' Uploads through REST to the files/add endpoint of this file's folder, overwriting any file
    ''' of the same name.
    ''' </summary>
    Public Function CreateFile(ByVal contentStream As IO.Stream) As String
        Dim descriptor As SPFile = Nothing
        Dim propertyList As XmlNodeList = Nothing
        Dim fileServerRelativeUrl As String = String.Empty
        Dim stream As IO.Stream = contentStream
        ' Stores the folder part of Url on the shared request manager, where other calls can see
        ' it. Url must contain "/", because LastIndexOf returns -1 otherwise and Remove throws.
        Me.ParentWeb.RequestManager.ServerRelativeURL = Me.Url.Remove(Me.Url.LastIndexOf("/"))
        ' Single quotes are doubled for the quoted name in the endpoint, so "O'Neil.docx" becomes
        ' "O''Neil.docx".
        Dim webUrl As String = HttpRequestManager.GetManagementUrl(Me.ContainingList.ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.GetFolderByRelativeURL) + "/files/add(url='" & Me.Name.Replace("'", "''") & "',overwrite=true)"
        Using memstream As New IO.MemoryStream
            ' Copies from the stream's current position into memory, so a caller that has already
            ' read the stream must rewind it first; the caller's stream is not disposed here.
            stream.CopyTo(memstream)
            Return Me.ParentWeb.RequestManager.Rest.UploadChunkedFile(webUrl, Me.ContainingList.ParentWeb.Url, memstream)
        End Using
    End Function

    ''' <summary>
    ''' Renames over SOAP by item ID and list ID, whatever the version family. When the cached
    ''' IsCheckedOut is False it checks the file out first and, in Finally, overwrite-checks it in
    ''' again; any failure along the way makes the result False.
    ''' </summary>
    Public Function Rename(ByVal newName As String) As Boolean
        Dim checkedOut As Boolean = False
        Dim result As Boolean = False
        Try
            If Not Me.IsCheckedOut Then
                Me.RequestManager.Soap.CheckOut(ParentWeb.Url, Me.AbsoluteUrl)
                checkedOut = True
            End If
            result = Me.RequestManager.Soap.RenameFileFolderItem(ParentWeb.Url, newName, Me.ID.ToString, Me.ContainingList.ID.ToString)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Rename-Soap", ex.Message)
            result = False
        Finally
            Try
                If checkedOut Then Me.RequestManager.Soap.CheckIn(ParentWeb.Url, Me.AbsoluteUrl, "", RequestManagement.CheckInType.OverwriteCheckin)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Rename-Soap", ex.Message)
                result = False
            End Try
        End Try

        Return result
    End Function

    ''' <summary>Delete the current file</summary>
    Public Function Delete() As Boolean

        ' 2010 and later delete through CSOM by Url. Earlier families send a SOAP UpdateListItems
        ' batch with one Delete command that identifies the item by ID and FileRef.
        If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
            Return ParentWeb.RequestManager.CSOM.DeleteFileFolder(ParentWeb, Url)
        Else
            Try

                Dim methodObj As New XMethodListItem
                methodObj.Cmd = "Delete"
                methodObj.ID = "1"
                methodObj.Field.Add(New XFieldListItem("ID", Me.ID.ToString))
                methodObj.Field.Add(New XFieldListItem("FileRef", Me.AbsoluteUrl))
                Dim nodeSoapResponse As System.Xml.XmlElement = Me.ParentWeb.RequestManager.Soap.UpdateListItems(Me.ParentWeb.Url, String.Empty, Me.ContainingList.ID.ToString, String.Empty, methodObj)

                ' The SOAP response signals failure through an ErrorText child of its first
                ' element; without one the delete counts as done, so the object is marked
                ' unverified and non-existent.
                If nodeSoapResponse.FirstChild("ErrorText") Is Nothing Then
                    'Set The status to unverified.
                    m_Status = RequestManagement.RemoteObjectStatus.NotVerified
                    'ReInit the Statuses
                    m_FileExists = False
                    Return True
                Else
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Delete-Soap", nodeSoapResponse.FirstChild("ErrorText").InnerText)
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Delete-Soap-Outer", ex.Message)
            End Try

            Return False
        End If
    End Function
#End Region

#Region " Metadata Manipulation Functions "

    ''' <summary>
    ''' Adds or replaces the DateTimeKind for one column, recreating the dictionary if it was set to
    ''' Nothing; Update hands this map to CSOM.
    ''' </summary>
    Public Function SetDateTimeList(ByVal columnName As String, ByVal value As DateTimeKind)
        If m_DateTimeKindList Is Nothing Then
            m_DateTimeKindList = New Dictionary(Of String, DateTimeKind)
        End If

        If Not m_DateTimeKindList.ContainsKey(columnName) Then
            m_DateTimeKindList.Add(columnName, value)
        Else
            m_DateTimeKindList(columnName) = value
        End If
    End Function

    Public Function SetMetadataValue(ByVal columnInternalName As String, ByVal columnValueRpcText As String) As String
        ' A missing collection is recreated and the item properties are reloaded over SOAP before
        ' the value is stored.
        If m_Metadata Is Nothing Then
            m_Metadata = New System.Collections.Specialized.NameValueCollection
            LoadItemProperties()
        End If
        If Me.ParentWeb.RequestManager.VersionFamily > SPVersionFamily.SharePoint2007 Then
            If String.Compare("URL", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                If String.IsNullOrEmpty(columnValueRpcText) Then
                    m_LinkUrl = String.Empty
                Else
                    If columnValueRpcText.IndexOf("http://") >= 0 Then
                        m_LinkUrl = columnValueRpcText.Substring(columnValueRpcText.IndexOf("http://"))
                    ElseIf columnValueRpcText.IndexOf("https://") >= 0 Then
                        m_LinkUrl = columnValueRpcText.Substring(columnValueRpcText.IndexOf("https://"))
                    Else
                        m_LinkUrl = String.Empty
                    End If
                End If
            End If
        Else
            ' Before 2010, five standard columns are renamed to their vti_ property names, URL
            ' keeps its name and only sets LinkUrl, and every other name is mapped through
            ' RpcText.GetRpcInternalName.
            If String.Compare("Title", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_title"
            ElseIf String.Compare("Description", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_description"
            ElseIf String.Compare("ImageCreateDate", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_imgdate"
            ElseIf String.Compare("Expiration_x0020_Date", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_expiredate"
            ElseIf String.Compare("Categories", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_categories"
            ElseIf String.Compare("URL", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                If String.IsNullOrEmpty(columnValueRpcText) Then
                    m_LinkUrl = String.Empty
                Else
                    If columnValueRpcText.IndexOf("http://") >= 0 Then
                        m_LinkUrl = columnValueRpcText.Substring(columnValueRpcText.IndexOf("http://"))
                    ElseIf columnValueRpcText.IndexOf("https://") >= 0 Then
                        m_LinkUrl = columnValueRpcText.Substring(columnValueRpcText.IndexOf("https://"))
                    Else
                        m_LinkUrl = String.Empty
                    End If
                End If
            Else
                columnInternalName = Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(columnInternalName)
            End If
        End If
        ' Set replaces any earlier value for the key, so each column holds one pending value.
        m_Metadata.Set(columnInternalName, columnValueRpcText)
    End Function


    ''' <summary>
    ''' Uses the same name mapping as SetMetadataValue, except that the URL value is stored in
    ''' LinkUrl as given. LinkUrl is updated even when the column already has a pending value.
    ''' </summary>
    Public Function SetMetadataValueIfUnavail(ByVal columnInternalName As String, ByVal columnValueRpcText As String) As String
        If m_Metadata Is Nothing Then
            m_Metadata = New System.Collections.Specialized.NameValueCollection
            LoadItemProperties()
        End If

        If Me.ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
            If String.Compare("Title", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_title"
            ElseIf String.Compare("Description", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_description"
            ElseIf String.Compare("ImageCreateDate", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_imgdate"
            ElseIf String.Compare("Expiration_x0020_Date", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_expiredate"
            ElseIf String.Compare("Categories", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                columnInternalName = "vti_categories"
            ElseIf String.Compare("URL", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                m_LinkUrl = columnValueRpcText
            Else
                columnInternalName = Pelvera.Windows.Application.Text.RpcText.GetRpcInternalName(columnInternalName)
            End If
        Else
            If String.Compare("URL", columnInternalName, True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                m_LinkUrl = columnValueRpcText
            End If

        End If

        ' Array.IndexOf compares keys with exact case, so only a name not already present in that
        ' exact form is added.
        If (Array.IndexOf(m_Metadata.AllKeys, columnInternalName) = -1) Then
            m_Metadata.Set(columnInternalName, columnValueRpcText)
        End If
    End Function

    ''' <summary>
    ''' Overwrites only a key already pending, applies no name mapping, and does nothing when the
    ''' collection is Nothing.
    ''' </summary>
    Public Function SetMetadataValueIfAvail(ByVal columnInternalName As String, ByVal columnValueRpcText As String) As String
        If Not m_Metadata Is Nothing Then
            If Not (Array.IndexOf(m_Metadata.AllKeys, columnInternalName) = -1) Then
                m_Metadata.Item(columnInternalName) = columnValueRpcText
            End If
        End If
    End Function
#End Region

    ''' <summary>
    ''' Before 2010, every pending value goes into one SOAP Update command and any failure ends in a
    ''' RemotingException; from 2010 a single CSOM call writes the metadata.
    ''' </summary>
    Public Sub Update()
        If ParentWeb.RequestManager.VersionFamily < SPVersionFamily.SharePoint2010 Then
            Dim objXMethodListItem As New XMethodListItem
            'Create the Field List for the update call
            Dim flgSuccess As Boolean = True
            Dim strErrorText As String = String.Empty
            Try
                ' ID and FileRef identify the item, then each pending column is added; a column
                ' that fails to add is logged and skipped.
                If Not m_Metadata Is Nothing Then

                    objXMethodListItem.ID = "1"
                    objXMethodListItem.Cmd = "Update"
                    objXMethodListItem.Field.Add(New XFieldListItem("ID", Me.ID.ToString))
                    objXMethodListItem.Field.Add(New XFieldListItem("FileRef", Me.AbsoluteUrl))

                    Dim colName As String
                    For Each colName In m_Metadata.Keys
                        Try
                            objXMethodListItem.Field.Add(New XFieldListItem(colName, m_Metadata.Item(colName)))
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "UpdateMetadata", "Preparation", colName, ex.Message)
                        End Try
                    Next
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "UpdateMetadata", ex.Message)
            End Try

            ' ID and FileRef make the count at least two whenever metadata exists, so the else
            ' branch is reached only when m_Metadata is Nothing or preparation failed before they
            ' were added.
            If objXMethodListItem.Field.Count >= 1 Then

                Try
                    Dim retNode As System.Xml.XmlElement
                    Dim folderRelativeUrl As String = Me.ParentFolder.FolderUrl
                    ' For a file at the list root, the parent folder's relative URL equals the
                    ' list URL, and the list's OriginalServerRelativeUrl is sent as the folder
                    ' instead.
                    If String.Equals(Me.ParentFolder.RelativeUrl.Trim, Me.ContainingList.ServerRelativeUrl.Trim, StringComparison.InvariantCultureIgnoreCase) Then
                        folderRelativeUrl = Me.ContainingList.OriginalServerRelativeUrl
                    End If
                    retNode = Me.RequestManager.Soap.UpdateListItems(ParentWeb.Url, folderRelativeUrl, Me.ContainingList.ID.ToString, Me.ContainingList.Version, objXMethodListItem)
                    Dim strNewPlaceID As String = String.Empty
                    Dim strOldPlaceID As String = String.Empty
                    If Not retNode Is Nothing Then
                        Dim objNodeLstResult As XmlElement = Nothing
                        Dim objXMLNodeResults As XmlElement = Nothing
                        Dim newPlaceID As XmlElement = Nothing
                        Dim oldPlaceID As XmlElement = Nothing
                        Try
                            ' The result element is the response's first child: its first child
                            ' holds the error code and its last child the returned row.
                            objNodeLstResult = retNode.FirstChild
                            If Not objNodeLstResult Is Nothing Then
                                objXMLNodeResults = objNodeLstResult.FirstChild
                                newPlaceID = objNodeLstResult.LastChild
                                If Not objXMLNodeResults Is Nothing AndAlso Not newPlaceID Is Nothing Then
                                    ' Only the code 0x00000000 counts as success, and the returned
                                    ' row is reloaded so ID, version and the property tables match
                                    ' the server.
                                    If (objXMLNodeResults.InnerText = "0x00000000") Then
                                        LoadProperties(newPlaceID)
                                    Else
                                        flgSuccess = False
                                        oldPlaceID = objXMLNodeResults.NextSibling
                                        ' When the error element's next sibling is the last child,
                                        ' both texts are combined, e.g. "{row text}-({code
                                        ' text})". The exception is caught by the Catch just
                                        ' below, its message is kept in strErrorText and thrown
                                        ' again as a new RemotingException at the end.
                                        If oldPlaceID IsNot Nothing AndAlso oldPlaceID Is newPlaceID Then
                                            strOldPlaceID = objXMLNodeResults.InnerText
                                            strNewPlaceID = oldPlaceID.InnerText
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "UpdateMetadata", "Result is not obtained from the server", objXMLNodeResults.OuterXml)
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "UpdateMetadata", "Result is not obtained from the server", oldPlaceID.OuterXml)
                                            Throw New RemotingException(String.Format("{0}-({1})", strNewPlaceID, strOldPlaceID))
                                        End If
                                    End If
                                End If
                            Else
                                flgSuccess = False
                                strErrorText = "Server returns no response to the client request"
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "UpdateMetadata", "Result is not obtained from the server", retNode.OuterXml)
                            End If
                        Catch ex As Exception
                            flgSuccess = False
                            strErrorText = ex.Message
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "UpdateMetadata", "Loading new item", retNode.OuterXml, ex.Message)
                        End Try
                    End If
                Catch ex As RemotingException
                    ' A RemotingException from the SOAP call itself passes to the caller
                    ' unchanged.
                    Throw ex
                Catch ex As Exception
                    flgSuccess = False
                    strErrorText = "Unable to complete the client request"
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "UpdateMetadata", "Loading new item", ex.Message)
                End Try

            Else
                ' No fields to send is logged but counts as success, so no exception is thrown.
                flgSuccess = True
                strErrorText = "Unable to perform the client request as there is no metadata values specified in the request."
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "UpdateMetadata", "Loading new item", strErrorText)
            End If
            ' Any failure recorded above reaches the caller as a RemotingException; if the error
            ' path never set strErrorText, the message stays empty.
            If Not flgSuccess Then
                Throw New RemotingException(strErrorText)
            End If
        Else
            ' Passes the pending values, the per-column DateTimeKind map, the check-in comment and
            ' the size and version texts together.
            Me.RequestManager.CSOM.UpdateFileObject(Me.ParentWeb, Me.ContainingList, Me.m_Url, Me.Metadata, Me.m_DateTimeKindList, Me.CheckInComment, Me.m_TempStr3, Me.m_TempStr2)
        End If

    End Sub

#Region " Internal Functions "

    ''' <summary>
    ''' Dispatches by version family, and each branch skips the server when the status is already
    ''' Verified, so a repeat call costs nothing until ResetStatus. Any exception sets the Error
    ''' status and is logged.
    ''' </summary>
    Friend Sub LoadMetadata()

        Dim tempID As Integer = m_ID
        Dim objNode As XmlNode = Nothing
        Try

            m_VerifiedTime = Date.Now
            ' SOAP loads here take the list-relative path rather than the absolute URL.
            Dim escapedFileName As String = ConvertToServerRelativeURL(Me.Url)

            If Not (m_ListItemProperties Is Nothing OrElse Not m_ListItemProperties.Contains("ID")) Then
                tempID = CType(m_ListItemProperties.Item("ID"), Integer)
            End If

            If ParentWeb.Version.Family = SPVersionFamily.SharePoint2003 Then
                If Not m_Status = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified Then
                    ' 2003 returns a row node, which LoadProperties then parses into both tables
                    ' and the cached fields.
                    If ParentWeb.RequestManager.Soap.LoadItemProperites(ParentWeb.Url, Me.ContainingList.ID.ToString, escapedFileName, Me.ID <> 0, objNode) Then
                        m_Status = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified
                        LoadProperties(CType(objNode, XmlElement))
                    Else
                        'Cache the status
                        m_Status = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
                    End If
                End If
            ElseIf ParentWeb.Version.Family = SPVersionFamily.SharePoint2007 Then
                If Not m_Status = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified Then
                    ' 2007 fills m_MetadataProperties directly, which is why Properties creates
                    ' that table before calling this.
                    If ParentWeb.RequestManager.Soap.LoadItemProperites(ParentWeb.Url, Me.AbsoluteUrl, Me.m_MetadataProperties) Then
                        m_Status = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified
                    Else
                        'Cache the status
                        m_Status = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
                    End If
                End If

            ElseIf ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then

                If Not m_Status = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Verified Then
                    LoadMetadataCSOM()
                End If
            End If
        Catch ex As Exception
            m_Status = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectStatus.Error
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "FetchProperties", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' For 2007 and later, loads the item properties over SOAP by absolute URL and sets the status
    ''' from the result; for 2003 it marks Verified without any request.
    ''' </summary>
    Friend Sub LoadItemProperties()
        Dim col As String = String.Empty
        Try
            m_VerifiedTime = Date.Now
            col = AbsoluteUrl
            If ParentWeb.Version.Family > SPVersionFamily.SharePoint2003 Then
                If ParentWeb.RequestManager.Soap.LoadItemProperites(ParentWeb.Url, col, m_MetadataProperties) Then
                    m_Status = RequestManagement.RemoteObjectStatus.Verified
                Else
                    m_Status = RequestManagement.RemoteObjectStatus.Error
                End If
            Else
                m_Status = RequestManagement.RemoteObjectStatus.Verified
            End If

            ' Drops any pending source-control version so a later upload or Update does not send
            ' it back.
            m_Metadata.Remove("vti_sourcecontrolversion")
        Catch ex As Exception
            'Cache the status
            m_Status = RequestManagement.RemoteObjectStatus.Error
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "LoadMetadata", ex.Message, ex.StackTrace, col)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes existence, checkout, version and size through VerifyStatusCSOM; it does not refill
    ''' the property hashtables.
    ''' </summary>
    Friend Sub LoadMetadataCSOM()
        Dim col As String = Nothing
        Try
            m_VerifiedTime = Date.Now
            VerifyStatusCSOM()
            m_Metadata.Remove("vti_sourcecontrolversion")
        Catch ex As Exception
            'Cache the status
            m_Status = RequestManagement.RemoteObjectStatus.Error
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "LoadMetadata", ex.Message, ex.StackTrace, col)
        End Try
    End Sub

    ''' <summary>
    ''' Builds both property tables from prefetched CSOM values. Each fileDetails entry is matched
    ''' to a list field, converted by field type, and stored under the same key in both tables;
    ''' afterwards standard keys and the cached size, type, version, ID and checkout fields are set
    ''' from itemDetails.
    ''' </summary>
    Friend Sub LoadMetadata(ByVal fileDetails As Dictionary(Of String, String), ByVal itemDetails As Dictionary(Of String, Object))
        Try

            Dim listItemFieldValues As FieldUserValue = Nothing
            Dim userDetailsSet As Object = Nothing
            Dim multiSelectItemFieldValues As FieldUserValue()
            Dim userDetails As FieldUserValue = Nothing
            Dim multiChoiceSet As Object = Nothing
            Dim multiChoiceFields As String() = Nothing
            Dim choiceValue As String = Nothing
            Dim dateValueResult As Date = Nothing
            Dim contentType As SPContentType = Nothing
            If m_MetadataProperties Is Nothing Then
                m_MetadataProperties = New Hashtable
            End If
            If m_ListItemProperties Is Nothing Then
                m_ListItemProperties = New Hashtable
            End If

            ' Any exception for a single field is logged and only that field is skipped; for
            ' example, Hashtable.Add throws when a key is already present, so the first value
            ' stored for that key stays.
            For Each field As KeyValuePair(Of String, String) In fileDetails
                Try
                    If Not (field.Value Is Nothing) Then
                        Dim oFile As SPField = Me.ContainingList.Fields(field.Key)
                        Dim columnValue As String = String.Empty
                        columnValue = field.Value
                        ' Types not named below keep the display text from fileDetails.
                        Select Case oFile.Type
                            Case "User"
                                listItemFieldValues = itemDetails.Item(oFile.InternalName)
                                columnValue = String.Empty
                                If listItemFieldValues Is Nothing Then
                                    columnValue = String.Empty
                                ElseIf String.Equals(oFile.InternalName, "Author", StringComparison.InvariantCultureIgnoreCase) Then
                                    m_AuthorID = CType(listItemFieldValues, FieldLookupValue).LookupId
                                    m_OriginalAuthor = field.Value
                                    m_CreatedBy = ParentWeb.QueryUserName(CStr(CType(listItemFieldValues, FieldLookupValue).LookupId))
                                    columnValue = m_CreatedBy
                                ElseIf String.Equals(oFile.InternalName, "Editor", StringComparison.InvariantCultureIgnoreCase) Then
                                    m_EditorID = CType(listItemFieldValues, FieldLookupValue).LookupId
                                    m_OriginalEditor = field.Value
                                    m_ModifiedBy = ParentWeb.QueryUserName(CStr(CType(listItemFieldValues, FieldLookupValue).LookupId))
                                    columnValue = m_ModifiedBy
                                ElseIf Not listItemFieldValues Is Nothing Then
                                    columnValue = ParentWeb.QueryUserName(CType(listItemFieldValues, FieldLookupValue).LookupValue)
                                End If
                            ' Names are joined with a trailing ";" after each, so two users A and
                            ' B give "A;B;"; an absent value gives an empty string.
                            Case "UserMulti"
                                userDetailsSet = itemDetails.Item(oFile.InternalName)
                                columnValue = String.Empty
                                If Not userDetailsSet Is Nothing Then
                                    multiSelectItemFieldValues = CType(userDetailsSet, Microsoft.SharePoint.Client.FieldUserValue())
                                    For Each userDetails In multiSelectItemFieldValues
                                        Dim userName As String = ParentWeb.QueryUserName(CStr(CType(userDetails, FieldLookupValue).LookupId))
                                        If (columnValue = String.Empty) Then
                                            columnValue = userName & ";"
                                        Else
                                            columnValue = columnValue + userName & ";"
                                        End If

                                    Next
                                End If
                            ' Choices are joined the same way, so Red and Blue give "Red;Blue;".
                            Case "MultiChoice"
                                multiChoiceSet = itemDetails.Item(oFile.InternalName)
                                columnValue = String.Empty
                                If Not multiChoiceSet Is Nothing Then
                                    multiChoiceFields = CType(multiChoiceSet, String())
                                    For Each choiceValue In multiChoiceFields
                                        If (columnValue = String.Empty) Then
                                            columnValue = choiceValue & ";"
                                        Else
                                            columnValue = columnValue + choiceValue & ";"
                                        End If

                                    Next
                                End If
                            ' A date is formatted with the list locale's date pattern, and
                            ' Date.MinValue becomes an empty string; a failed read is logged and
                            ' the display text kept.
                            Case "DateTime"
                                dateValueResult = Date.MinValue
                                Try
                                    If itemDetails.TryGetValue(oFile.InternalName, dateValueResult) Then
                                        If Not dateValueResult = Date.MinValue Then
                                            columnValue = dateValueResult.ToString(New System.Globalization.CultureInfo(ContainingList.Locale).DateTimeFormat)
                                        Else
                                            columnValue = String.Empty
                                        End If
                                    End If
                                Catch
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Load-CSOM", field.Key, dateValueResult.ToString())
                                End Try
                            Case "Integer", "Number", "Currency", "Note", "WorkflowStatus"
                                ' The raw item value replaces the display text; when the key is
                                ' absent TryGetValue leaves columnValue as Nothing.
                                itemDetails.TryGetValue(oFile.InternalName, columnValue)
                        End Select
                        ' ContentTypeId is not stored under its own key; the matching content
                        ' type's name is stored as ContentType, or nothing at all when no content
                        ' type matches.
                        If String.Equals(oFile.InternalName, "ContentTypeId", StringComparison.InvariantCultureIgnoreCase) Then
                            contentType = ContainingList.ContentTypes.GetContentTypeByID(field.Value)
                            If (contentType Is Nothing = False) Then
                                m_MetadataProperties.Add("ContentType", contentType.Name)
                                m_ListItemProperties.Add("ContentType", contentType.Name)
                            End If
                        Else
                            m_MetadataProperties.Add(field.Key, columnValue)
                            m_ListItemProperties.Add(field.Key, columnValue)
                        End If
                    Else
                        ' A Nothing display value is stored as an empty string in both tables.
                        m_MetadataProperties.Add(field.Key, String.Empty)
                        m_ListItemProperties.Add(field.Key, String.Empty)
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Load - Metadata", field.Key, ex.Message)
                End Try
            Next

            ' These keys must exist in itemDetails; the dictionary indexer throws otherwise, the
            ' outer Catch logs it, and every step after the missing key is skipped, including
            ' setting the status to Verified.
            m_TempStr3 = itemDetails("File_x0020_Size")
            m_FileType = itemDetails("File_x0020_Type")
            m_TempStr2 = itemDetails("_UIVersionString")
            m_FileExists = True
            m_ID = itemDetails("ID")

            ' The derived keys below are added only when absent, so values that came through
            ' fileDetails take precedence.
            If Not (m_ListItemProperties.ContainsKey("LinkFilename")) Then
                m_ListItemProperties.Add("LinkFilename", itemDetails("FileLeafRef").ToString)
            End If

            If Not (m_ListItemProperties.ContainsKey("DocIcon")) Then
                m_ListItemProperties.Add("DocIcon", itemDetails("File_x0020_Type").ToString)
            End If

            If Not (m_ListItemProperties.ContainsKey("FileSizeDisplay")) Then
                m_ListItemProperties.Add("FileSizeDisplay", itemDetails("File_x0020_Size").ToString)
            End If

            If Not (m_MetadataProperties.ContainsKey("LinkFilename")) Then
                m_MetadataProperties.Add("LinkFilename", itemDetails("FileLeafRef").ToString)
            End If

            If Not (m_MetadataProperties.ContainsKey("DocIcon")) Then
                m_MetadataProperties.Add("DocIcon", itemDetails("File_x0020_Type").ToString)
            End If

            If Not (m_MetadataProperties.ContainsKey("FileSizeDisplay")) Then
                m_MetadataProperties.Add("FileSizeDisplay", itemDetails("File_x0020_Size").ToString)
            End If

            ' The vti_filesize key is added only when size text is known.
            If Not (m_MetadataProperties.ContainsKey("vti_filesize")) AndAlso Not (m_TempStr3 = String.Empty) Then
                m_MetadataProperties.Add("vti_filesize", m_TempStr3)
            End If

            If Not itemDetails("CheckoutUser") Is Nothing Then
                m_CheckedOutBy = CType(CType(itemDetails("CheckoutUser"), FieldUserValue), FieldLookupValue).LookupValue
            End If

            ' Checked-out state follows only from whether a checkout user name was found.
            If String.IsNullOrEmpty(m_CheckedOutBy) Then
                m_IsCheckedOut = False
            Else
                m_IsCheckedOut = True
            End If

            If Not m_MetadataProperties.ContainsKey("vti_sourcecontrolcheckedoutby") Then
                m_MetadataProperties.Add("vti_sourcecontrolcheckedoutby", m_CheckedOutBy)
            End If

            If Not (m_MetadataProperties.ContainsKey("vti_sourcecontrolversion")) Then
                m_MetadataProperties.Add("vti_sourcecontrolversion", m_TempStr2)
            End If

            If Not (m_MetadataProperties.ContainsKey("vti_sourcecontrolcheckincomment")) Then
                ' Uses the check-in comment held at this point, which is empty unless set earlier,
                ' for example by SaveBinary.
                m_MetadataProperties.Add("vti_sourcecontrolcheckincomment", m_TempStr4)
            End If

            ' Verified here stops Properties and LoadMetadata from reloading over the values just
            ' built.
            m_Status = RequestManagement.RemoteObjectStatus.Verified
            m_FileExists = True


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "Load - Outer", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 2010 and later only refresh status through CSOM. Earlier families build a collector whose
    ''' constructor issues the list query itself, and its OnCollect loads the matching row. Errors
    ''' are logged, not thrown.
    ''' </summary>
    Friend Sub FetchListItemProperties()
        Dim objRequestProcessor As ListItemPropertiesCollector
        Try

            If ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                LoadMetadataCSOM()
            Else
                objRequestProcessor = New ListItemPropertiesCollector(Me)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "FetchListItemProperties", ex.Message)
        Finally
            objRequestProcessor = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Asks CSOM for the item's role assignments by list ID and item ID; hasUniqueRole is passed by
    ''' reference to that helper.
    ''' </summary>
    Public Function GetAssociatedPermission(ByRef hasUniqueRole As Boolean) As List(Of Microsoft.SharePoint.Client.RoleAssignment)
        Return Me.RequestManager.CSOM.GetAssociatedPermission(Me.ParentWeb, Me.ContainingList.ID, Me.ID.ToString, hasUniqueRole)

    End Function

    ''' <summary>Add the webpart to the page.</summary>
    ''' <returns>The message if webpart creation failed, Binary string otherwise.</returns>
    Public Shared Function ProcessWebParts(ByVal xml As String, ByVal sourceWeb As SPWeb, ByVal targetWeb As SPWeb, ByVal url As String, ByRef finalXML As String) As Boolean
        Dim referencedList As SPList = Nothing
        Dim referencedMappedList As SPList = Nothing
        Dim value As Boolean = True
        finalXML = String.Empty
        Dim wpDoc As New System.Xml.XmlDocument
        ' LoadXml runs outside the Try, so malformed XML throws to the caller.
        wpDoc.LoadXml(xml)
        Try
            ' A top-level ListName element holds the list GUID; the list of the same title is
            ' looked up in the target web.
            If (Not wpDoc.DocumentElement("ListName") Is Nothing AndAlso Not wpDoc.DocumentElement("ListName").InnerText Is Nothing) Then
                referencedList = sourceWeb.Lists(New Guid(wpDoc.DocumentElement("ListName").InnerText))
                If Not referencedList Is Nothing Then
                    referencedMappedList = targetWeb.Lists(referencedList.Title)
                End If
            End If

            'bug :5958 begin
            Dim propertiesNodeList As XmlNodeList = wpDoc.GetElementsByTagName("properties")
            ' In a properties block, a property named ListName, ListId or LibraryGuid with text is
            ' resolved by GUID when the text parses as one, and by title otherwise; when several
            ' match, the last one wins.
            If ((Not propertiesNodeList Is Nothing) And (propertiesNodeList.Count > 0)) Then
                For Each objXMLNode As XmlNode In propertiesNodeList(0).ChildNodes
                    If (Not objXMLNode.Attributes("name") Is Nothing) Then
                        Dim objXMLNodeResults As XmlNode = objXMLNode
                        If (objXMLNode.Attributes("name").Value.Equals("ListName") Or objXMLNode.Attributes("name").Value.Equals("ListId") Or objXMLNode.Attributes("name").Value.Equals("LibraryGuid")) And (objXMLNodeResults.InnerText IsNot String.Empty) Then
                            Dim parsedGuid As Guid

                            If (Guid.TryParse(objXMLNodeResults.InnerText, parsedGuid)) Then
                                referencedList = sourceWeb.Lists(New Guid(objXMLNode.InnerText))
                            Else
                                referencedList = sourceWeb.Lists(objXMLNodeResults.InnerText)
                            End If

                            If Not referencedList Is Nothing Then
                                referencedMappedList = targetWeb.Lists(referencedList.Title)
                            End If
                        End If
                    End If
                Next
            End If

            'bug :5958 end
            If Not referencedMappedList Is Nothing Then
                If Not propertiesNodeList Is Nothing AndAlso (propertiesNodeList.Count > 0) Then
                    SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "ListName", referencedMappedList.ID.ToString.ToUpper)
                    SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "ListId", "{" + referencedMappedList.ID.ToString.ToUpper + "}")
                    SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "TitleUrl", referencedMappedList.OriginalServerRelativeUrl)
                    SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "ViewGuid", referencedMappedList.Views.DefaultView.ID.ToString.ToUpper)
                    SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "WebId", referencedMappedList.ParentWeb.ID.ToString.ToUpper)
                Else
                    wpDoc.DocumentElement("ListName").InnerText = "{" + referencedMappedList.ID.ToString + "}"
                End If
            Else
                ' No target list of the same title is logged and returns False, yet finalXML still
                ' receives the unchanged XML.
                If Not referencedList Is Nothing AndAlso (referencedMappedList Is Nothing) Then
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "CreateWebPart", "Unable to get the Referenced List[" & referencedList.Title & "] from the Destination Web")
                    value = False
                End If
            End If
            finalXML = wpDoc.OuterXml
        Catch ex As Exception
            ' An exception is logged and leaves the return value True; finalXML stays empty if it
            ' happened before the document was serialized.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "ProcessWebParts", ex.Message, url)
        End Try
        Return value
    End Function

#End Region

#Region "Implementing IDisposable"
    ''' <summary>
    ''' Clears and releases the cached tables, disposes the version collection, and drops the list,
    ''' folder and row references. Members reached through ContainingList or ParentWeb fail after
    ''' this.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.m_IsDisposed Then
            If disposing Then
                If m_ListItemProperties IsNot Nothing Then
                    m_ListItemProperties.Clear()
                    m_ListItemProperties = Nothing
                End If

                If m_MetadataProperties IsNot Nothing Then
                    m_MetadataProperties.Clear()
                    m_MetadataProperties = Nothing
                End If

                If m_FileVersions IsNot Nothing Then
                    m_FileVersions.Dispose()
                    m_FileVersions = Nothing
                End If

                m_ContainingList = Nothing
                m_ParentFolder = Nothing
                m_FileXMLNode = Nothing
            End If
        End If
        ' The disposed flag is set on every call, including when disposing is False.
        Me.m_IsDisposed = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Forces the next Properties, ListItemProperties and 2010 and later Exists call to go back to
    ''' the server.
    ''' </summary>
    Public Sub ResetStatus() Implements RequestManagement.IRemoteStatus.ResetStatus
        m_Status = RequestManagement.RemoteObjectStatus.NotVerified
        m_ListItemStatus = False
        m_IsCheckoutStatusUpdated = False
    End Sub

    Public ReadOnly Property TimeVerified() As Date Implements RequestManagement.IRemoteStatus.TimeVerified
        Get
            If m_Status = RemoteObjectStatus.NotVerified Then
                ' Date.MinValue signals that the object has never been verified since the last
                ' reset.
                Return Date.MinValue
            Else
                Return m_VerifiedTime
            End If
        End Get
    End Property


    ''' <summary>
    ''' Reading Properties may trigger the load. The "File Size" key decides whether the file
    ''' exists; size, checkout user, version label ("-1" when absent) and check-in comment are then
    ''' copied from the table. An Error status leaves every field as it was.
    ''' </summary>
    Public Sub VerifyStatus() Implements RequestManagement.IRemoteStatus.VerifyStatus
        If Not Properties Is Nothing AndAlso Not (m_Status = RequestManagement.RemoteObjectStatus.Error) Then
            If m_MetadataProperties.ContainsKey("File Size") Or m_MetadataProperties.ContainsKey("File Size") Then
                m_FileExists = True
                m_TempStr3 = CType(m_MetadataProperties.Item("File Size"), String)
                ' Presence of the checked-out-by key alone marks the file checked out, whatever
                ' its value.
                If m_MetadataProperties.ContainsKey("vti_sourcecontrolcheckedoutby") Then
                    m_IsCheckedOut = True
                    m_CheckedOutBy = CType(m_MetadataProperties.Item("vti_sourcecontrolcheckedoutby"), String)
                Else
                    m_IsCheckedOut = False
                    m_CheckedOutBy = ""
                End If

                If m_MetadataProperties.ContainsKey("_UIVersionString") Then
                    m_TempStr2 = CType(m_MetadataProperties.Item("_UIVersionString"), String)
                Else
                    m_TempStr2 = "-1"
                End If

                If m_MetadataProperties.ContainsKey("vti_sourcecontrolcheckincomment") Then
                    m_TempStr4 = CType(m_MetadataProperties.Item("vti_sourcecontrolcheckincomment"), String)
                Else
                    m_TempStr4 = String.Empty
                End If
            Else
                m_FileExists = False
                m_IsCheckedOut = False
                m_CheckedOutBy = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' The status is set to Verified before the query, so a failed query is not retried until
    ''' ResetStatus; the failure only marks the file as missing and not checked out.
    ''' </summary>
    Public Sub VerifyStatusCSOM()
        If Not m_Status = RequestManagement.RemoteObjectStatus.Verified Then
            m_Status = RequestManagement.RemoteObjectStatus.Verified
            Dim context As ClientContext = ParentWeb.RequestManager.CreateClientContext(ParentWeb.Url)
            Using context
                Try
                    Dim fileToLoad As String = Me.Url
                    ' GetFileByServerRelativeUrl needs a leading slash, so "Docs/a.txt" becomes
                    ' "/Docs/a.txt".
                    If Not fileToLoad.StartsWith("/") Then fileToLoad = "/" & fileToLoad
                    Dim file As Microsoft.SharePoint.Client.File = context.Web.GetFileByServerRelativeUrl(fileToLoad)
                    context.Load(file)
                    ' ExecuteQuery throws when the file cannot be loaded, which lands in the Catch
                    ' below.
                    context.ExecuteQuery()
                    m_FileExists = True

                    m_IsCheckedOut = file.CheckOutType <> Microsoft.SharePoint.Client.CheckOutType.None
                    m_TempStr2 = file.UIVersionLabel

                    ' Length is recorded only above the 2010 family; for 2010 the earlier size
                    ' text is kept.
                    If (ParentWeb.Version.Family > SPVersionFamily.SharePoint2010) Then
                        m_TempStr3 = file.Length.ToString()
                    End If
                    ' The title is overwritten with the server's file name.
                    m_Title = file.Name

                Catch ex As Exception
                    m_FileExists = False
                    m_IsCheckedOut = False
                    m_CheckedOutBy = ""
                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Drops every pending value; LinkUrl and the DateTimeKind map keep their current values.
    ''' </summary>
    Public Sub ClearMetadata()
        If m_Metadata Is Nothing Then
            m_Metadata = New System.Collections.Specialized.NameValueCollection
        Else
            m_Metadata.Clear()
        End If
    End Sub

    Public Sub ClearSystemMetadata()
        If m_SysMetadata Is Nothing Then
            m_SysMetadata = New System.Collections.Specialized.NameValueCollection
        Else
            m_SysMetadata.Clear()
        End If
    End Sub

    Private Sub InitStatuses()
        m_Title = String.Empty
        m_Url = String.Empty
    End Sub
    ''' <summary>
    ''' Reads a list row's ows_ attributes into the cached fields, rebuilds the list item table
    ''' through SPUtility.LoadProperties, and marks the object existing and verified.
    ''' </summary>
    Private Sub LoadProperties(ByVal oNode As XmlElement)
        m_FileXMLNode = oNode

        If (oNode.HasAttribute("ows_FileRef")) Then
            m_Url = oNode.Attributes("ows_FileRef").Value
            ' The text after the first "#" becomes a rooted path, so "5;#Docs/a.txt" gives
            ' "/Docs/a.txt"; without a "#", IndexOf returns -1 and the whole value is kept after
            ' the added slash.
            m_Url = "/" + m_Url.Substring(m_Url.IndexOf("#"c) + 1)
        ElseIf (oNode.HasAttribute("ows_LinkTitle")) Then
            m_Url = oNode.Attributes("ows_LinkTitle").Value
        End If

        If (oNode.HasAttribute("ows_FileLeafRef")) Then
            m_Title = oNode.Attributes("ows_FileLeafRef").Value
            ' The same "#" stripping applies to the file name, so "5;#a.txt" gives "a.txt".
            m_Title = m_Title.Substring(m_Title.IndexOf("#"c) + 1)
        ElseIf (oNode.HasAttribute("ows_Link_fileName")) Then
            m_Title = oNode.Attributes("ows_Link_fileName").Value
        ElseIf (oNode.HasAttribute("ows_NameOrTitle")) Then
            m_Title = oNode.Attributes("ows_NameOrTitle").Value
        End If

        If (oNode.HasAttribute("ows_File_x0020_Size")) Then
            m_TempStr3 = oNode.Attributes("ows_File_x0020_Size").Value
            m_TempStr3 = m_TempStr3.Substring(m_TempStr3.IndexOf("#") + 1)
        End If

        If (m_FileXMLNode.HasAttribute("ows_File_x0020_Type")) Then
            m_FileType = oNode.Attributes("ows_File_x0020_Type").Value
        End If

        If (oNode.HasAttribute("ows__UIVersionString")) Then
            m_TempStr2 = oNode.Attributes("ows__UIVersionString").Value
        End If

        If (oNode.HasAttribute("ows_ID")) Then
            ' CType throws if the ID text is not an integer, and that exception leaves this
            ' method.
            m_ID = CType(oNode.Attributes("ows_ID").Value, Integer)
        End If

        If (oNode.HasAttribute("ows_Author")) Then
            m_AuthorID = oNode.Attributes("ows_Author").Value
            ' Keeps the id before the first ";", so "7;#Some Name" gives "7"; a value without ";"
            ' makes Substring throw.
            m_AuthorID = m_AuthorID.Substring(0, m_AuthorID.IndexOf(";")).Trim()
        End If

        If (oNode.HasAttribute("ows_Editor")) Then
            m_EditorID = oNode.Attributes("ows_Editor").Value
            m_EditorID = m_EditorID.Substring(0, m_EditorID.IndexOf(";")).Trim()
        End If

        ' Clearing the table first means columns missing from the new row do not survive from an
        ' earlier load.
        If (m_ListItemProperties Is Nothing) Then
            m_ListItemProperties = New Hashtable()
        Else
            m_ListItemProperties.Clear()
        End If

        ' The helper is given both tables and the two original-name fields along with the row.
        SPUtility.LoadProperties(oNode, Me.ContainingList, m_ListItemProperties, m_MetadataProperties, m_OriginalAuthor, m_OriginalEditor)

        m_FileExists = True
        m_Status = RequestManagement.RemoteObjectStatus.Verified
        ' Setting the list item flag here stops ListItemProperties from fetching again.
        m_ListItemStatus = True
    End Sub

    ''' <summary>
    ''' The page counts as having web parts when the returned node has children and its first child
    ''' has attributes. An exception is logged and leaves HasWebParts False.
    ''' </summary>
    Private Sub LoadWebParts()
        Try
            m_WebPartsESXNode = Me.RequestManager.Soap.GetWebParts(Me.ParentWeb.Url, Me.AbsoluteUrl)
            If m_WebPartsESXNode.HasChildNodes AndAlso Not m_WebPartsESXNode.FirstChild.Attributes Is Nothing Then
                m_HasWebParts = True
            Else
                m_HasWebParts = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "LoadWebParts", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Like ConvertURLToServerRelativeURL, but after 2007 the prefix removed is the list's
    ''' OriginalServerRelativeUrl. For prefix "/Docs" and "/Docs/Sub/a.txt" it returns "Sub/a.txt".
    ''' </summary>
    Private Function ConvertToServerRelativeURL(ByVal url As String) As String
        Dim newUrl As String = url
        Dim listServerRootUrl As String = String.Empty

        If ContainingList.ParentWeb.Version.Family > SPVersionFamily.SharePoint2007 Then
            listServerRootUrl = ContainingList.OriginalServerRelativeUrl
        Else
            listServerRootUrl = ContainingList.ServerRelativeUrl
        End If
        If (url.StartsWith(listServerRootUrl, StringComparison.InvariantCultureIgnoreCase)) Then
            newUrl = url.Substring(listServerRootUrl.Length)
        End If

        If (newUrl.StartsWith("/")) Then
            newUrl = newUrl.Substring(1)
        End If

        Return newUrl
    End Function

    ''' <summary>
    ''' Request object passed to SendRequest. The request manager reads its list, web URL, folder
    ''' and query properties and calls OnCollect with each row found.
    ''' </summary>
    Friend Class ListItemPropertiesCollector
        Implements RequestManagement.IListItemCollectRequest

        Private objFile As SPFile
        Private query As SPQuery

#Region " IListItemCollectRequest "

        ''' <summary>
        ''' Building the collector sends the request at once, so FetchListItemProperties only needs
        ''' to construct it.
        ''' </summary>
        Friend Sub New(ByVal file As SPFile)

            Me.objFile = file
            CollectListItemProperties()

        End Sub
        Public Sub OnPrepareCollect() Implements RequestManagement.IListItemCollectRequest.OnPrepareCollect

        End Sub


        Public Sub OnCollect(ByVal result As RequestManagement.RequestResult) Implements RequestManagement.IListItemCollectRequest.OnCollect
            ' Rows arrive as raw XML because CollectResultType asks for RawXml, which matches the
            ' cast here.
            Dim xNode As XmlElement = CType(result, ListItemRequestResultEx).ListItemNode
            Dim flgIsFolder As Boolean = False
            If (xNode.HasAttribute("ows_FSObjType")) Then
                Dim objectType As String = xNode.Attributes("ows_FSObjType").Value
                ' An FSObjType ending in ";#1" marks a folder; folders are logged and skipped, and
                ' any other row is loaded into the owning file.
                flgIsFolder = objectType.EndsWith(";#1")

            Else
                If xNode.HasAttribute("ows_DocIcon") Then
                    flgIsFolder = Not xNode.HasAttribute("ows_DocIcon")
                Else
                    flgIsFolder = False
                End If
            End If
            If flgIsFolder Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ListItemPropertiesCollector", "OnCollect", "DocIcon or FSObjType does not denote a file")
            Else
                objFile.LoadProperties(xNode)
            End If

        End Sub

        Public Sub OnEndCollect(ByVal state As RequestManagement.ListItemCollectState) Implements RequestManagement.IListItemCollectRequest.OnEndCollect

        End Sub


        Public Sub OnNotify(ByVal notificationEventType As RequestManagement.NotificationEventType) Implements RequestManagement.IListItemCollectRequest.OnNotify

        End Sub


        Public ReadOnly Property RelativeUrl() As String Implements RequestManagement.IListItemCollectRequest.RelativeUrl
            Get
                ' Parent folder of the file made list-relative: "/Docs/Sub/a.txt" under list
                ' "/Docs" gives "Sub", and a file at the list root gives an empty path. The URL
                ' must contain "/", since Substring with -1 throws.
                Dim parentPath As String = objFile.Url.Substring(0, objFile.Url.LastIndexOf("/"))
                Dim relUrl As String = objFile.ConvertToServerRelativeURL(parentPath)
                Return relUrl
            End Get
        End Property


        Public ReadOnly Property ViewGuid() As Guid Implements RequestManagement.IListItemCollectRequest.ViewGuid
            Get

            End Get
        End Property


        Public ReadOnly Property ViewQuery() As Pelvera.SharePoint.Remoting.SPQuery Implements RequestManagement.IListItemCollectRequest.ViewQuery
            Get
                Return query
            End Get
        End Property


        Public ReadOnly Property ListGuid() As Guid Implements RequestManagement.IListItemCollectRequest.ListGuid
            Get
                Return objFile.ContainingList.ID
            End Get
        End Property


        Public Overloads ReadOnly Property Url() As String Implements RequestManagement.IListItemCollectRequest.Url
            Get
                Return objFile.ContainingList.ParentWeb.Url
            End Get
        End Property


        Public ReadOnly Property CollectFolderOnly() As Boolean Implements RequestManagement.IListItemCollectRequest.CollectFolderOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property CollectResultType() As Pelvera.SharePoint.Remoting.RequestManagement.RequestResultType Implements RequestManagement.IListItemCollectRequest.CollectResultType
            Get
                Return RequestManagement.RequestResultType.RawXml
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Builds a query that returns every list field for the row whose FileLeafRef equals this
        ''' file's name, then sends it with this collector as the callback target. Errors are
        ''' logged.
        ''' </summary>
        Private Sub CollectListItemProperties()
            Dim propertyNode As XmlElement
            Dim fileRelParentPath As String = String.Empty
            Dim queryText As String = String.Empty
            Dim columnsList As SPListCollection = Nothing
            Try
                query = New SPQuery
                Dim viewFields As New System.Text.StringBuilder

                For Each spColumn As SPField In objFile.ContainingList.Fields

                    ' Each field's internal name is quoted into a FieldRef element, so every
                    ' column comes back in the row.
                    viewFields.Append("<FieldRef Name=" + Pelvera.Windows.Application.Text.StringFormat.Quotes(spColumn.InternalName) + "/>")
                Next

                ViewQuery.ViewFields = viewFields.ToString()

                'Added Order by clause to retrieve only the one item for the input filename
                If objFile.ParentWeb.Version.Family >= SPVersionFamily.SharePoint2010 Then
                    ' The name is XML-escaped for the CAML value, so "a&b.txt" is sent as
                    ' "a&amp;b.txt". 2010 and later also override the ordering on FileLeafRef.
                    ViewQuery.Query = "<OrderBy Override='TRUE' ><FieldRef Name='FileLeafRef' /></OrderBy>" + "<Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='Text'>" + System.Security.SecurityElement.Escape(objFile.Name) + "</Value></Eq></Where>"
                Else
                    ViewQuery.Query = "<Where><Eq><FieldRef Name='FileLeafRef'/><Value Type='Text'>" + System.Security.SecurityElement.Escape(objFile.Name) + "</Value></Eq></Where>"
                End If
                objFile.ContainingList.ParentWeb.RequestManager.SendRequest(RequestType.CollectListItemWithXmlResult, Me, False, "")

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "FetchListItemProperties", ex.Message)
            End Try
        End Sub

        Public Sub OnIgnore(ByVal result As RequestManagement.RequestResult) Implements RequestManagement.IListItemCollectRequest.OnIgnore

        End Sub
    End Class
#Region " Webpart methods "
    ''' <summary>
    ''' Copies each web part of sourceFile's page onto this page. For every part it reads the XML
    ''' from the source web, moves list references to lists of the same title here, and adds the
    ''' part to its original zone when zone data matches, or to the page otherwise. Parts that fail
    ''' are returned in FailedWebparts, and the messages are returned as text.
    ''' </summary>
    Public Function CreateWebPart(ByVal sourceFile As SPFile, ByRef FailedWebparts As List(Of WebpartDetails), ByRef wikiFieldValue As String) As String

        Dim referencedList As SPList = Nothing
        Dim referencedMappedList As SPList = Nothing
        Dim webPartService As Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService = Nothing
        Dim cloneWebPartService As Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService = Nothing
        Dim webPartEsx As System.Xml.XmlNode = Nothing
        Dim flgSuccess As Boolean = True
        Dim strWebPartXML As String = String.Empty
        Dim strMessage As String = String.Empty
        Dim strWebPartTitle As String = String.Empty
        Dim StorageKey As Guid = Nothing
        Dim unprovisionedWebpartId As String = String.Empty
        wikiFieldValue = String.Empty
        Dim isWikipage As Boolean = False
        FailedWebparts = New List(Of WebpartDetails)
        Try
            'Read the wiki field and update the storagekey with the webpartid once webpart is provision
            If sourceFile.Properties.ContainsKey("WikiField") Then
                wikiFieldValue = sourceFile.Properties("WikiField")
                isWikipage = True
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "CreateWebPart-WikiContentRetrieval", ex.Message)
        End Try
        Try
            ' Two service proxies are needed: one on the source web to read parts and one on this
            ' web to add them, each with its own credentials.
            webPartService = New Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService() With {.Url = HttpRequestManager.GetManagementUrl(sourceFile.ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.WebPart), .Credentials = sourceFile.RequestManager.Credentials}
            sourceFile.RequestManager.AssociateCredentialConfiguration(webPartService, sourceFile.ParentWeb.Url)
            cloneWebPartService = New Pelvera.SharePoint.Remoting.WebPartPagesManagement.WebPartPagesWebService() With {.Url = HttpRequestManager.GetManagementUrl(Me.ParentWeb.Url, HttpRequestManager.SPWebServiceManagementName.WebPart), .Credentials = Me.RequestManager.Credentials}
            Me.RequestManager.AssociateCredentialConfiguration(cloneWebPartService, Me.ParentWeb.Url)

            ' The source page's web part list must have been loaded by LoadWebParts; if it is
            ' Nothing, the loop throws and the outer Catch returns the message.
            webPartEsx = sourceFile.m_WebPartsESXNode
            For Each webpart As XmlNode In webPartEsx
                'To get WebpartStoreKey
                Dim webPartId As String = webpart.Attributes("ID").Value

                ' Parts in the two named namespaces take their title from the zone data; other
                ' parts read Title and ID child elements.
                If (webpart.NamespaceURI.Equals("http://schemas.microsoft.com/WebPart/v3", StringComparison.InvariantCultureIgnoreCase) Or webpart.NamespaceURI.Equals("http://microsoft.com/sharepoint/webpartpages", StringComparison.InvariantCultureIgnoreCase)) Then
                    ' Zones are loaded once, on the first part in these namespaces. Each part
                    ' takes its title from the zones.
                    If Me.m_WebPartZones Is Nothing Then
                        LoadWebPartZones(sourceFile)
                    End If
                    If Me.m_WebPartZones IsNot Nothing Then
                        Dim storageKeys = From n As WebPartZoneDetails In m_WebPartZones
                                          Where String.Equals(n.WebPartID.ToString, webPartId, StringComparison.InvariantCultureIgnoreCase)
                                          Select n.Title
                        If (Not storageKeys Is Nothing) AndAlso storageKeys.Count > 0 Then
                            strWebPartTitle = storageKeys.First
                        End If
                    End If
                Else
                    If Not IsNothing(webpart("Title")) Then
                        strWebPartTitle = webpart("Title").InnerText
                    End If
                    If Not IsNothing(webpart("ID")) Then
                        ' The ID child drops its first two characters and turns underscores into
                        ' hyphens, so "g_ab_cd" becomes "ab-cd"; this is the text replaced in the
                        ' wiki markup when no zone data exists.
                        unprovisionedWebpartId = webpart("ID").InnerText.Substring(2).Replace("_", "-")
                    End If
                End If
                ' Families above 2003 read parts with the version 3 behaviour. A failure here is
                ' outside the inner Try, so the outer Catch ends the whole loop.
                If (sourceFile.RequestManager.VersionFamily > SPVersionFamily.SharePoint2003) Then
                    strWebPartXML = webPartService.GetWebPart2(sourceFile.AbsoluteUrl, New Guid(webPartId), Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared, Pelvera.SharePoint.Remoting.WebPartPagesManagement.SPWebServiceBehavior.Version3)
                Else
                    strWebPartXML = webPartService.GetWebPart(sourceFile.AbsoluteUrl, New Guid(webPartId), Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                End If
                Dim webpartXMLDoc As New System.Xml.XmlDocument
                webpartXMLDoc.LoadXml(strWebPartXML)
                ' List references are moved exactly as in ProcessWebParts, using this page's web
                ' as the target.
                If (Not webpartXMLDoc.DocumentElement("ListName") Is Nothing AndAlso Not webpartXMLDoc.DocumentElement("ListName").InnerText Is Nothing) Then
                    referencedList = sourceFile.ParentWeb.Lists(New Guid(webpartXMLDoc.DocumentElement("ListName").InnerText))
                    If Not referencedList Is Nothing Then
                        referencedMappedList = ParentWeb.Lists(referencedList.Title)
                    End If
                End If

                Dim propertiesNodeList As XmlNodeList = webpartXMLDoc.GetElementsByTagName("properties")
                If ((Not propertiesNodeList Is Nothing) And (propertiesNodeList.Count > 0)) Then
                    For Each objXMLNode As XmlNode In propertiesNodeList(0).ChildNodes
                        If (Not objXMLNode.Attributes("name") Is Nothing) Then
                            Dim objXMLNodeResults As XmlNode = objXMLNode
                            If (objXMLNode.Attributes("name").Value.Equals("ListName") Or objXMLNode.Attributes("name").Value.Equals("ListId") Or objXMLNode.Attributes("name").Value.Equals("LibraryGuid")) And (objXMLNodeResults.InnerText Is String.Empty) = False Then
                                Dim parsedGuid As Guid

                                If (Guid.TryParse(objXMLNodeResults.InnerText, parsedGuid)) Then
                                    referencedList = sourceFile.ParentWeb.Lists(New Guid(objXMLNode.InnerText))
                                Else
                                    referencedList = sourceFile.ParentWeb.Lists(objXMLNodeResults.InnerText)
                                End If

                                If Not referencedList Is Nothing Then
                                    referencedMappedList = ParentWeb.Lists(referencedList.Title)
                                End If
                            End If
                        End If
                    Next
                End If


                If Not referencedMappedList Is Nothing Then
                    If Not propertiesNodeList Is Nothing AndAlso (propertiesNodeList.Count > 0) Then
                        SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "ListName", referencedMappedList.ID.ToString.ToUpper)
                        SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "ListId", "{" + referencedMappedList.ID.ToString.ToUpper + "}")
                        SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "TitleUrl", referencedMappedList.OriginalServerRelativeUrl)
                        SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "ViewGuid", referencedMappedList.Views.DefaultView.ID.ToString.ToUpper)
                        SPUtility.SetAttributeValueV3webparts(propertiesNodeList, "WebId", referencedMappedList.ParentWeb.ID.ToString.ToUpper)
                    Else
                        webpartXMLDoc.DocumentElement("ListName").InnerText = "{" + referencedMappedList.ID.ToString + "}"
                    End If
                Else
                    If Not referencedList Is Nothing AndAlso (referencedMappedList Is Nothing) Then
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "CreateWebPart", "Unable to get the Referenced List[" & referencedList.Title & "] from the Destination Web")
                        flgSuccess = False
                    End If
                End If
                Try

                    ' With zone data, the part is added to the zone and index recorded for its ID.
                    ' For a wiki page, the old storage key in the markup is then replaced by the
                    ' new one. A part with no matching zone entry is added without a zone.
                    If flgSuccess Then
                        If Not Me.m_WebPartZones Is Nothing Then
                            Dim storageKeyFound As Boolean = False
                            For Each webpartZone As WebPartZoneDetails In Me.m_WebPartZones
                                If isWikipage Then
                                    If webPartId = webpartZone.WebPartID.ToString() Then
                                        StorageKey = cloneWebPartService.AddWebPartToZone(Me.AbsoluteUrl, webpartXMLDoc.OuterXml, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared, webpartZone.ZoneID, webpartZone.ZoneIndex)
                                        unprovisionedWebpartId = webpartZone.StorageKey.ToString()
                                        storageKeyFound = True
                                        If Not String.IsNullOrEmpty(wikiFieldValue) Then
                                            wikiFieldValue = wikiFieldValue.Replace(unprovisionedWebpartId, StorageKey.ToString)
                                        End If
                                        Exit For
                                    End If
                                Else
                                    If webPartId = webpartZone.WebPartID.ToString() Then
                                        StorageKey = cloneWebPartService.AddWebPartToZone(Me.AbsoluteUrl, webpartXMLDoc.OuterXml, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared, webpartZone.ZoneID, webpartZone.ZoneIndex)
                                        storageKeyFound = True
                                        Exit For
                                    End If
                                End If
                            Next

                            If Not storageKeyFound Then
                                StorageKey = cloneWebPartService.AddWebPart(Me.AbsoluteUrl, webpartXMLDoc.OuterXml, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                            End If
                        Else
                            ' Without zone data, parts are added without a zone; for a wiki page
                            ' the text taken from the ID child is replaced by the new storage key.
                            If isWikipage Then
                                StorageKey = cloneWebPartService.AddWebPart(Me.AbsoluteUrl, webpartXMLDoc.OuterXml, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                                If Not String.IsNullOrEmpty(wikiFieldValue) Then
                                    wikiFieldValue = wikiFieldValue.Replace(unprovisionedWebpartId, StorageKey.ToString)
                                End If
                            Else
                                StorageKey = cloneWebPartService.AddWebPart(Me.AbsoluteUrl, webpartXMLDoc.OuterXml, Pelvera.SharePoint.Remoting.WebPartPagesManagement.Storage.Shared)
                            End If
                        End If
                    Else
                        ' A part whose referenced list is missing is not added but recorded with
                        ' its zone and XML, and the flag is reset so the next part is tried
                        ' normally.
                        Dim webpartDetail = New WebpartDetails()
                        webpartDetail.Title = strWebPartTitle
                        If Not Me.m_WebPartZones Is Nothing Then
                            For Each webpartZone As WebPartZoneDetails In Me.m_WebPartZones
                                If (String.Equals(webpartZone.WebPartID.ToString(), webPartId)) Then
                                    webpartDetail.ZoneID = webpartZone.ZoneID
                                    webpartDetail.ZoneIndex = webpartZone.ZoneIndex.ToString()
                                End If
                            Next
                        End If
                        webpartDetail.Xml = webpartXMLDoc.OuterXml
                        FailedWebparts.Add(webpartDetail)
                        ' Entries in the returned message are separated by line breaks.
                        strMessage = strMessage + "[" + strWebPartTitle + "] Webpart could not be created" + vbNewLine
                        flgSuccess = True
                    End If
                Catch ex2003 As SoapException
                    ' A SOAP fault while adding records the part as failed, including its storage
                    ' key and the current wiki markup for a wiki page, and the loop continues.
                    strMessage = strMessage + ex2003.Detail.InnerText + vbNewLine
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "CreateWebPart-1", ex2003.Detail.InnerText + strWebPartTitle + webpartXMLDoc.OuterXml)
                    Dim webpartDetail = New WebpartDetails()
                    webpartDetail.Title = strWebPartTitle
                    If Not Me.m_WebPartZones Is Nothing Then
                        For Each webpartZone As WebPartZoneDetails In Me.m_WebPartZones
                            If (String.Equals(webpartZone.WebPartID.ToString(), webPartId)) Then
                                webpartDetail.ZoneID = webpartZone.ZoneID
                                webpartDetail.ZoneIndex = webpartZone.ZoneIndex.ToString()

                                If isWikipage Then
                                    webpartDetail.IsWikiPage = True
                                    webpartDetail.StorageKey = webpartZone.StorageKey.ToString()
                                    webpartDetail.WikiContent = wikiFieldValue
                                End If
                            End If
                        Next
                    End If
                    webpartDetail.Xml = webpartXMLDoc.OuterXml
                    FailedWebparts.Add(webpartDetail)
                Catch ex As Exception
                    ' Other exceptions add only a message line; the part is not put into
                    ' FailedWebparts.
                    strMessage = strMessage + ex.Message + vbNewLine
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "CreateWebPart-2", ex.Message + strWebPartTitle + webpartXMLDoc.OuterXml)

                Finally
                    ' Cleared each time so one part's list mapping cannot carry over to the next.
                    referencedMappedList = Nothing
                    referencedList = Nothing
                End Try
            Next

        Catch ex2003 As SoapException
            ' A failure outside the per-part Try, such as reading a part from the source, ends the
            ' loop, and the message is added without a line break.
            strMessage = strMessage + ex2003.Detail.InnerText
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "CreateWebPart-3", ex2003.Detail.InnerText + strWebPartTitle + sourceFile.AbsoluteUrl)
        Catch ex As Exception
            strMessage = strMessage + ex.Message
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFile", "CreateWebPart-4", ex.Message + sourceFile.AbsoluteUrl)
        Finally
            ' Each service proxy that was created is disposed on every exit. Zones are dropped so
            ' the next call loads them again for its source file.
            If webPartService IsNot Nothing Then webPartService.Dispose()
            If cloneWebPartService IsNot Nothing Then cloneWebPartService.Dispose()
            m_WebPartZones = Nothing
        End Try
        ' An empty result means every part was added without a recorded error.
        Return strMessage
    End Function

#End Region
End Class
End Namespace
