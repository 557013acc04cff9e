' Declares the XML shapes sent to and read back from a SharePoint remoting layer: requests to
' create or update lists, webs, users and groups, and containers for list results, permissions,
' content-type field links, views and batch item updates. Each class is a plain holder of public
' fields, and the attributes on each field decide whether a value becomes an XML attribute, a
' child element, element text or a wrapped array. The descriptor classes sit at the top. Their
' constructors allocate each nested list or object, so a caller can fill them directly without
' null checks. Every class has a public parameterless constructor, declared or implicit, which
' XmlSerializer needs to build instances. The parameterized constructors are shortcuts for
' callers, and the serializer never uses them.
Imports Pelvera.SharePoint.Common.Extractor
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.Schema
#Region "List Create Schema"

    ''' <summary>
    ''' Serialized as three attributes, for example ListName="Docs" Description="x" TemplateID="5".
    ''' TemplateID is a value type, so it is always written, even when it is 0.
    ''' </summary>
    Public Class ListCreateSchema

#Region "Properties"

        <XmlAttribute()>
        Public ListName As String
        <XmlAttribute()>
        Public Description As String
        <XmlAttribute()>
        Public TemplateID As Integer

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Leaves ListName and Description as Nothing, so the serializer omits those attributes
        ''' until they are set. TemplateID stays 0.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Constructor with Parameters
        ''' </summary>
        ''' <param name="_list"> List Name</param>
        ''' <param name="_desc"> Description</param>
        ''' <param name="_tid"> Template ID</param>
        Friend Sub New(ByVal _list As String, ByVal _desc As String, ByVal _tid As Integer)
            ' Friend, so only code in the same assembly can use this shortcut. It copies the three
            ' arguments in order without checking them.
            ListName = _list
            Description = _desc
            TemplateID = _tid
        End Sub

#End Region

    End Class


#End Region

#Region "List Update Schema"

    ''' <summary>
    ''' Every Boolean and Integer field here is a value type, so each update writes all flags and
    ''' limits, including False and 0, and not only the fields a caller changed.
    ''' </summary>
    Public Class ListUpdateSchema

#Region "Properties"

        <XmlAttribute()>
        Public ID As String
        <XmlAttribute()>
        Public Title As String
        <XmlAttribute()>
        Public Description As String
        <XmlAttribute()>
        Public EnableAttachments As Boolean
        <XmlAttribute()>
        Public EnableModeration As Boolean
        <XmlAttribute()>
        Public EnableVersioning As Boolean
        <XmlAttribute()>
        Public EnableMinorVersion As Boolean
        <XmlAttribute()>
        Public MajorVersionLimit As Integer
        <XmlAttribute()>
        Public MajorWithMinorVersionsLimit As Integer
        ''' <summary>
        ''' Written as the enum member's name, not its number, so renaming a member of
        ''' DraftVisibilityType changes the XML.
        ''' </summary>
        <XmlAttribute()>
        Public DraftVersionVisibility As DraftVisibilityType
        ''' <summary>
        ''' Initializers run in the constructor before deserialization fills the fields. When
        ''' incoming XML lacks AllowContentTypes or OnQuickLaunch, these stay True, while the other
        ''' Booleans fall back to False.
        ''' </summary>
        <XmlAttribute()>
        Public AllowContentTypes As Boolean = True
        <XmlAttribute()>
        Public OnQuickLaunch As Boolean = True
        <XmlAttribute()>
        Public RequireCheckout As Boolean
        <XmlAttribute()>
        Public Hidden As Boolean
        <XmlAttribute()>
        Public AllowMultiResponses As Boolean
        <XmlAttribute()>
        Public ShowUser As Boolean
        <XmlAttribute()>
        Public MultipleDataList As Boolean
        <XmlAttribute()>
        Public EnableAssignedToEmail As Boolean
        <XmlAttribute()>
        Public EmailInsertsFolder As String
        <XmlAttribute()>
        Public EmailAlias As String
        <XmlAttribute()>
        Public SendToLocation As String

