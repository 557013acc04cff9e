' Holds one version of a file. It is built either from an XML element plus a table of field
' values, or from a client-object-model FileVersion. The XML path clones the field table and keeps
' the ItemNode for locale and user lookups, then reads attributes into fields. The client path
' copies values straight across and leaves the table and ItemNode as Nothing. Title, Url, Label,
' CreatedBy and PropertyDigest are worked out on first read and cached in their fields. Dispose
' clears and drops whatever table Properties holds.
Imports Pelvera.Windows.Application.Logging
Imports System.Text
Imports Pelvera.Windows.Application.Common
Imports Microsoft.SharePoint.Client
Imports System.Net.Mime
Imports System.Xml
Imports System.Globalization
Imports Pelvera.SharePoint.Utilities.CustomExceptions
Imports Microsoft.SharePoint


Namespace SiteManagement
Public Class FileVersionInfo
    Implements IDisposable


    Private m_checkInComment As String
    Private m_created As Date
    Private m_createdBy As String
    ''' <summary>
    ''' Kept only if nothing overwrites it; the XML path replaces it in both creator branches of
    ''' LoadFromElement unless that method fails before reaching them.
    ''' </summary>
    Private m_createdById As String = SharePointDefinition.ResourceStrings.DefaultUserId()
    Private m_context As ItemNode
    Private m_versionNumber As Version
    Private m_size As Integer
    ''' <summary>
    ''' Empty means not yet computed, so PropertyDigest tries again on every read while it stays
    ''' empty.
    ''' </summary>
    Private m_propertyDigest As String = String.Empty
    Private m_annotation As String
    Private m_properties As System.Collections.Hashtable
    ''' <summary>
    ''' Nothing marks Title, Url and Label as unread; their getters cache the found string, or an
    ''' empty string after a failure.
    ''' </summary>
    Private m_title As String = Nothing
    Private m_url As String = Nothing
    Private m_label As String = Nothing
    Private m_disposed As Boolean = False

    ''' <summary>
    ''' InitializeFields clears m_context, so the ItemNode must be stored after it and before
    ''' LoadFromElement, which reads its regional settings and root web.
    ''' </summary>
    Friend Sub New(elem As Xml.XmlElement, ByVal profileCollection As Hashtable, ByVal spWeb As ItemNode)
        MyBase.New()
        InitializeFields()
        m_context = spWeb

        CopyProperties(profileCollection)

        LoadFromElement(elem)
    End Sub

    ''' <summary>
    ''' Fills only version, date, comment and creator; m_properties and m_context stay Nothing, so
    ''' Title, Url and Label return Nothing here.
    ''' </summary>
    Friend Sub New(ByVal spFileVersion As Microsoft.SharePoint.Client.FileVersion)
        MyBase.New()
        m_versionNumber = New Version(spFileVersion.VersionLabel)
        m_created = spFileVersion.Created
        m_checkInComment = spFileVersion.CheckInComment
        m_createdById = (spFileVersion.CreatedBy).Id
        m_createdBy = (spFileVersion.CreatedBy).LoginName
    End Sub

    Public ReadOnly Property CheckInComment() As String
        Get
            Return Me.m_checkInComment
        End Get
    End Property


    Public ReadOnly Property Created() As DateTime
        Get
            Return Me.m_created
        End Get
    End Property

    Public ReadOnly Property CreatedBy() As String
        Get
            Try
                ' Resolves only once: a non-empty name is returned as is. The primary user field
                ' wins over the secondary one when both are present.
                If String.IsNullOrEmpty(Me.m_createdBy) Then
                    If Not Me.m_properties Is Nothing Then
                        If m_properties.ContainsKey(SharePointDefinition.ResourceStrings.PrimaryUserFieldKey()) Then
                            m_createdBy = ItemNode.ExtractLookupValue(m_properties(SharePointDefinition.ResourceStrings.PrimaryUserFieldKey()))
                        ElseIf m_properties.ContainsKey(SharePointDefinition.ResourceStrings.SecondaryUserFieldKey()) Then
                            m_createdBy = ItemNode.ExtractLookupValue(m_properties(SharePointDefinition.ResourceStrings.SecondaryUserFieldKey()))
                        End If
                    End If

                    ' A name without the account separator is taken as a display name and swapped
                    ' for the account name the root web returns for it.
                    If Not Me.m_createdBy.Contains(SharePointDefinition.ResourceStrings.AccountNameSeparator()) Then
                        m_createdBy = m_context.RootWeb.LookupAccountName(m_createdBy, Pelvera.SharePoint.Remoting.RequestManagement.UserNameQueryType.DisplayName)
                    End If
                End If

            Catch ex As Exception
                ' Failures are logged and the getter returns whatever name was held at that point.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.FileVersionLogSource(), SharePointDefinition.ResourceStrings.CreatedByReadError(), ex.Message)
            End Try

            Return Me.m_createdBy

        End Get
    End Property

    Public ReadOnly Property PropertyDigest() As String
        Get
            Try
                ' The digest is the ASCII byte count of all property values joined together; for
                ' example, values "ab" and "cde" give "5". With no table, the thrown exception is
                ' swallowed and the empty string is returned.
                If String.IsNullOrEmpty(Me.m_propertyDigest) Then
                    Dim key As String
                    Dim valueString As String

                    Dim sb As New System.Text.StringBuilder()
                    For Each key In m_properties.Keys
                        valueString = m_properties(key)
                        sb.Append(valueString)
                    Next

                    Me.m_propertyDigest = System.Text.Encoding.ASCII.GetBytes(sb.ToString).Length.ToString
                End If

            Catch ex As Exception

            End Try
            Return Me.m_propertyDigest
        End Get
    End Property

    Public ReadOnly Property CreatedById() As String
        Get
            Return Me.m_createdById
        End Get
    End Property

    Public ReadOnly Property Context() As ItemNode
        Get
            Return Me.m_context
        End Get
    End Property

    Public ReadOnly Property VersionNumber() As Version
        Get
            Return Me.m_versionNumber
        End Get
    End Property

    Public ReadOnly Property Annotation() As String
        Get
            Return Me.m_annotation
        End Get
    End Property

    Public Property Properties() As Hashtable
        Get
            Return m_properties
        End Get
        Set(ByVal value As Hashtable)
            m_properties = value
        End Set
    End Property

    Public ReadOnly Property Title() As String
        Get
            ' If the table lacks the key, the field stays Nothing and the lookup repeats on the
            ' next read, while a failure caches an empty string.
            If Me.m_title Is Nothing Then
                Dim pColl As Hashtable = m_properties
                Try

                    If pColl IsNot Nothing AndAlso pColl.ContainsKey(SharePointDefinition.ResourceStrings.TitleFieldKey()) Then
                        m_title = pColl.Item(SharePointDefinition.ResourceStrings.TitleFieldKey()).ToString
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.FileVersionLogSource(), SharePointDefinition.ResourceStrings.TitleReadError(), ex.Message)
                    m_title = ""
                Finally
                    pColl = Nothing
                End Try
            End If

            Return Me.m_title
        End Get
    End Property

    Public ReadOnly Property Url() As String
        Get
            ' Same caching rule as Title, using the URL field key.
            If Me.m_url Is Nothing Then
                Dim pColl As Hashtable = m_properties
                Try

                    If pColl IsNot Nothing AndAlso pColl.ContainsKey(SharePointDefinition.ResourceStrings.UrlFieldKey()) Then
                        m_url = pColl.Item(SharePointDefinition.ResourceStrings.UrlFieldKey()).ToString
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.FileVersionLogSource(), SharePointDefinition.ResourceStrings.UrlReadError(), ex.Message)
                    m_url = ""
                Finally
                    pColl = Nothing
                End Try
            End If

            Return Me.m_url
        End Get
    End Property

    Public ReadOnly Property Label() As String
        Get
            ' Same caching rule as Title, using the label field key.
            If Me.m_label Is Nothing Then
                Dim pColl As Hashtable = m_properties
                Try

                    If pColl IsNot Nothing AndAlso pColl.ContainsKey(SharePointDefinition.ResourceStrings.LabelFieldKey()) Then
                        m_label = pColl.Item(SharePointDefinition.ResourceStrings.LabelFieldKey()).ToString
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.FileVersionLogSource(), SharePointDefinition.ResourceStrings.UrlReadError(), ex.Message)
                    m_label = ""
                Finally
                    pColl = Nothing
                End Try
            End If

            Return Me.m_label
        End Get
    End Property

    ''' <summary>
    ''' Sets the defaults the XML constructor keeps when an attribute is absent or LoadFromElement
    ''' stops early.
    ''' </summary>
    Private Sub InitializeFields()
        Me.m_checkInComment = String.Empty
        Me.m_created = Nothing
        Me.m_createdBy = String.Empty
        Me.m_context = Nothing
        Me.m_versionNumber = New Version(0, 0)
        m_size = 0
        m_annotation = String.Empty
        m_properties = Nothing
    End Sub

    ''' <summary>
    ''' Any exception is logged; fields assigned before it keep their new values and the rest keep
    ''' the InitializeFields defaults.
    ''' </summary>
    Private Sub LoadFromElement(ByVal elem As XmlElement)
        Try

            Me.m_checkInComment = GetAttributeValue(SharePointDefinition.ResourceStrings.CheckInCommentAttribute(), elem)
            Dim strDateModified As String = GetAttributeValue(SharePointDefinition.ResourceStrings.CreatedAttribute(), elem)

            ' The primary created attribute goes through the date parser with the web's locale. If
            ' it is absent, the legacy attribute is parsed with the same culture and shifted by
            ' WebPartTotal minutes. A missing or unparseable date falls back to the current UTC
            ' time.
            If (Not String.IsNullOrWhiteSpace(strDateModified)) Then
                Me.m_created = App.SharePointSync.DateParser.aik(strDateModified, New System.Globalization.CultureInfo(m_context.RegionalSettings.LocaleId, False))

            Else
                ' For older server version
                strDateModified = GetAttributeValue(SharePointDefinition.ResourceStrings.LegacyCreatedAttribute(), elem)

                If (Not String.IsNullOrWhiteSpace(strDateModified)) Then
                    Dim culture As CultureInfo = New CultureInfo(m_context.RegionalSettings.LocaleId, False)
                    If (DateTime.TryParse(strDateModified, culture, DateTimeStyles.None, m_created)) Then
                        m_created = m_created.AddMinutes(m_context.RegionalSettings.WebPartTotal)
                    Else
                        m_created = DateTime.UtcNow
                    End If
                Else
                    m_created = DateTime.UtcNow
                End If
            End If

            Dim t As Integer = 0
            m_createdBy = GetAttributeValue(SharePointDefinition.ResourceStrings.CreatedByAttribute(), elem)
            ' A purely numeric creator, such as "17", is taken as a user id: "17" becomes the id
            ' and the account name is looked up from it. Otherwise the value is treated as a login
            ' name and its id is resolved. The name is then replaced only when it lacks the
            ' account separator.
            If Integer.TryParse(m_createdBy, t) Then
                m_createdBy = Context.RootWeb.LookupAccountName(CStr(t))
                m_createdById = CStr(t)

            Else
                m_createdById = m_context.RootWeb.ResolveUserId(m_createdBy, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.LogOnName, "")
                If Not m_createdBy.Contains(SharePointDefinition.ResourceStrings.AccountNameSeparator()) Then
                    m_createdBy = m_context.RootWeb.LookupAccountName(m_createdById)
                End If
            End If
            Dim strVersionLabel As String = GetAttributeValue(SharePointDefinition.ResourceStrings.VersionLabelAttribute(), elem)

            ' When the label starts with the prefix, exactly one leading character is dropped
            ' before parsing.
            If strVersionLabel.StartsWith(SharePointDefinition.ResourceStrings.VersionLabelPrefix()) Then
                m_versionNumber = PermissionConverter.ParseVersion(strVersionLabel.Substring(1))
            Else
                m_versionNumber = PermissionConverter.ParseVersion(strVersionLabel)
            End If

            m_size = GetIntegerAttribute(SharePointDefinition.ResourceStrings.SizeAttribute(), elem)
            m_annotation = GetAttributeValue(SharePointDefinition.ResourceStrings.AnnotationAttribute(), elem)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.FileVersionLogSource(), SharePointDefinition.ResourceStrings.VersionLoadError(), ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Clones the table so later changes to the caller's table do not show here; Hashtable.Clone is
    ''' shallow, so the value objects themselves are shared.
    ''' </summary>
    Private Sub CopyProperties(ByVal fields As Hashtable)
        Try
            If fields IsNot Nothing Then
                Me.m_properties = CType(fields.Clone(), Collections.Hashtable)
            Else
                Me.m_properties = Nothing
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.FileVersionLogSource(), SharePointDefinition.ResourceStrings.PropertiesCopyError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the empty string, never Nothing, for an absent attribute, so callers can call string
    ''' methods on the result.
    ''' </summary>
    Private Function GetAttributeValue(ByVal fieldInternalName As String, ByVal elem As XmlElement) As String
        GetAttributeValue = String.Empty
        If elem.HasAttribute(fieldInternalName) Then
            GetAttributeValue = elem.Attributes(fieldInternalName).Value
        End If
    End Function

    ''' <summary>
    ''' An absent attribute leaves an empty string, which Convert.ToInt32 rejects, so the result is
    ''' 0; "2048" gives 2048 and "12kb" gives 0.
    ''' </summary>
    Private Function GetIntegerAttribute(ByVal fieldInternalName As String, ByVal elem As XmlElement) As Integer
        Dim tvalue As String = String.Empty
        GetIntegerAttribute = 0
        If elem.HasAttribute(fieldInternalName) Then
            tvalue = elem.Attributes(fieldInternalName).Value
        End If
        Try
            GetIntegerAttribute = Convert.ToInt32(tvalue)
        Catch ex2 As Exception
            GetIntegerAttribute = 0
        End Try
    End Function


#Region "IDisposable implementation"
    ''' <summary>
    ''' Clears the held table, which may be one assigned through Properties rather than the clone,
    ''' then marks the object disposed so later calls skip the cleanup.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.m_disposed Then
            If disposing Then
                If (Not m_properties Is Nothing) Then
                    m_properties.Clear()
                    m_properties = Nothing
                End If
            End If
        End If
        Me.m_disposed = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

End Class
End Namespace
