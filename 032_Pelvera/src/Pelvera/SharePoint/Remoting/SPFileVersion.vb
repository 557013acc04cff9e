' Represents one version of a SharePoint file. It is built either from an XML element of a version
' listing plus a table of extended properties, or from a client object model FileVersion. Each
' constructor first resets fields through Init and then sets the parent SPFile, which the loaders
' need for the list locale, time zone, web URL and user lookups. On the XML path, Load writes the
' check-in comment, last-modified time and size back into a cloned property table under vti_ keys.
' Content type and approval values are read lazily from that table, and binary content is
' downloaded through the parent web's request manager.
Imports System.Collections
Imports System.Xml
Imports Microsoft.SharePoint.Client
Imports System.IO
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting
    ''' <summary>
    ''' Represents a specific version of a file.
    ''' </summary>
    Public Class SPFileVersion
        Implements IDisposable
#Region "Variables"

        Private m_checkInComment As String
        Private m_created As DateTime
        Private m_createdBy As String
        ''' <summary>
        ''' Init does not reset this field, so it keeps "-1" until a loader resolves a creator ID.
        ''' </summary>
        Private m_authorID As String = "-1"
        Private m_ParentFile As SPFile
        Private m_id As Version
        Private m_size As Integer
        Private m_url As String
        Private m_properties As Hashtable
        ''' <summary>
        ''' This is the URL passed to DownloadDocument. The XML loader copies the url attribute into
        ''' it, and the FileVersion loader builds it as web URL + "/" + the relative version URL.
        ''' </summary>
        Private m_fileversionURl As String = String.Empty
        ''' <summary>
        ''' These three hold Nothing to mean "not yet looked up". A caught failure stores "" so the
        ''' lookup is not retried, but a missing key leaves Nothing and the lookup runs again on the
        ''' next read.
        ''' </summary>
        Private m_contentTypeName As String = Nothing
        Private m_approvalStatus As String = Nothing
        Private m_approverComments As String = Nothing
        Private m_disposed As Boolean = False

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The order of steps matters. Init clears m_ParentFile, so the parent is assigned after
        ''' it. LoadProperties must run before Load, because Load writes into m_properties without a
        ''' null check. If fileversionProperties is Nothing, the first ContainsKey in Load throws,
        ''' is logged, and every field after the check-in comment keeps its default.
        ''' </summary>
        Friend Sub New(elm As XmlElement, fileversionProperties As Hashtable, parentFile As SPFile)
            MyBase.New()
            ' Load variables with default values
            Init()
            ' Copy parent file to local variable
            m_ParentFile = parentFile
            ' Copy extended properties to local variable
            LoadProperties(fileversionProperties)
            ' Load version object from XmlElement
            Load(elm)
        End Sub

        ''' <summary>
        ''' No property table is supplied here, so Properties stays Nothing and the lazy getters
        ''' below fall back to their defaults.
        ''' </summary>
        Friend Sub New(fileVersion As FileVersion, parentFile As SPFile)
            MyBase.New()
            Init()
            m_ParentFile = parentFile
            Load(fileVersion)
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Gets the comment added to the file version when it was checked in.
        ''' </summary>
        Public ReadOnly Property CheckInComment() As String
            Get
                Return m_checkInComment
            End Get
        End Property

        ''' <summary>
        ''' Gets the creation date and time of the file version.
        ''' </summary>
        Public ReadOnly Property Created() As DateTime
            Get
                Return m_created
            End Get
        End Property

        ''' <summary>
        ''' Gets the user name of the user who created the file version.
        ''' </summary>
        Public ReadOnly Property CreatedBy() As String
            Get
                Return m_createdBy
            End Get
        End Property

        Public ReadOnly Property AuthorID() As String
            Get
                Return m_authorID
            End Get
        End Property

        ''' <summary>
        ''' Gets the file that this version belongs to.
        ''' </summary>
        Public ReadOnly Property File() As SPFile
            Get
                Return m_ParentFile
            End Get
        End Property

        ''' <summary>
        ''' Gets the version number of the file version.
        ''' </summary>
        Public ReadOnly Property ID() As Version
            Get
                Return m_id
            End Get
        End Property

        ''' <summary>
        ''' This reads the parent file's property table, not this version's. The result is True only
        ''' when ContentTypeId exists and its text starts with the given prefix, and False when the
        ''' key is absent.
        ''' </summary>
        Public ReadOnly Property IsWikiPage() As Boolean
            Get
                Dim wPg = False
                If m_ParentFile.Properties.ContainsKey("ContentTypeId") Then
                    If m_ParentFile.Properties("ContentTypeId").ToString.StartsWith("0x010108") = True Then
                        wPg = True
                    Else
                    End If
                Else
                End If
                Return wPg
            End Get
        End Property

        ''' <summary>
        ''' Gets the size in bytes of the file version.
        ''' </summary>
        Public ReadOnly Property Size() As Integer
            Get
                ' The table is consulted only while m_size is 0, and a nonzero value found there
                ' is cached. CInt throws if the stored value is not numeric.
                If m_size = 0 AndAlso m_properties IsNot Nothing AndAlso m_properties.ContainsKey("File_x0020_Size") Then
                    m_size = CInt(m_properties("File_x0020_Size"))
                End If
                Return m_size
            End Get
        End Property

        ''' <summary>
        ''' Gets the decorated URL to the file version.
        ''' </summary>
        Public ReadOnly Property Url() As String
            Get
                Return m_url
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets a collection of extended file version property values.
        ''' </summary>
        Public Property Properties() As Hashtable
            Get
                Return m_properties
            End Get
            Set(value As Hashtable)
                m_properties = value
            End Set
        End Property

        Public ReadOnly Property FileversionURl() As String
            Get
                Return m_fileversionURl
            End Get
        End Property

        Public ReadOnly Property ContentTypeName() As String
            Get
                ' A value found under ContentType is cached. If the table is Nothing or lacks the
                ' key, the field stays Nothing and the check repeats on every read.
                If m_contentTypeName Is Nothing Then
                    Dim propertyTable As Hashtable = Me.m_properties
                    Try
                        If propertyTable IsNot Nothing AndAlso propertyTable.ContainsKey("ContentType") Then
                            m_contentTypeName = propertyTable("ContentType").ToString
                        End If
                    Catch ex As Exception

                        Dim errorLogWriter As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
                        errorLogWriter.WriteToLog("SPFileVersion", "ContentTypeName", ex.Message)
                        m_contentTypeName = ""
                    Finally
                        propertyTable = Nothing
                    End Try

                End If
                Return m_contentTypeName
            End Get
        End Property


        Public ReadOnly Property ApprovalStatus() As String
            Get
                If m_approvalStatus Is Nothing Then
                    Dim propertyTable As Hashtable = Me.m_properties
                    Dim num As Integer = -1
                    Try
                        If propertyTable IsNot Nothing AndAlso propertyTable.ContainsKey("_ModerationStatus") Then
                            ' A numeric status such as "2" parses, and the cached value becomes
                            ' the text SPUtility.GetApprovalStatusText returns for 2. Any
                            ' non-numeric value is kept as its own string.
                            If Integer.TryParse(propertyTable("_ModerationStatus"), num) Then
                                Me.m_approvalStatus = SPUtility.GetApprovalStatusText(num)
                            Else
                                Me.m_approvalStatus = propertyTable("_ModerationStatus").ToString()
                            End If
                        End If
                    Catch ex As Exception
                        Dim errorLogWriter As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
                        errorLogWriter.WriteToLog("SPFileVersion", "ApprovalStatus", ex.Message)
                        Me.m_approvalStatus = ""
                    Finally
                        propertyTable = Nothing
                    End Try

                End If
                Return Me.m_approvalStatus
            End Get
        End Property

        Public ReadOnly Property ApproverComments() As String
            Get
                If m_approverComments Is Nothing Then
                    Dim propertyTable As Hashtable = Me.m_properties
                    Try
                        ' This works the same way as ContentTypeName: the value is cached once
                        ' found, and "" is stored after a logged exception.
                        If propertyTable IsNot Nothing AndAlso propertyTable.ContainsKey("_ModerationComments") Then
                            m_approverComments = propertyTable("_ModerationComments").ToString()
                        End If
                    Catch ex As Exception
                        Dim errorLogWriter As IErrorLogWriter = ErrorLog.ActiveErrorLogWriter
                        errorLogWriter.WriteToLog("SPFileVersion", "ApprovalStatus", ex.Message)
                        m_approverComments = ""
                    Finally
                        propertyTable = Nothing
                    End Try

                End If
                Return Me.m_approverComments
            End Get
        End Property