#End Region

    End Class

    ''' <summary>
    ''' Declares nothing of its own, so its attributes are exactly those of ListUpdateSchema. Only
    ''' its CLR type and default type name differ.
    ''' </summary>
    Public Class IssueListUpdateSchema : Inherits ListUpdateSchema

    End Class

    ''' <summary>
    ''' Every field is String, so attribute text such as TRUE or 500 is kept exactly as received. A
    ''' Boolean field would reject TRUE, because XmlSerializer accepts only true, false, 1 and 0.
    ''' </summary>
    Public Class ListPropertiesSchema
        <XmlAttribute()>
        Public ID As String
        <XmlAttribute()>
        Public BaseType As String
        <XmlAttribute()>
        Public Version As String
        <XmlAttribute()>
        Public ServerTemplate As String
        <XmlAttribute()>
        Public EnableAttachments As String
        <XmlAttribute()>
        Public EnableModeration As String
        <XmlAttribute()>
        Public EnableVersioning As String
        <XmlAttribute()>
        Public EnableMinorVersion As String
        <XmlAttribute()>
        Public RequireCheckout As String
        <XmlAttribute()>
        Public MajorVersionLimit As String
        <XmlAttribute()>
        Public MajorWithMinorVersionsLimit As String
        <XmlAttribute()>
        Public Hidden As String
        <XmlAttribute()>
        Public AllowMultiResponses As String
        <XmlAttribute()>
        Public MultipleDataList As String
        <XmlAttribute()>
        Public EnableAssignedToEmail As String
        <XmlAttribute()>
        Public EmailInsertsFolder As String
        <XmlAttribute()>
        Public EmailAlias As String
        <XmlAttribute()>
        Public SendToLocation As String
    End Class

    ''' <summary>
    ''' Serializable matters only to runtime or binary serialization. XmlSerializer ignores it. The
    ''' single ListUpdateSchema is written as one List element carrying all its attributes.
    ''' </summary>
    <Serializable()>
    Public Class ListUpdateDescriptor

#Region "Properties"
        <XmlElement("List")>
        Public ListProperties As ListUpdateSchema
#End Region

#Region "Constructor"

        Public Sub New()
            ' Allocated up front, so a caller can set ListProperties.Title directly, and a fresh
            ' descriptor still serializes a List element with the default attribute values.
            ListProperties = New ListUpdateSchema()
        End Sub

#End Region

    End Class

#End Region

#Region "List Result Schema"

    ''' <summary>
    ''' XmlType gives this type the name Results. Inside ListResultMethodDescriptor the
    ''' XmlElement("Results") on the field fixes the element name anyway.
    ''' </summary>
    <XmlType("Results")>
    Public Class ListResultSchema

#Region "Properties"

        ''' <summary>
        ''' Each of the three lists becomes a wrapper holding Method children. Two new fields give
        ''' NewFields containing two Method elements. The order of the XmlArrayItem and XmlArray
        ''' attributes does not matter.
        ''' </summary>
        <XmlArrayItem("Method")>
        <XmlArray("NewFields")>
        Public NewMethods As List(Of FieldMethodSchema)
        <XmlArrayItem("Method")>
        <XmlArray("UpdateFields")>
        Public UpdateMethods As List(Of FieldMethodSchema)
        <XmlArrayItem("Method")>
        <XmlArray("DeleteFields")>
        Public DeleteMethods As List(Of FieldMethodSchema)
        <XmlElement("ListProperties")>
        Public ListProperties As ListPropertiesSchema

#End Region

#Region "Constructor"

        ''' <summary>
        ''' With every list allocated, an empty result still writes empty NewFields, UpdateFields
        ''' and DeleteFields elements instead of dropping them. ListProperties is never Nothing
        ''' after construction.
        ''' </summary>
        Public Sub New()
            NewMethods = New List(Of FieldMethodSchema)
            UpdateMethods = New List(Of FieldMethodSchema)
            DeleteMethods = New List(Of FieldMethodSchema)
            ListProperties = New ListPropertiesSchema()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Wraps a ListResultSchema under a Results element. The constructor allocates it, so callers
    ''' can fill Results.NewMethods and the other lists directly.
    ''' </summary>
    <Serializable()>
    Public Class ListResultMethodDescriptor

#Region "Properties"

        <XmlElement("Results")>
        Public Results As ListResultSchema

