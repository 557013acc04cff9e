' Two plain holders for web part placement data with no logic of their own. WebPartZoneDetails
' uses public typed fields, with Guid identifiers and an Integer zone index. WebpartDetails keeps
' zone, index, title and storage key as strings behind simple properties, alongside the web part
' XML and a wiki flag with its content.
Namespace Pelvera.SharePoint.Remoting
    Public Class WebPartZoneDetails
        Public WebPartID As Guid
        Public ZoneID As String
        Public ZoneIndex As Integer
        Public Title As String
        Public StorageKey As Guid

        ''' <summary>
        ''' The parameterless constructor leaves the Guids empty, the strings Nothing and ZoneIndex
        ''' 0.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Visual Basic names are case-insensitive, so each parameter hides the field of the same
        ''' name. Me. is what makes each assignment target the field.
        ''' </summary>
        Public Sub New(ByVal webPartID As Guid, ByVal zoneId As String, ByVal zoneIndex As Integer, ByVal title As String, ByVal storageKey As Guid)
            Me.WebPartID = webPartID
            Me.ZoneID = zoneId
            Me.ZoneIndex = zoneIndex
            Me.Title = title
            Me.StorageKey = storageKey
        End Sub
    End Class
    Public Class WebpartDetails
        Private m_ZoneID As String = String.Empty
        ''' <summary>
        ''' ZoneIndex and StorageKey are strings here, unlike the Integer and Guid fields in
        ''' WebPartZoneDetails, so callers must convert. All string fields start as String.Empty
        ''' rather than Nothing.
        ''' </summary>
        Private m_ZoneIndex As String = String.Empty
        Private m_Xml As String = String.Empty
        Private m_Title As String = String.Empty
        Private m_StorageKey As String = String.Empty
        ''' <summary>
        ''' IsWikiPage defaults to False and WikiContent to String.Empty until a caller sets them.
        ''' </summary>
        Private m_IsWikiPage As Boolean = False
        Private m_WikiContent As String = String.Empty

        Public Property ZoneID() As String
            Get
                Return m_ZoneID
            End Get
            Set(value As String)
                m_ZoneID = value
            End Set
        End Property

        Public Property ZoneIndex() As String
            Get
                Return m_ZoneIndex
            End Get
            Set(value As String)
                m_ZoneIndex = value
            End Set
        End Property

        Public Property StorageKey() As String
            Get
                Return m_StorageKey
            End Get
            Set(value As String)
                m_StorageKey = value
            End Set
        End Property

        Public Property IsWikiPage() As Boolean
            Get
                Return m_IsWikiPage
            End Get
            Set(value As Boolean)
                m_IsWikiPage = value
            End Set
        End Property

        Public Property WikiContent() As String
            Get
                Return m_WikiContent
            End Get
            Set(value As String)
                m_WikiContent = value
            End Set
        End Property

        Public Property Xml() As String
            Get
                Return m_Xml
            End Get
            Set(value As String)
                m_Xml = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return m_Title
            End Get
            Set(value As String)
                m_Title = value
            End Set
        End Property
    End Class
End Namespace
