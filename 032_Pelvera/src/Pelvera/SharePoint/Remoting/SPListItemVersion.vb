' Holds one version of a SharePoint list item, built either from an XML version element plus a
' property hashtable, or from a client object model FileVersion. Values read at construction go
' into private fields. CreatedBy, SizeFromProperties, ContentTypeName, ApprovalStatus and
' ApproverComments are worked out on first read and cached, and most failures are written to the
' error log rather than thrown. User names and ids are resolved through the parent item's
' ParentWeb, so the XML path needs the parent item assigned before the node is parsed. Dispose
' empties and drops the property table.
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.SharePoint.Remoting.RequestManagement
Namespace Pelvera.SharePoint.Remoting
''' <summary>
''' Represents a version of a list item
''' </summary>
Public Class SPListItemVersion
    Implements IDisposable

    ''' <summary>
    ''' The order matters here. ClearBaseProperties sets _item to Nothing, so the parent must be
    ''' assigned after it. LoadListItemVersionNode reads _item.ParentWeb and _item.ContainingList,
    ''' so the parent must also be assigned before that call.
    ''' </summary>
    Friend Sub New(ByVal listItemVersionNode As XmlElement, ByVal propertiesCollection As Hashtable, ByVal parentListItem As SPListItem)
        'Make sure all base properties are set to empty
        ClearBaseProperties()
        _item = parentListItem
        'Load list item version properties
        LoadProperties(propertiesCollection)
        LoadListItemVersionNode(listItemVersionNode)
    End Sub

    ''' <summary>
    ''' This path sets no parent item, URL or property table, so Item, Url and Properties stay
    ''' Nothing for versions built from a FileVersion.
    ''' </summary>
    Friend Sub New(ByVal fileVersion As Microsoft.SharePoint.Client.FileVersion)
        ' The label is parsed by System.Version, so "3.0" gives Major 3 and Minor 0. A label that
        ' is not in numeric dotted form makes this constructor throw.
        _fileVersionID = New System.Version(fileVersion.VersionLabel)
        _created = fileVersion.Created
        _checkInComment = fileVersion.CheckInComment
        _fileSize = fileVersion.Size
        ' CreatedBy is read as a Principal. Its integer Id is stored as text for AuthorID, and its
        ' login name becomes the creator name.
        _createdByID = CStr(CType(fileVersion.CreatedBy, Microsoft.SharePoint.Client.Principal).Id)
        _createdBy = CType(fileVersion.CreatedBy, Microsoft.SharePoint.Client.Principal).LoginName

    End Sub

    ''' <summary>
    ''' Gets the version's check in comment
    ''' </summary>
    Public ReadOnly Property CheckInComment As String
        Get
            Return _checkInComment
        End Get
    End Property

    ''' <summary>
    ''' Gets the version's created date
    ''' </summary>
    Public ReadOnly Property Created As DateTime
        Get
            Return _created
        End Get
    End Property

    Dim _createdBy As String 'Id

    ''' <summary>
    ''' Gets the user who created the version
    ''' </summary>
    Public ReadOnly Property CreatedBy As String
        Get
            Try
                ' This lookup runs only while no name is cached. It first falls back to the
                ' vti_modifiedby property, then to Editor, and strips the tag from whichever is
                ' found with TrimTaggedID.
                If String.IsNullOrEmpty(_createdBy) Then
                    If _listItemVersionProperties IsNot Nothing Then

                        If _listItemVersionProperties.ContainsKey("vti_modifiedby") Then
                            _createdBy = SPUtility.TrimTaggedID(CStr(_listItemVersionProperties("vti_modifiedby")))
                        Else
                            If _listItemVersionProperties.ContainsKey("Editor") Then
                                _createdBy = SPUtility.TrimTaggedID(CStr(_listItemVersionProperties("Editor")))
                            End If
                        End If


                    End If
                    ' A value without a backslash is treated as a user id and replaced by the
                    ' display name from the parent web. This step needs a parent item, so any
                    ' failure here goes to the catch below.
                    If Not _createdBy.Contains("\") Then 'its not user name. It must be user id. So we are trying to resolve user name here
                        _createdBy = _item.ParentWeb.QueryUserName(_createdBy, UserNameQueryType.DisplayName)

                    End If
                End If

            Catch ex As Exception
                ' On failure, whatever _createdBy holds is returned, possibly empty. Because an
                ' empty value is not treated as cached, the next read tries the lookup again.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersion", "CreatedBy", ex.Message)

            End Try
            Return _createdBy
        End Get
    End Property

    Dim _sizeFromProperties As String = String.Empty

    ''' <summary>
    ''' Gets the version's size, computed from the values of its properties.
    ''' </summary>
    ''' <remarks>This number might be different from actual file size.
    ''' </remarks>
    Public ReadOnly Property SizeFromProperties As String
        Get
            Try
                ' The result is computed once, by joining every property value and counting the
                ' ASCII bytes. For example, the values "ab" and "cde" give "5". Hashtable key
                ' order does not change the total. If there is no property table, the exception is
                ' swallowed and an empty string is returned, so the next read retries.
                If String.IsNullOrEmpty(_sizeFromProperties) Then
                    Dim sb As New System.Text.StringBuilder

                    For Each key As String In _listItemVersionProperties.Keys
                        Dim value As String = CStr(_listItemVersionProperties(key))
                        sb.Append(value)
                    Next


                    _sizeFromProperties = System.Text.Encoding.ASCII.GetBytes(sb.ToString).Length.ToString
                End If
            Catch ex As Exception

            End Try
            Return _sizeFromProperties
        End Get

    End Property

    ''' <summary>
    ''' "-1" is the author id until a constructor resolves one.
    ''' </summary>
    Dim _createdByID As String = "-1" 'ID

    Public ReadOnly Property AuthorID As String
        Get
            Return _createdByID
        End Get
    End Property
    ''' <summary>
    ''' Gets the SPListItem where this version is present.
    ''' </summary>
    Public ReadOnly Property Item As SPListItem
        Get
            Return _item
        End Get
    End Property

    ''' <summary>
    ''' Gets the version id
    ''' </summary>
    Public ReadOnly Property ID As System.Version
        Get
            Return _fileVersionID
        End Get
    End Property

    ''' <summary>
    ''' Gets the version's URL
    ''' </summary>
    Public ReadOnly Property Url As String
        Get
            Return _fileUrl
        End Get
    End Property

    Private _listItemVersionProperties As Hashtable

    ''' <summary>
    ''' Gets/sets additional content about the version instances
    ''' </summary>
    Public Property Properties As Hashtable
        Get
            Return _listItemVersionProperties
        End Get
        Set(ByVal value As Hashtable)
            _listItemVersionProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Resets every base field to an empty or zero state. The version becomes 0.0, and both the
    ''' property table and the parent item become Nothing.
    ''' </summary>
    Private Sub ClearBaseProperties()
        _checkInComment = String.Empty
        _created = New DateTime()
        _createdBy = String.Empty
        _item = Nothing
        _fileVersionID = New Version(0, 0)
        _fileSize = 0
        _fileUrl = String.Empty
        _listItemVersionProperties = Nothing
    End Sub


    ''' <summary>
    ''' Missing attributes read as an empty string or 0. Everything runs in one Try, so a failure at
    ''' any step leaves the later fields at their cleared values and only logs the error.
    ''' </summary>
    Private Sub LoadListItemVersionNode(ByVal listItemVersionNode As XmlElement)
        Try

            _checkInComment = GetStringAttrValue("comments", listItemVersionNode)
            ' The raw "createdRaw" form is preferred. Otherwise the "created" text is parsed with
            ' the list's locale and shifted by the list's TimeZone in minutes. For example, a
            ' TimeZone of 60 turns a parsed 10:00 into 11:00. When both attributes are missing or
            ' unparsable, the current UTC time is used.
            Dim created As String = GetStringAttrValue("createdRaw", listItemVersionNode)
            If Not String.IsNullOrWhiteSpace(created) Then
                _created = SPUtility.GetDateObject(created)
            Else
                created = GetStringAttrValue("created", listItemVersionNode)
                If Not String.IsNullOrWhiteSpace(created) Then
                    Dim cultureInfo As New System.Globalization.CultureInfo(
                        _item.ContainingList.Locale, False)

                    'Try parsing the string value into DateTime if parsing fails, set it to UTC now
                    If Not DateTime.TryParse(created, cultureInfo, System.Globalization.DateTimeStyles.None, _created) Then
                        _created = Date.UtcNow
                    Else
                        'If created date is successfully parsed, then update the time shift
                        _created = _created.AddMinutes(_item.ContainingList.TimeZone)

                    End If
                Else
                    _created = Date.UtcNow
                End If

            End If

            Dim intCreatedBy As Integer = 0

            _createdBy = GetStringAttrValue("createdBy", listItemVersionNode)
            If Integer.TryParse(_createdBy, intCreatedBy) Then
                _createdBy = Item.ParentWeb.QueryUserName(CStr(intCreatedBy))
                _createdByID = CStr(intCreatedBy)
            Else
                _createdByID = _item.ParentWeb.QueryUserID(_createdBy, UserIDQueryType.CDOM, "")
                If Not _createdBy.Contains("\") Then 'its not user name. It must be user id. So we are trying to resolve user name here
                    _createdBy = _item.ParentWeb.QueryUserName(_createdByID)
                End If
            End If


            Dim version As String = GetStringAttrValue("version", listItemVersionNode)

            ' Version text may carry a leading "@". For example, "@2.0" is converted as "2.0".
            If version.StartsWith("@") Then
                _fileVersionID = SPUtility.ConvertToVersion(version.Substring(1))
            Else
                _fileVersionID = SPUtility.ConvertToVersion(version)
            End If
            ' A size that is missing or not a valid 32-bit number becomes 0 through
            ' GetIntAttrValue.
            _fileSize = GetIntAttrValue("size", listItemVersionNode)

            _fileUrl = GetStringAttrValue("url", listItemVersionNode)

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(
                "SPListItemVersion", "Load",
                ex.Message,
                ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing table leaves Properties as Nothing. The lazy property getters then return Nothing,
    ''' except SizeFromProperties, which returns an empty string.
    ''' </summary>
    Private Sub LoadProperties(ByVal propertiesCollection As Hashtable)
        Try
            If propertiesCollection IsNot Nothing Then
                'Stubbing/Cloning is used to avoid the properties being altered across instances
                _listItemVersionProperties = CType(propertiesCollection.Clone(), Hashtable)

            Else
                _listItemVersionProperties = Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersion",
                                                     "LoadProperties", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string, never Nothing, when the attribute is absent.
    ''' </summary>
    Private Function GetStringAttrValue(attrName As String, listItemVersionNode As XmlElement) As String
        Dim attrValue As String = String.Empty
        If listItemVersionNode.HasAttribute(attrName) Then
            attrValue = listItemVersionNode.Attributes(attrName).Value
        End If
        Return attrValue
    End Function

    Private Function GetIntAttrValue(attrName As String, listItemVersionNode As XmlElement) As Integer
        Dim attrValue As String = String.Empty
        Dim intVal As Integer = 0
        If listItemVersionNode.HasAttribute(attrName) Then
            attrValue = listItemVersionNode.Attributes(attrName).Value
        End If
        Try
            ' An empty or non-numeric string makes Convert.ToInt32 throw, and an out-of-range
            ' value overflows. Both cases yield 0.
            intVal = Convert.ToInt32(attrValue)
        Catch ex As Exception
            intVal = 0
        End Try
        Return intVal
    End Function
    ''' <summary>
    ''' Gets the version's content type name
    ''' </summary>
    Public ReadOnly Property ContentTypeName As String
        Get
            ' Nothing means "not looked up yet". A missing table or key leaves the value as
            ' Nothing, so it is rechecked on every read. After an exception, an empty string is
            ' cached and the lookup does not run again.
            If _contentTypeName Is Nothing Then
                With _listItemVersionProperties
                    Try
                        If _listItemVersionProperties IsNot Nothing AndAlso .ContainsKey("ContentType") Then
                            _contentTypeName = .Item("ContentType").ToString
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersion", "ContentTypeName", ex.Message)
                        _contentTypeName = ""
                    End Try
                End With
            End If

            Return _contentTypeName
        End Get
    End Property
    ''' <summary>
    ''' Gets the version's approval status
    ''' </summary>
    Public ReadOnly Property ApprovalStatus As String
        Get
            ' Works the same way as ContentTypeName: the raw _ModerationStatus value is cached as
            ' text on first success, and an empty string is cached after an error.
            If _approvalStatus Is Nothing Then
                With _listItemVersionProperties
                    Try
                        If _listItemVersionProperties IsNot Nothing AndAlso .ContainsKey("_ModerationStatus") Then
                            _approvalStatus = .Item("_ModerationStatus").ToString
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersion", "ApprovalStatus", ex.Message)
                        _approvalStatus = ""
                    End Try
                End With
            End If

            Return _approvalStatus
        End Get
    End Property
    ''' <summary>
    ''' Gets the approver's comments
    ''' </summary>
    Public ReadOnly Property ApproverComments As String
        Get
            ' Works the same way as ApprovalStatus, but reads _ModerationComments.
            If _approverComments Is Nothing Then
                With _listItemVersionProperties
                    Try
                        If _listItemVersionProperties IsNot Nothing AndAlso .ContainsKey("_ModerationComments") Then
                            _approverComments = .Item("_ModerationComments").ToString
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("SPListItemVersion", "ApprovalStatus", ex.Message)
                        _approverComments = ""
                    End Try
                End With
            End If

            Return _approverComments
        End Get
    End Property
    Dim _checkInComment As String
    Dim _created As DateTime
    Dim _item As SPListItem
    Dim _fileVersionID As System.Version
    Dim _fileSize As Integer
    Dim _fileUrl As String
    Dim _disposed As Boolean = False
    ''' <summary>
    ''' These three caches start as Nothing so that an empty string can mean "looked up, failed" in
    ''' their getters.
    ''' </summary>
    Dim _contentTypeName As String = Nothing
    Dim _approvalStatus As String = Nothing
    Dim _approverComments As String = Nothing

#Region "IDisposable Support"
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The table is cleared only on the first Dispose(True) call. _disposed is set even when
        ' disposing is False, so a later Dispose(True) then skips the clearing.
        If Not _disposed Then

            If disposing Then
                'Make sure we are disposing everything here
                If _listItemVersionProperties IsNot Nothing Then
                    ' Clearing affects only this instance's cloned table. Afterwards Properties
                    ' returns Nothing, and SizeFromProperties returns its cached value, or an
                    ' empty string if it was never computed.
                    _listItemVersionProperties.Clear()
                    _listItemVersionProperties = Nothing
                End If

            End If

        End If
        _disposed = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

End Namespace