#End Region

#Region "Constructor"

        Public Sub New()
            Results = New ListResultSchema()
        End Sub

#End Region

    End Class

#End Region

#Region "List Item Permission Schema"

    ''' <summary>
    ''' The lowercase field names are used verbatim as the attribute names memberid and mask, so
    ''' renaming either field changes the XML.
    ''' </summary>
    Public Class ListItemPermissionSchema

#Region "Properties"

        <XmlAttribute()>
        Public memberid As Integer
        ''' <summary>
        ''' Kept as text, so the mask value passes through unchanged and is never parsed here.
        ''' </summary>
        <XmlAttribute()>
        Public mask As String

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Constructor with Parameters
        ''' </summary>
        ''' <param name="_id"> Member ID</param>
        ''' <param name="_mask"> Member Mask</param>
        Friend Sub New(ByVal _id As Integer, ByVal _mask As String)
            memberid = _id
            mask = _mask
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' The brackets only escape VB keywords such as ReadOnly. The attribute names written are
    ''' ReadOnly, Description and Sealed, without brackets.
    ''' </summary>
    Public Class ContentTypePropertiesSchema
        <XmlAttribute()>
        Public ID As String
        <XmlAttribute()>
        Public BaseType As String
        <XmlAttribute()>
        Public Name As String
        <XmlAttribute()>
        Public Group As String
        <XmlAttribute()>
        Public Hidden As Boolean
        <XmlAttribute()>
        Public [ReadOnly] As Boolean
        <XmlAttribute()>
        Public [Description] As String
        <XmlAttribute()>
        Public [Sealed] As Boolean
        ''' <summary>
        ''' Hidden, ReadOnly, Sealed and Version are value types, so they are always written, as
        ''' false or 0 when unset.
        ''' </summary>
        <XmlAttribute()>
        Public Version As Integer
    End Class

#End Region

#Region "Content Type Method Schema"

    ''' <summary>
    ''' Refers to a field only by its ID string, written as a single ID attribute.
    ''' </summary>
    Public Class ContentTypeLinkFieldSchema

#Region "Properties"

        <XmlAttribute()>
        Public ID As String

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        Public Sub New(ByVal id As String)
            Me.ID = id
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' ID is an attribute, while ErrorCode and Field become child elements. When either is Nothing,
    ''' the serializer leaves that element out.
    ''' </summary>
    Public Class ContentTypeMethodSchema

#Region "Properties"

        <XmlAttribute()>
        Public ID As String
        <XmlElement()>
        Public ErrorCode As String
        <XmlElement()>
        Public Field As ContentTypeLinkFieldSchema

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Constructor with Parameters
        ''' </summary>
        ''' <param name="_id"> Content Type ID</param>
        ''' <param name="field"> Content Type Field</param>
        Friend Sub New(ByVal _id As String, ByVal field As ContentTypeLinkFieldSchema)
            ID = _id
            ' Me.Field is needed because the parameter field hides the member of the same name. VB
            ' names are case-insensitive.
            Me.Field = field
        End Sub

#End Region

    End Class

#End Region

#Region "List View Schema"


    ''' <summary>
    ''' Each instance becomes one FieldRef element with a Name attribute inside the ViewFields
    ''' wrapper of ViewDescriptor.
    ''' </summary>
    Public Class ViewLinkFieldSchema

#Region "Properties"

        <XmlAttribute()>
        Public Name As String

#End Region

#Region "Constructor"

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Constructor with Parameters
        ''' </summary>
        ''' <param name="name"> Field Name</param>
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Value is written as element text and Paged as an attribute, so the defaults produce RowLimit
    ''' Paged="true" with text 100.
    ''' </summary>
    <XmlType("RowLimit")>
    Public Class ViewRowLimitSchema

#Region "Properties"
        <XmlText()>
        Public Value As Integer = 100
        <XmlAttribute()>
        Public Paged As Boolean = True

#End Region

    End Class

    ''' <summary>
    ''' Serializes its list as a Fields wrapper with one Method element per FieldCreateMethodSchema.
    ''' A new instance yields an empty Fields element.
    ''' </summary>
    <Serializable()>
    Public Class MethodDescriptor