#End Region

#Region "Method"

        ''' <summary>
        ''' Gets a Stream containing an array of binary values that represent the file version.
        ''' </summary>
        Public Function OpenBinary() As Stream
            ' Passing Nothing as the writer makes DownloadDocument return the content as a Stream
            ' rather than writing it out.
            Return Me.File.ParentWeb.RequestManager.DownloadDocument(File.ParentWeb.Url, m_fileversionURl, Nothing)
        End Function

        Public Function WriteBinaryTo(ByVal writer As BinaryWriter) As Boolean
            ' The method returns True once DownloadDocument returns. Any exception from the
            ' download reaches the caller unchanged.
            Me.File.ParentWeb.RequestManager.DownloadDocument(File.ParentWeb.Url, m_fileversionURl, writer)
            Return True
        End Function

#End Region

#Region "Helper Function"

        ''' <summary>
        ''' Only these fields are reset here. m_authorID, m_fileversionURl and the three lazy caches
        ''' rely on their field initializers.
        ''' </summary>
        Private Sub Init()
            ' Set default values
            m_checkInComment = String.Empty
            m_created = New DateTime()
            m_createdBy = String.Empty
            m_ParentFile = Nothing
            m_id = New Version(0, 0)
            m_size = 0
            m_url = String.Empty
            m_properties = Nothing
        End Sub

        Private Sub Load(elm As XmlElement)
            ' The whole load sits in one Try block. A failure at any step logs the error and keeps
            ' what was already assigned, while later fields stay at their Init defaults.
            Try
                ' Check-in comment
                m_checkInComment = GetElementAttribute("comments", elm)
                ' Each value is upserted into the table, overwriting an existing key or adding a
                ' new one, so the cloned properties reflect the XML values.
                If m_properties.ContainsKey("vti_sourcecontrolcheckincomment") Then
                    m_properties("vti_sourcecontrolcheckincomment") = m_checkInComment
                Else
                    m_properties.Add("vti_sourcecontrolcheckincomment", m_checkInComment)
                End If
                ' Decorated file version URL
                m_fileversionURl = GetElementAttribute("url", elm)
                ' Date created
                Dim createdTime As String = GetElementAttribute("createdRaw", elm)
                ' createdRaw is preferred and mirrored into vti_timelastmodified in the list
                ' locale's format. Otherwise created is parsed in that culture and shifted by the
                ' list's TimeZone minutes; for example, with 60, a parsed 10:00 becomes 11:00. If
                ' neither attribute is usable, m_created becomes UtcNow and the property table is
                ' left untouched.
                If Not String.IsNullOrWhiteSpace(createdTime) Then
                    't studio recent ver is not returning createdRaw for some cases. Falling back to created instead
                    m_created = SPUtility.GetDateObject(createdTime)
                    Dim dtfi As System.Globalization.DateTimeFormatInfo = New System.Globalization.CultureInfo(m_ParentFile.ContainingList.Locale, False).DateTimeFormat
                    If m_properties.ContainsKey("vti_timelastmodified") Then
                        m_properties("vti_timelastmodified") = m_created.ToString(dtfi)
                    Else
                        m_properties.Add("vti_timelastmodified", m_created.ToString(dtfi))
                    End If
                Else
                    createdTime = GetElementAttribute("created", elm)
                    If Not String.IsNullOrWhiteSpace(createdTime) Then
                        Dim culture As System.Globalization.CultureInfo = New System.Globalization.CultureInfo(Me.File.ContainingList.Locale, False)
                        If DateTime.TryParse(createdTime, culture, System.Globalization.DateTimeStyles.None, m_created) Then
                            m_created = m_created.AddMinutes(File.ContainingList.TimeZone)
                            If m_properties.ContainsKey("vti_timelastmodified") Then
                                m_properties("vti_timelastmodified") = m_created.ToString(culture.DateTimeFormat)
                            Else
                                m_properties.Add("vti_timelastmodified", m_created.ToString(culture.DateTimeFormat))
                            End If
                        Else
                            m_created = DateTime.UtcNow
                        End If
                    Else
                        m_created = DateTime.UtcNow
                    End If
                End If


                ' Person who created this file
                Dim createdById As Integer = 0
                m_createdBy = GetElementAttribute("createdBy", elm)
                ' A numeric createdBy is treated as a user ID and resolved to a name. Any other
                ' value is treated as a name and resolved to an ID. That name is then replaced by
                ' the ID's user name unless it contains a backslash, in which case it is kept as
                ' given.
                If Integer.TryParse(m_createdBy, createdById) Then
                    m_createdBy = m_ParentFile.ParentWeb.QueryUserName(createdById)
                    m_authorID = createdById
                Else
                    m_authorID = m_ParentFile.ParentWeb.QueryUserID(Me.CreatedBy, Remoting.RequestManagement.UserIDQueryType.GetLoginNameFromDisplayName, "")
                    If m_createdBy.Contains("\") = False Then 'As was not able to get the Display Name, So keeping email id instead
                        m_createdBy = m_ParentFile.ParentWeb.QueryUserName(m_authorID)
                    End If
                End If

                ' Version
                Dim versionText As String = GetElementAttribute("version", elm)
                ' A leading "@" is stripped before conversion, so "@3.0" and "3.0" yield the same
                ' version. A missing attribute gives "", so StartsWith cannot fail on Nothing.
                If versionText.StartsWith("@") Then
                    m_id = SPUtility.ConvertToVersion(versionText.Substring(1))
                Else
                    m_id = SPUtility.ConvertToVersion(versionText)
                End If
                ' Size
                m_size = GetElementAttributeAsInteger("size", elm)
                If m_properties.ContainsKey("vti_filesize") Then
                    m_properties("vti_filesize") = m_size
                Else
                    m_properties.Add("vti_filesize", m_size)
                End If
                ' Decorated file version URL
                m_url = GetElementAttribute("url", elm)
            Catch ex As Exception
                ' Log error
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFileVersion", "Load", ex.Message, ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' There is no Try block here, so errors reach the constructor's caller. New Version throws
        ''' unless VersionLabel has a form such as "2.1".
        ''' </summary>
        Private Sub Load(fileVersion As FileVersion)
            m_id = New Version(fileVersion.VersionLabel)
            m_created = fileVersion.Created
            m_checkInComment = fileVersion.CheckInComment
            ' Size is copied only when the parent web's family is later than SharePoint2007.
            ' Otherwise it stays 0.
            If (Me.File.ContainingList.ParentWeb.Version.Family > SPVersionFamily.SharePoint2007) Then
                m_size = fileVersion.Size
            End If
            m_authorID = fileVersion.CreatedBy.Id
            m_createdBy = fileVersion.CreatedBy.LoginName
            m_fileversionURl = Me.File.ContainingList.ParentWeb.Url + "/" + fileVersion.Url
        End Sub

        ''' <summary>
        ''' The table is cloned so that Load's vti_ writes do not change the caller's table.
        ''' Hashtable.Clone copies the entries but not the objects they refer to.
        ''' </summary>
        Private Sub LoadProperties(fileversionProperties As Hashtable)
            Try
                If fileversionProperties IsNot Nothing Then
                    m_properties = CType(fileversionProperties.Clone, Hashtable)
                Else
                    m_properties = Nothing
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPFileVersion", "LoadProperties", ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' This returns String.Empty, never Nothing, when the attribute is absent, so callers can
        ''' call string methods on the result directly.
        ''' </summary>
        Private Function GetElementAttribute(attr As String, elm As XmlElement) As String
            Dim strValue As String = String.Empty
            If elm.HasAttribute(attr) Then
                strValue = elm.Attributes(attr).Value
            End If
            Return strValue
        End Function

        ''' <summary>
        ''' Convert.ToInt32 throws on "", non-numeric or out-of-range text, and each of these yields
        ''' 0. For example, "2048" gives 2048, while an absent attribute gives 0.
        ''' </summary>
        Private Function GetElementAttributeAsInteger(attr As String, elm As XmlElement) As Integer
            Dim strValue As String = String.Empty
            Dim intValue As Integer = 0

            If elm.HasAttribute(attr) Then
                strValue = elm.Attributes(attr).Value
            End If
            Try
                intValue = Convert.ToInt32(strValue)
            Catch ex As Exception
                intValue = 0
            End Try

            Return intValue
        End Function

#End Region

#Region "Dispose Method"

        ''' <summary>
        ''' The table is cleared only on the first call with disposing True. This empties whatever
        ''' table Properties holds, including one assigned through the setter. m_disposed is set in
        ''' every case, so later calls do nothing.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(disposing As [Boolean])
            If Not m_disposed Then
                If disposing Then
                    If m_properties IsNot Nothing Then
                        m_properties.Clear()
                        m_properties = Nothing
                    End If
                End If
            End If
            m_disposed = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' SuppressFinalize keeps the runtime from calling a finalizer after explicit disposal.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