#Region "Properties"

        <XmlArray("Fields")>
        <XmlArrayItem("Method")>
        Public Methods As List(Of FieldCreateMethodSchema)

#End Region

#Region "Constructor"

        Public Sub New()
            Methods = New List(Of FieldCreateMethodSchema)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Writes a Permissions wrapper with one Permission element per entry, each carrying memberid
    ''' and mask attributes.
    ''' </summary>
    <Serializable()>
    Public Class ListItemPermissionDescriptor

#Region "Properties"

        <XmlArrayItem("Permission")>
        <XmlArray("Permissions")>
        Public Permissions As List(Of ListItemPermissionSchema)

#End Region

#Region "Constructor"

        Public Sub New()
            Permissions = New List(Of ListItemPermissionSchema)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Pairs a FieldRefs wrapper of Method elements with one ContentTypes element. Both are
    ''' allocated in the constructor, so neither is Nothing on a fresh instance.
    ''' </summary>
    <Serializable()>
    Public Class ContentTypeMethodDescriptor

#Region "Properties"

        <XmlArray("FieldRefs")>
        <XmlArrayItem("Method")>
        Public Methods As List(Of ContentTypeMethodSchema)
        ''' <summary>
        ''' Despite the plural element name, this holds a single ContentTypePropertiesSchema. Its
        ''' values become attributes on one ContentTypes element.
        ''' </summary>
        <XmlElement("ContentTypes")>
        Public ContentTypes As ContentTypePropertiesSchema

#End Region

#Region "Constructor"

        Public Sub New()
            Methods = New List(Of ContentTypeMethodSchema)
            ContentTypes = New ContentTypePropertiesSchema()
        End Sub

#End Region

    End Class

    <Serializable()>
    Public Class ViewDescriptor

#Region "Properties"

        <XmlArrayItem("FieldRef")>
        <XmlArray("ViewFields")>
        Public ViewFields As List(Of ViewLinkFieldSchema)
        <XmlElement()>
        Public RowLimit As ViewRowLimitSchema
        ''' <summary>
        ''' Written as element text. A new view therefore sends Query with text all unless a caller
        ''' replaces it.
        ''' </summary>
        <XmlElement()>
        Public Query As String = "all"
        <XmlElement()>
        Public Aggregations As String = String.Empty
        ''' <summary>
        ''' XmlIgnore keeps Type, MakeViewDefault and MobileView out of the XML in both directions.
        ''' Their values exist only on the object and must be passed to the server by other means.
        ''' </summary>
        <XmlIgnore()>
        Public Type As String = "HTML"
        <XmlIgnore()>
        Public MakeViewDefault As Boolean = False
        <XmlIgnore()>
        Public MobileView As Boolean = False
#End Region

#Region "Constructor"

        Public Sub New()
            ViewFields = New List(Of ViewLinkFieldSchema)
            ' RowLimit starts at 100 with paging on, so a view built without touching it still
            ' sends those limits.
            RowLimit = New ViewRowLimitSchema()
        End Sub

#End Region

    End Class

#End Region

#Region "X List Item schemas"

    ''' <summary>
    ''' Serializes as a Field element whose Name is an attribute and whose Value is the element
    ''' text, for example Name="Title" with text Report.
    ''' </summary>
    Public Class XFieldListItem

#Region "properties"
        <XmlAttribute()>
        Public Name As String
        <XmlText()>
        Public Value As String
#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal value As String)
            Me.Name = name
            Me.Value = value
        End Sub

#End Region

    End Class

    Public Class XMethodListItem

#Region "properties"
        <XmlAttribute()>
        Public ID As Integer
        ''' <summary>
        ''' Defaults to Update. ID is an Integer and is always written, so an unset ID goes out as
        ''' 0.
        ''' </summary>
        <XmlAttribute()>
        Public Cmd As String = "Update"
        ''' <summary>
        ''' XmlElement on a list writes one Field element per entry directly under Method, with no
        ''' wrapper. An empty list writes no Field elements at all.
        ''' </summary>
        <XmlElement()>
        Public Field As List(Of XFieldListItem)
#End Region

#Region "Constructor"

        Public Sub New()
            Me.Field = New List(Of XFieldListItem)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Carries exactly one Method. When serialized as the root, the XmlType name makes the element
    ''' Batch.
    ''' </summary>
    <XmlType("Batch")>
    Public Class XBatchListItem

#Region "properties"

        <XmlAttribute()>
        Public OnError As String = "Continue"
        <XmlAttribute()>
        Public ListVersion As Integer
        <XmlAttribute()>
        Public Version As String
        ''' <summary>
        ''' PreCalc and DateInUtc are strings, so TRUE is written in upper case exactly as given,
        ''' unlike Boolean fields, which the serializer writes as lower-case true or false.
        ''' </summary>
        <XmlAttribute()>
        Public PreCalc As String = "TRUE"
        <XmlAttribute()>
        Public Guid As Guid
        <XmlAttribute()>
        Public RootFolder As String
        <XmlAttribute()>
        Public DateInUtc As String = "TRUE"
        <XmlElement("Method")>
        Public Method As XMethodListItem

#End Region

    End Class

    ''' <summary>
    ''' Same attributes and XML type name as XBatchListItem, but Method is a list. Three entries
    ''' produce three Method elements directly under Batch, with no wrapper.
    ''' </summary>
    <XmlType("Batch")>
    Public Class XBatchListItemEx

#Region "properties"

        <XmlAttribute()>
        Public OnError As String = "Continue"
        <XmlAttribute()>
        Public ListVersion As Integer
        <XmlAttribute()>
        Public Version As String
        <XmlAttribute()>
        Public PreCalc As String = "TRUE"
        <XmlAttribute()>
        Public Guid As Guid
        <XmlAttribute()>
        Public RootFolder As String
        <XmlAttribute()>
        Public DateInUtc As String = "TRUE"
        <XmlElement()>
        Public Method As List(Of XMethodListItem)

#End Region

#Region "Costructor"

        Public Sub New()
            Me.Method = New List(Of XMethodListItem)
        End Sub

#End Region

    End Class

#End Region

#Region "X Permission schemas"

    ''' <summary>
    ''' Describes one permission entry. MemberIsUser and MemberGlobal are always written as true or
    ''' false, while Id, Mask and UserLogin are omitted when Nothing.
    ''' </summary>
    Public Class XPermission

#Region "Properties"

        <XmlAttribute()>
        Public Id As String
        <XmlAttribute()>
        Public Mask As String
        <XmlAttribute()>
        Public UserLogin As String
        <XmlAttribute()>
        Public MemberIsUser As Boolean
        <XmlAttribute()>
        Public MemberGlobal As Boolean

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

#End Region

#Region "Friend Constructor"

        Friend Sub New(_i As String, _m As String, _u As String, _mu As Boolean, _mg As Boolean)
            Me.Id = _i
            Me.Mask = _m
            Me.UserLogin = _u
            Me.MemberIsUser = _mu
            Me.MemberGlobal = _mg
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Wraps the entries as a Permissions element containing one Permission element each. The list
    ''' is allocated in the constructor, so callers can add to it at once.
    ''' </summary>
    Public Class XPermissions

#Region "Properties"

        <XmlArrayItem("Permission")> _
        <XmlArray("Permissions")> _
        Public Permissions As List(Of XPermission)

#End Region

#Region "Constructor"

        Public Sub New()
            Permissions = New List(Of XPermission)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Unlike most classes here, every field is a child element rather than an attribute.
    ''' BasePermissions is written as the enum's member name text.
    ''' </summary>
    Public Class XRoleDef

#Region "Properties"

        <XmlElement()> _
        Public Name As String

        <XmlElement()> _
        Public Description As String

        <XmlElement()> _
        Public BasePermissions As SPBasePermission

#End Region

    End Class

#End Region

#Region "Web Create and Update"

    ''' <summary>
    ''' All fields are child elements. Language is an unsigned integer, so negative values cannot be
    ''' stored, and unset Booleans go out as false.
    ''' </summary>
    Public Class XWebCreate

#Region "Properties"

        <XmlElement()> _
        Public Title As String

        <XmlElement()> _
        Public Description As String

        <XmlElement()> _
        Public Language As UInteger

        <XmlElement()> _
        Public Template As String

        <XmlElement()> _
        Public UseUniquePermissions As Boolean

        <XmlElement()> _
        Public ConvertIfAlreadyExists As Boolean

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Inherits every XWebCreate element and adds the locale, sort, time and calendar settings plus
    ''' an update type.
    ''' </summary>
    <XmlInclude(GetType(XWebCreate))> _
    Public Class XWebUpdate : Inherits XWebCreate

#Region "Properties"

        <XmlElement()> _
        Public LocaleID As UInteger
        <XmlElement()> _
        Public SortOrder As UInteger
        ''' <summary>
        ''' TimeZone is UInt16 (0 to 65535) and CalendarType is Int16 (−32768 to 32767). Assigning a
        ''' wider value outside those ranges throws an overflow error.
        ''' </summary>
        <XmlElement()> _
        Public TimeZone As UInt16
        <XmlElement()> _
        Public CalendarType As Int16
        <XmlElement()> _
        Public TimeFormat As Boolean
        <XmlElement()> _
        Public UpdateType As ROMDefinitionManagement.WebUpdateType

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

#End Region

    End Class

#End Region

#Region "X User schemas"

    ''' <summary>
    ''' Every field is an attribute. Id, IsSiteAdmin and IsDomainGroup are always written, while
    ''' null strings such as Sid or Email are omitted.
    ''' </summary>
    Public Class XUser

#Region "Properties"

        <XmlAttribute()>
        Public Id As Integer
        <XmlAttribute()>
        Public Sid As String
        <XmlAttribute()>
        Public Name As String
        <XmlAttribute()>
        Public LoginName As String
        <XmlAttribute()>
        Public Email As String
        <XmlAttribute()>
        Public Notes As String
        <XmlAttribute()>
        Public IsSiteAdmin As Boolean
        <XmlAttribute()>
        Public IsDomainGroup As Boolean

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Initializes constructor
        ''' </summary>
        Friend Sub New(_id As Integer, _sid As String, _name As String, _lgn As String,
                       _em As String, _nt As String, _ias As Boolean, _idg As Boolean)
            Me.Id = _id
            Me.Sid = _sid
            Me.Name = _name
            Me.LoginName = _lgn
            Me.Email = _em
            Me.Notes = _nt
            Me.IsSiteAdmin = _ias
            Me.IsDomainGroup = _idg
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' A trimmed form of XUser that carries only the four text values. There is no Id, Sid or admin
    ''' flag to send.
    ''' </summary>
    Public Class XUserAdd


#Region "Properties"

        <XmlAttribute()>
        Public Name As String
        <XmlAttribute()>
        Public LoginName As String
        <XmlAttribute()>
        Public Email As String
        <XmlAttribute()>
        Public Notes As String

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Initializes constructor
        ''' </summary>
        Friend Sub New(_name As String, _lgn As String, _em As String, _nt As String)
            Me.Name = _name
            Me.LoginName = _lgn
            Me.Email = _em
            Me.Notes = _nt
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Describes an existing group. OwnerIsUser tells whether OwnerId refers to a user or to a
    ''' group entry.
    ''' </summary>
    Public Class XGroup

#Region "Properties"

        <XmlAttribute()>
        Public Id As Integer
        <XmlAttribute()>
        Public Name As String
        <XmlAttribute()>
        Public Description As String
        <XmlAttribute()>
        Public OwnerId As Integer
        <XmlAttribute()>
        Public OwnerIsUser As Boolean

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Constructor
        ''' </summary>
        Friend Sub New(_id As Integer, _name As String, _desc As String, _oid As Integer, _oiu As Boolean)
            Me.Id = _id
            Me.Name = _name
            Me.Description = _desc
            Me.OwnerId = _oid
            Me.OwnerIsUser = _oiu
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Request shape for adding a group. DefaultUserLoginName is the only field the Friend
    ''' constructor does not take.
    ''' </summary>
    Public Class XGroupAdd


#Region "Properties"

        <XmlAttribute()>
        Public Name As String
        <XmlAttribute()>
        Public Description As String
        <XmlAttribute()>
        Public OwnerId As Integer
        <XmlAttribute()>
        Public OwnerIsUser As Boolean
        <XmlAttribute()>
        Public DefaultUserLoginName As String

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Initializes the constructor
        ''' </summary>
        Friend Sub New(_name As String, _desc As String, _oid As Integer, _oiu As Boolean)
            ' DefaultUserLoginName stays Nothing here, so its attribute is omitted unless a caller
            ' sets it afterwards.
            Me.Name = _name
            Me.Description = _desc
            Me.OwnerId = _oid
            Me.OwnerIsUser = _oiu
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Type is a String attribute even though the Friend constructor receives it as an integer.
    ''' </summary>
    Public Class XRole

#Region "Properties"

        <XmlAttribute()>
        Public Id As Integer
        <XmlAttribute()>
        Public Name As String
        <XmlAttribute()>
        Public Description As String
        <XmlAttribute()>
        Public Type As String

#End Region

#Region "Constructor"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Constructor 
        ''' </summary>
        Friend Sub New(_id As Integer, _name As String, _desc As String, _oid As Integer)
            Me.Id = _id
            Me.Name = _name
            Me.Description = _desc
            ' The integer argument is implicitly converted to its decimal text, so passing 3
            ' stores "3".
            Me.Type = _oid
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Reads or writes users under a GetUserInfo wrapper, one User element each.
    ''' </summary>
    <Serializable()>
    Public Class UserInfoDescriptor

#Region "Properties"

        <XmlArrayItem("User")>
        <XmlArray("GetUserInfo")>
        Public UserInfo As List(Of XUser)

#End Region

#Region "Constructor"

        Public Sub New()
            UserInfo = New List(Of XUser)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Same item type as UserInfoDescriptor. Only the wrapper name differs (Users), so the two XML
    ''' forms cannot be read with each other's class.
    ''' </summary>
    <Serializable()>
    Public Class UserCollectionDescriptor

#Region "Properties"

        <XmlArrayItem("User")>
        <XmlArray("Users")>
        Public UserInfo As List(Of XUser)

#End Region

#Region "Constructor"

        Public Sub New()
            UserInfo = New List(Of XUser)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Shares the Users wrapper name with UserCollectionDescriptor but holds XUserAdd items, so
    ''' only Name, LoginName, Email and Notes attributes appear.
    ''' </summary>
    <Serializable()>
    Public Class AddUserDescriptor

#Region "Properties"

        <XmlArrayItem("User")>
        <XmlArray("Users")>
        Public UserInfo As List(Of XUserAdd)

#End Region

#Region "Constructor"

        Public Sub New()
            UserInfo = New List(Of XUserAdd)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Wraps roles under GetRoleInfo with one Role element each. The list is allocated in the
    ''' constructor.
    ''' </summary>
    <Serializable()> _
    Public Class RoleInfoDescriptor

#Region "Properties"

        <XmlArrayItem("Role")> _
        <XmlArray("GetRoleInfo")> _
        Public RoleInfo As List(Of XRole)

#End Region

#Region "Constructor"

        Public Sub New()
            RoleInfo = New List(Of XRole)
        End Sub

#End Region

    End Class
#End Region

#Region "X Group"

    ''' <summary>
    ''' Wraps groups under GetGroupInfo with one Group element each. The list is never Nothing after
    ''' construction.
    ''' </summary>
    <Serializable()>
    Public Class GroupInfoDescriptor
#Region "Properties"

        <XmlArray("GetGroupInfo")>
        <XmlArrayItem("Group")>
        Public GroupInfo As List(Of XGroup)

#End Region

#Region "Constructor"

        Public Sub New()
            GroupInfo = New List(Of XGroup)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds the same XGroup items as GroupInfoDescriptor but under a Groups wrapper. The wrapper
    ''' name is the only difference between the two classes.
    ''' </summary>
    <Serializable()>
    Public Class GroupCollectionDescriptor

#Region "Properties"

        <XmlArray("Groups")>
        <XmlArrayItem("Group")>
        Public GroupInfo As List(Of XGroup)

#End Region

#Region "Constructor"

        Public Sub New()
            GroupInfo = New List(Of XGroup)
        End Sub

#End Region

    End Class

#End Region

End Namespace
