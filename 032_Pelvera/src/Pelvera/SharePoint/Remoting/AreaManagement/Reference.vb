' Two property-bag records, AreaData and AreaListingData, are converted to and from XML by
' XmlSerializer when talking to the portal service. A family of AsyncCompletedEventArgs subclasses
' hands each asynchronous call's outcome to its completion handler. Each args object is built
' inside the assembly from the raw results array plus the error, cancellation flag and user state,
' and its Result property is the only way to read the payload. Result always runs the base class's
' error check first and only then reads element 0 of the array. Single-Guid results turn Nothing
' into Guid.Empty, while array and record results are cast as they are and can come back as
' Nothing. Neither record validates or copies its values; each property simply reads and writes
' one private field.
Namespace Pelvera.SharePoint.Remoting.AreaManagement
    
    ''' <summary>
    ''' Area record exchanged with the portal service. XmlSerializer reads and writes each public
    ''' read/write property as an element named exactly like the property, in this namespace.
    ''' Renaming a property or changing the namespace therefore changes the wire format, and the
    ''' service no longer matches those elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/")>  _
    Public Class AreaData
        
        ''' <summary>
        ''' Fields use Global.System because this class declares a property named System. Inside the
        ''' class, an unqualified System.Guid would resolve against that Boolean property and fail
        ''' to compile. Any new field or member typed from the System namespace needs the same
        ''' Global prefix.
        ''' </summary>
        Private areaIDField As Global.System.Guid
        
        ''' <summary>
        ''' The class is also marked Serializable, so binary serialization works from these private
        ''' field names. Renaming a field changes that form even though the XML only sees the public
        ''' property names.
        ''' </summary>
        Private parentIDField As Global.System.Guid
        
        ''' <summary>
        ''' No string member is checked or trimmed; whatever the setter receives is stored and sent.
        ''' An empty string still produces an element with no text, unlike Nothing, so the two reach
        ''' the service differently.
        ''' </summary>
        Private areaNameField As String
        
        ''' <summary>
        ''' The URL strings are plain text with no URL parsing. Characters such as an ampersand are
        ''' escaped by the XML writer on the way out and restored on the way in, so callers store
        ''' the unescaped form.
        ''' </summary>
        Private smallIconUrlField As String
        
        ''' <summary>
        ''' Value-type members (Guid, Integer, Boolean, Date, Byte) are always written and can never
        ''' be absent. If the service omits an element, the member keeps its default: Guid.Empty, 0,
        ''' False or Date.MinValue. Callers cannot tell "not sent" from a real default.
        ''' </summary>
        Private listingCountField As Integer
        
        ''' <summary>
        ''' UrlOverride, UrlNavigation and WebUrl are three independent strings. Setting one never
        ''' changes the others, and nothing in this class picks between them.
        ''' </summary>
        Private urlOverrideField As String
        
        Private urlNavigationField As String
        
        Private webUrlField As String
        
        ''' <summary>
        ''' The XML form of this member comes from the AreaNavigation type, not from this class, so
        ''' a change to that type changes what this record sends.
        ''' </summary>
        Private navigationField As AreaNavigation
        
        ''' <summary>
        ''' When read from XML, xsd:boolean accepts true, false, 1 and 0. On output this member is
        ''' always written as true or false.
        ''' </summary>
        Private systemField As Boolean
        
        ''' <summary>
        ''' Dates go out as xsd:dateTime. An unset date travels as Date.MinValue rather than being
        ''' left out, so the receiver sees a real, very early date.
        ''' </summary>
        Private appearanceDateField As Date
        
        ''' <summary>
        ''' No check keeps ExpirationDate after AppearanceDate, or LastModified after CreationDate;
        ''' any pair of dates is stored and sent as given.
        ''' </summary>
        Private expirationDateField As Date
        
        ''' <summary>
        ''' CreationDate is not set by constructing a record; it holds only what a caller assigns or
        ''' what the service sent.
        ''' </summary>
        Private creationDateField As Date
        
        Private lastModifiedField As Date
        
        Private largeIconUrlField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' IsPublicNav is independent of Navigation; changing one leaves the other as it was.
        ''' </summary>
        Private isPublicNavField As Boolean
        
        ''' <summary>
        ''' HonorOrder and Order are separate values. Order is sent whether or not HonorOrder is
        ''' True, and nothing here sorts or renumbers areas.
        ''' </summary>
        Private honorOrderField As Boolean
        
        Private orderField As Integer
        
        ''' <summary>
        ''' Depth is stored exactly as set and is not worked out from ParentID or any other member.
        ''' Keeping it consistent with the parent chain is up to the code that fills the record.
        ''' </summary>
        Private depthField As Integer
        
        ''' <summary>
        ''' Byte maps to xsd:unsignedByte, so only 0 to 255 fit. A larger value from the service
        ''' fails deserialization instead of wrapping.
        ''' </summary>
        Private inheritUrlField As Byte
        
        ''' <summary>
        ''' Setting OwnerGuid does not fill Owner, OwnerEmail or OwnerPicture. An omitted OwnerGuid
        ''' element reads back as Guid.Empty.
        ''' </summary>
        Private ownerGuidField As Global.System.Guid
        
        ''' <summary>
        ''' Owner and OwnerEmail are free text with no format check; a string that is not a valid
        ''' address is stored and sent as is.
        ''' </summary>
        Private ownerField As String
        
        Private ownerEmailField As String
        
        Private ownerPictureField As String
        
        ''' <summary>
        ''' String references may be Nothing. A Nothing string or array is left out of the XML, and
        ''' a missing element comes back as Nothing, not "" or an empty array.
        ''' </summary>
        Private synonymsField() As String
        
        ''' <summary>
        ''' The numbered Bool, NVarChar, Int, Datetime and NText members carry no meaning inside
        ''' this class. Only their element names tie them to the service, so they must keep these
        ''' exact names and types.
        ''' </summary>
        Private bool1Field As Boolean
        
        Private bool2Field As Boolean
        
        Private bool3Field As Boolean
        
        ''' <summary>
        ''' NVarChar1 to NVarChar4 have no length check here; a string of any length is stored and
        ''' sent unchanged.
        ''' </summary>
        Private nVarChar1Field As String
        
        Private nVarChar2Field As String
        
        Private nVarChar3Field As String
        
        Private nVarChar4Field As String
        
        ''' <summary>
        ''' Integer members map to xsd:int. Text from the service outside the Int32 range fails
        ''' deserialization rather than being clipped.
        ''' </summary>
        Private int1Field As Integer
        
        Private int2Field As Integer
        
        Private int3Field As Integer
        
        Private datetime1Field As Date
        
        Private nText1Field As String
        
        ''' <summary>
        ''' XmlSerializer builds instances through a public parameterless constructor, which this
        ''' class has only implicitly. Adding a constructor with parameters also needs an explicit
        ''' parameterless one, or serialization of this type fails.
        ''' </summary>
        Public Property AreaID() As Global.System.Guid
            Get
                Return Me.areaIDField
            End Get
            Set
                Me.areaIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A ParentID of Guid.Empty may come from an omitted element as well as from a value the
        ''' service sent, so it cannot be used on its own to tell whether a parent was given.
        ''' </summary>
        Public Property ParentID() As Global.System.Guid
            Get
                Return Me.parentIDField
            End Get
            Set
                Me.parentIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' AreaName has no uniqueness or emptiness check; two records with the same name, or with
        ''' Nothing, are both accepted and sent.
        ''' </summary>
        Public Property AreaName() As String
            Get
                Return Me.areaNameField
            End Get
            Set
                Me.areaNameField = value
            End Set
        End Property
        
        Public Property SmallIconUrl() As String
            Get
                Return Me.smallIconUrlField
            End Get
            Set
                Me.smallIconUrlField = value
            End Set
        End Property
        
        ''' <summary>
        ''' ListingCount is a stored number, not a count taken from any listing collection here. It
        ''' changes only when set, so it can disagree with the listings a caller actually holds.
        ''' </summary>
        Public Property ListingCount() As Integer
            Get
                Return Me.listingCountField
            End Get
            Set
                Me.listingCountField = value
            End Set
        End Property
        
        Public Property UrlOverride() As String
            Get
                Return Me.urlOverrideField
            End Get
            Set
                Me.urlOverrideField = value
            End Set
        End Property
        
        Public Property UrlNavigation() As String
            Get
                Return Me.urlNavigationField
            End Get
            Set
                Me.urlNavigationField = value
            End Set
        End Property
        
        Public Property WebUrl() As String
            Get
                Return Me.webUrlField
            End Get
            Set
                Me.webUrlField = value
            End Set
        End Property
        
        Public Property Navigation() As AreaNavigation
            Get
                Return Me.navigationField
            End Get
            Set
                Me.navigationField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This property's name shadows the System namespace for all code inside the class. See the
        ''' field declarations above.
        ''' </summary>
        Public Property System() As Boolean
            Get
                Return Me.systemField
            End Get
            Set
                Me.systemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Set AppearanceDate and ExpirationDate together. Leaving one unset sends Date.MinValue
        ''' for it.
        ''' </summary>
        Public Property AppearanceDate() As Date
            Get
                Return Me.appearanceDateField
            End Get
            Set
                Me.appearanceDateField = value
            End Set
        End Property
        
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No setter in this class updates LastModified. Changing other members leaves it as it
        ''' was, so it reflects only what was last assigned or read.
        ''' </summary>
        Public Property LastModified() As Date
            Get
                Return Me.lastModifiedField
            End Get
            Set
                Me.lastModifiedField = value
            End Set
        End Property
        
        Public Property LargeIconUrl() As String
            Get
                Return Me.largeIconUrlField
            End Get
            Set
                Me.largeIconUrlField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Description has no length or markup check. Markup characters such as &lt; are escaped
        ''' when written and come back as the same text when read.
        ''' </summary>
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        Public Property IsPublicNav() As Boolean
            Get
                Return Me.isPublicNavField
            End Get
            Set
                Me.isPublicNavField = value
            End Set
        End Property
        
        Public Property HonorOrder() As Boolean
            Get
                Return Me.honorOrderField
            End Get
            Set
                Me.honorOrderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Order accepts negative numbers and duplicates; no check here makes values unique across
        ''' sibling areas.
        ''' </summary>
        Public Property Order() As Integer
            Get
                Return Me.orderField
            End Get
            Set
                Me.orderField = value
            End Set
        End Property
        
        Public Property Depth() As Integer
            Get
                Return Me.depthField
            End Get
            Set
                Me.depthField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Must stay within 0 to 255. See the field note.
        ''' </summary>
        Public Property InheritUrl() As Byte
            Get
                Return Me.inheritUrlField
            End Get
            Set
                Me.inheritUrlField = value
            End Set
        End Property
        
        Public Property OwnerGuid() As Global.System.Guid
            Get
                Return Me.ownerGuidField
            End Get
            Set
                Me.ownerGuidField = value
            End Set
        End Property
        
        Public Property Owner() As String
            Get
                Return Me.ownerField
            End Get
            Set
                Me.ownerField = value
            End Set
        End Property
        
        Public Property OwnerEmail() As String
            Get
                Return Me.ownerEmailField
            End Get
            Set
                Me.ownerEmailField = value
            End Set
        End Property
        
        Public Property OwnerPicture() As String
            Get
                Return Me.ownerPictureField
            End Get
            Set
                Me.ownerPictureField = value
            End Set
        End Property
        
        ''' <summary>
        ''' May be Nothing when the service sends no synonyms. Check before iterating. An empty
        ''' array and Nothing are written differently.
        ''' </summary>
        Public Property Synonyms() As String()
            Get
                Return Me.synonymsField
            End Get
            Set
                ' The setter keeps the caller's array, not a copy, so later changes to its
                ' elements appear in this record and in the next serialization. Assign a new array
                ' to avoid that.
                Me.synonymsField = value
            End Set
        End Property
        
        Public Property Bool1() As Boolean
            Get
                Return Me.bool1Field
            End Get
            Set
                Me.bool1Field = value
            End Set
        End Property
        
        Public Property Bool2() As Boolean
            Get
                Return Me.bool2Field
            End Get
            Set
                Me.bool2Field = value
            End Set
        End Property
        
        Public Property Bool3() As Boolean
            Get
                Return Me.bool3Field
            End Get
            Set
                Me.bool3Field = value
            End Set
        End Property
        
        Public Property NVarChar1() As String
            Get
                Return Me.nVarChar1Field
            End Get
            Set
                Me.nVarChar1Field = value
            End Set
        End Property
        
        Public Property NVarChar2() As String
            Get
                Return Me.nVarChar2Field
            End Get
            Set
                Me.nVarChar2Field = value
            End Set
        End Property
        
        Public Property NVarChar3() As String
            Get
                Return Me.nVarChar3Field
            End Get
            Set
                Me.nVarChar3Field = value
            End Set
        End Property
        
        Public Property NVarChar4() As String
            Get
                Return Me.nVarChar4Field
            End Get
            Set
                Me.nVarChar4Field = value
            End Set
        End Property
        
        Public Property Int1() As Integer
            Get
                Return Me.int1Field
            End Get
            Set
                Me.int1Field = value
            End Set
        End Property
        
        Public Property Int2() As Integer
            Get
                Return Me.int2Field
            End Get
            Set
                Me.int2Field = value
            End Set
        End Property
        
        Public Property Int3() As Integer
            Get
                Return Me.int3Field
            End Get
            Set
                Me.int3Field = value
            End Set
        End Property
        
        Public Property Datetime1() As Date
            Get
                Return Me.datetime1Field
            End Get
            Set
                Me.datetime1Field = value
            End Set
        End Property
        
        Public Property NText1() As String
            Get
                Return Me.nText1Field
            End Get
            Set
                Me.nText1Field = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Listing record exchanged with the portal service, in the same XML namespace and with the
    ''' same property-name-to-element mapping as AreaData. This class has no member named System, so
    ''' plain System.Guid resolves here. Adding such a member would require Global.System
    ''' throughout.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://microsoft.com/webservices/SharePointPortalServer/WebQueryService/")>  _
    Public Class AreaListingData
        
        ''' <summary>
        ''' ListingID and AreaID are both Guids with no link enforced. AreaID holds whatever the
        ''' caller or service put there, and nothing checks it against an AreaData record.
        ''' </summary>
        Private listingIDField As System.Guid
        
        Private areaIDField As System.Guid
        
        Private titleField As String
        
        Private smallIconUrlField As String
        
        Private urlField As String
        
        ''' <summary>
        ''' Status and Type get their XML form from the ListingStatus and ListingType types, not
        ''' from this class.
        ''' </summary>
        Private statusField As ListingStatus
        
        Private descriptionField As String
        
        Private typeField As ListingType
        
        ''' <summary>
        ''' Raw bytes. Nothing leaves the element out entirely.
        ''' </summary>
        Private personSIDField() As Byte
        
        Private personGuidField As System.Guid
        
        ''' <summary>
        ''' PersonEmail and PersonPreferredName are stored apart from PersonGuid and PersonSID;
        ''' filling one does not fill or check the others.
        ''' </summary>
        Private personEmailField As String
        
        Private personPreferredNameField As String
        
        Private appearanceDateField As Date
        
        Private expirationDateField As Date
        
        Private creationDateField As Date
        
        Private lastModifiedField As Date
        
        Private largeIconUrlField As String
        
        ''' <summary>
        ''' Order and GroupID are plain integers with no range or uniqueness rule here. As with
        ''' other Integer members, out-of-range text from the service fails deserialization.
        ''' </summary>
        Private orderField As Integer
        
        Private groupIDField As Integer
        
        Private bool1Field As Boolean
        
        Private bool2Field As Boolean
        
        Private bool3Field As Boolean
        
        Private nVarChar1Field As String
        
        Private nVarChar2Field As String
        
        Private nVarChar3Field As String
        
        Private nVarChar4Field As String
        
        Private int1Field As Integer
        
        Private int2Field As Integer
        
        Private int3Field As Integer
        
        Private datetime1Field As Date
        
        Private nText1Field As String
        
        Private bestBetField As Boolean
        
        ''' <summary>
        ''' LastModifiedBy is a free string and is not set when LastModified changes; each moves
        ''' only when it is assigned.
        ''' </summary>
        Private lastModifiedByField As String
        
        ''' <summary>
        ''' Where the two classes overlap, such as AppearanceDate and NText1, the property names
        ''' here match AreaData. The classes share no base type, so code that copies between them
        ''' must map each member by hand.
        ''' </summary>
        Public Property ListingID() As System.Guid
            Get
                Return Me.listingIDField
            End Get
            Set
                Me.listingIDField = value
            End Set
        End Property
        
        Public Property AreaID() As System.Guid
            Get
                Return Me.areaIDField
            End Get
            Set
                Me.areaIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Title may be Nothing or empty; neither case is rejected here.
        ''' </summary>
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        Public Property SmallIconUrl() As String
            Get
                Return Me.smallIconUrlField
            End Get
            Set
                Me.smallIconUrlField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The lowercase name is the XML element name. XML names are case-sensitive, so renaming
        ''' this to Url would stop it from matching the service's element.
        ''' </summary>
        Public Property url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Status and Type are set independently, and this class refuses no combination of the two.
        ''' </summary>
        Public Property Status() As ListingStatus
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        Public Property Type() As ListingType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Sent as base64 text rather than one element per byte. For example, the three bytes 1, 2,
        ''' 3 become "AQID".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property PersonSID() As Byte()
            Get
                Return Me.personSIDField
            End Get
            Set
                ' The setter keeps the caller's byte array, so changing its bytes later changes
                ' the base64 text sent next. An empty array still writes the element, unlike
                ' Nothing.
                Me.personSIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Guid.Empty here may mean the service sent no person, not a real identifier.
        ''' </summary>
        Public Property PersonGuid() As System.Guid
            Get
                Return Me.personGuidField
            End Get
            Set
                Me.personGuidField = value
            End Set
        End Property
        
        Public Property PersonEmail() As String
            Get
                Return Me.personEmailField
            End Get
            Set
                Me.personEmailField = value
            End Set
        End Property
        
        Public Property PersonPreferredName() As String
            Get
                Return Me.personPreferredNameField
            End Get
            Set
                Me.personPreferredNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' As in AreaData, no order is kept between AppearanceDate and ExpirationDate; an
        ''' expiration before the appearance date is stored and sent.
        ''' </summary>
        Public Property AppearanceDate() As Date
            Get
                Return Me.appearanceDateField
            End Get
            Set
                Me.appearanceDateField = value
            End Set
        End Property
        
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        Public Property LastModified() As Date
            Get
                Return Me.lastModifiedField
            End Get
            Set
                Me.lastModifiedField = value
            End Set
        End Property
        
        Public Property LargeIconUrl() As String
            Get
                Return Me.largeIconUrlField
            End Get
            Set
                Me.largeIconUrlField = value
            End Set
        End Property
        
        Public Property Order() As Integer
            Get
                Return Me.orderField
            End Get
            Set
                Me.orderField = value
            End Set
        End Property
        
        Public Property GroupID() As Integer
            Get
                Return Me.groupIDField
            End Get
            Set
                Me.groupIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The numbered Bool, NVarChar, Int, Datetime and NText members mirror those in AreaData by
        ''' name and type but share no storage with them.
        ''' </summary>
        Public Property Bool1() As Boolean
            Get
                Return Me.bool1Field
            End Get
            Set
                Me.bool1Field = value
            End Set
        End Property
        
        Public Property Bool2() As Boolean
            Get
                Return Me.bool2Field
            End Get
            Set
                Me.bool2Field = value
            End Set
        End Property
        
        Public Property Bool3() As Boolean
            Get
                Return Me.bool3Field
            End Get
            Set
                Me.bool3Field = value
            End Set
        End Property
        
        Public Property NVarChar1() As String
            Get
                Return Me.nVarChar1Field
            End Get
            Set
                Me.nVarChar1Field = value
            End Set
        End Property
        
        Public Property NVarChar2() As String
            Get
                Return Me.nVarChar2Field
            End Get
            Set
                Me.nVarChar2Field = value
            End Set
        End Property
        
        Public Property NVarChar3() As String
            Get
                Return Me.nVarChar3Field
            End Get
            Set
                Me.nVarChar3Field = value
            End Set
        End Property
        
        Public Property NVarChar4() As String
            Get
                Return Me.nVarChar4Field
            End Get
            Set
                Me.nVarChar4Field = value
            End Set
        End Property
        
        Public Property Int1() As Integer
            Get
                Return Me.int1Field
            End Get
            Set
                Me.int1Field = value
            End Set
        End Property
        
        Public Property Int2() As Integer
            Get
                Return Me.int2Field
            End Get
            Set
                Me.int2Field = value
            End Set
        End Property
        
        Public Property Int3() As Integer
            Get
                Return Me.int3Field
            End Get
            Set
                Me.int3Field = value
            End Set
        End Property
        
        Public Property Datetime1() As Date
            Get
                Return Me.datetime1Field
            End Get
            Set
                Me.datetime1Field = value
            End Set
        End Property
        
        Public Property NText1() As String
            Get
                Return Me.nText1Field
            End Get
            Set
                Me.nText1Field = value
            End Set
        End Property
        
        ''' <summary>
        ''' Always written, with False when unset, so every update sends an explicit value.
        ''' </summary>
        Public Property BestBet() As Boolean
            Get
                Return Me.bestBetField
            End Get
            Set
                Me.bestBetField = value
            End Set
        End Property
        
        Public Property LastModifiedBy() As String
            Get
                Return Me.lastModifiedByField
            End Get
            Set
                Me.lastModifiedByField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result holder for the asynchronous home-area lookup. The service's return value is the first
    ''' entry of the results array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetHomeAreaIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The array comes straight from the constructor and is read only at index 0; Result
        ''' ignores any further elements.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only code in this assembly can build these objects. The array reference is stored as
        ''' passed, with no copy.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor keeps exception, cancelled and userState. These become the
            ' Error, Cancelled and UserState properties, which a handler can read without touching
            ' Result.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Guid
            Get
                ' Must run before results is read. If the call failed, this throws
                ' TargetInvocationException with the failure as its inner exception. If the call
                ' was cancelled, it throws InvalidOperationException. In either case results may
                ' not hold a usable value.
                Me.RaiseExceptionIfNecessary
                ' This line is reached only when no error and no cancellation were recorded, so in
                ' that case the array must hold at least one element. A Nothing or empty array
                ' would throw NullReferenceException or IndexOutOfRangeException here instead of
                ' reporting the service's outcome.
                Dim e_id_value As Object = Me.results(0)
                ' A Nothing result becomes Guid.Empty. Callers cannot tell it apart from a service
                ' that returned the empty Guid.
                If (e_id_value Is Nothing) Then
                    Return CType(Nothing,System.Guid)
                Else
                    ' For a boxed Guid g in results(0), this unboxes and returns g unchanged. An
                    ' element of any other type, such as a String holding Guid text, throws
                    ' InvalidCastException rather than being parsed.
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members, so set breakpoints in the
    ''' completion handler rather than inside Result. Only the type name and the lookup reported
    ''' differ from the home-area wrapper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetNewsAreaIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Like every wrapper here, the constructor keeps the caller's array reference, so an array
        ''' changed after construction is what Result later reads.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' If both an error and cancellation were recorded, RaiseExceptionIfNecessary tests the
        ''' error first. A handler then sees TargetInvocationException, not
        ''' InvalidOperationException.
        ''' </summary>
        Public ReadOnly Property Result() As System.Guid
            Get
                ' The same check-then-read order as the other wrappers: errors and cancellation
                ' surface here before results(0) is touched.
                Me.RaiseExceptionIfNecessary
                Dim e_id_value As Object = Me.results(0)
                ' A Nothing result becomes Guid.Empty.
                If (e_id_value Is Nothing) Then
                    ' Example: results = {Nothing} gives Guid.Empty here, and results = {g} gives
                    ' g in the next branch. Result alone cannot show which case happened.
                    Return CType(Nothing,System.Guid)
                Else
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The Result rules of the home-area wrapper apply here too. Reading Result in a handler
    ''' without first checking Error or Cancelled lets the exception escape the handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTopicsAreaIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The results parameter is not checked here; a bad array only shows up when Result is
        ''' read, not at construction.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Guid
            Get
                ' Throws on failure or cancellation before results is read.
                Me.RaiseExceptionIfNecessary
                ' RaiseExceptionIfNecessary tests exactly e.Error and e.Cancelled. Handlers that
                ' confirm e.Error Is Nothing and Not e.Cancelled before reading Result therefore
                ' avoid both exceptions.
                Dim e_id_value As Object = Me.results(0)
                If (e_id_value Is Nothing) Then
                    Return CType(Nothing,System.Guid)
                Else
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The check-then-read order and the Nothing-to-Guid.Empty rule are the same as in the other
    ''' single-Guid wrappers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDocumentsAreaIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Result is recomputed on every read: the checks and the cast run each time. Two reads
        ''' return the same value only while the shared array element is unchanged.
        ''' </summary>
        Public ReadOnly Property Result() As System.Guid
            Get
                ' Throws on failure or cancellation before results is read.
                Me.RaiseExceptionIfNecessary
                Dim e_id_value As Object = Me.results(0)
                If (e_id_value Is Nothing) Then
                    Return CType(Nothing,System.Guid)
                Else
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' This single-Guid wrapper follows the same pattern, with Result typed as one Guid.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSearchAreaIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Guid
            Get
                ' Throws on failure or cancellation before results is read.
                Me.RaiseExceptionIfNecessary
                ' Only index 0 is read, whatever the array length. For results = {g, h}, Result
                ' returns g and ignores h.
                Dim e_id_value As Object = Me.results(0)
                If (e_id_value Is Nothing) Then
                    Return CType(Nothing,System.Guid)
                Else
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GetMySiteAreaID wrapper, built and read exactly like the other single-Guid wrappers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetMySiteAreaIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Guid
            Get
                ' Throws on failure or cancellation before results is read.
                Me.RaiseExceptionIfNecessary
                Dim e_id_value As Object = Me.results(0)
                If (e_id_value Is Nothing) Then
                    Return CType(Nothing,System.Guid)
                Else
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GetKeywordsAreaID wrapper, built and read exactly like the other single-Guid wrappers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetKeywordsAreaIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Guid
            Get
                ' Throws on failure or cancellation before results is read.
                Me.RaiseExceptionIfNecessary
                Dim e_id_value As Object = Me.results(0)
                If (e_id_value Is Nothing) Then
                    Return CType(Nothing,System.Guid)
                Else
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' GetSitesDirectoryAreaID wrapper; the same Friend constructor and check-then-read Result
    ''' apply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSitesDirectoryAreaIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Guid
            Get
                ' Throws on failure or cancellation before results is read.
                Me.RaiseExceptionIfNecessary
                Dim e_id_value As Object = Me.results(0)
                If (e_id_value Is Nothing) Then
                    Return CType(Nothing,System.Guid)
                Else
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the identifiers of the sub-areas returned by the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSubAreasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Storage is the same as in the single-Guid wrappers, but element 0 is expected to be a
        ''' whole Guid array rather than one boxed Guid.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Guid()
            Get
                ' Throws on failure or cancellation before the cast.
                Me.RaiseExceptionIfNecessary
                ' Unlike the single-Guid wrappers, there is no Nothing check. A Nothing result
                ' returns Nothing, so callers must test for it before looping. An element of
                ' another type throws InvalidCastException.
                Return CType(Me.results(0),System.Guid())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Like GetSubAreasCompletedEventArgs, Result is a Guid array; despite the name, the result
    ''' holds identifiers, not AreaListingData records.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAreaListingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The returned array is the one stored in results(0), not a copy, so changes a handler
        ''' makes to it are seen by anything else reading this Result. Example: results = {New
        ''' Guid() {a, b}} returns {a, b}, and results = {Nothing} returns Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As System.Guid()
            Get
                ' Throws on failure or cancellation before the cast.
                Me.RaiseExceptionIfNecessary
                ' May return Nothing. Check before looping.
                Return CType(Me.results(0),System.Guid())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Record wrapper for the area-data call. The cast returns the same AreaData object stored in
    ''' results(0), so edits to its properties are seen by every reader of this args object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAreaDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Nothing when the service returns no area. Test before reading members.
        ''' </summary>
        Public ReadOnly Property Result() As AreaData
            Get
                Me.RaiseExceptionIfNecessary
                ' A results(0) of another type throws InvalidCastException. Nothing passes through
                ' the cast unchanged, which is why callers must test for it.
                Return CType(Me.results(0),AreaData)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as the AreaData wrapper, but Result is typed AreaListingData.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAreaListingDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Nothing when the service returns no listing.
        ''' </summary>
        Public ReadOnly Property Result() As AreaListingData
            Get
                Me.RaiseExceptionIfNecessary
                ' As in the area-data wrapper, the object is returned by reference, and Nothing
                ' passes through the cast.
                Return CType(Me.results(0),AreaListingData)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The creation result comes back as one boxed Guid and is read with the same
    ''' Nothing-to-Guid.Empty rule as the lookup wrappers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateAreaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Guid.Empty here can mean the service returned nothing, so do not treat it as a created
        ''' area's identifier.
        ''' </summary>
        Public ReadOnly Property Result() As System.Guid
            Get
                Me.RaiseExceptionIfNecessary
                Dim e_id_value As Object = Me.results(0)
                If (e_id_value Is Nothing) Then
                    ' When the call succeeds but results(0) is Nothing, this branch returns
                    ' Guid.Empty with no exception. A Result that does not throw therefore does
                    ' not prove an identifier came back.
                    Return CType(Nothing,System.Guid)
                Else
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Listing-creation wrapper, matching CreateAreaCompletedEventArgs apart from the type name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateAreaListingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Guid.Empty here can mean the service returned nothing, so do not treat it as a created
        ''' listing's identifier.
        ''' </summary>
        Public ReadOnly Property Result() As System.Guid
            Get
                Me.RaiseExceptionIfNecessary
                Dim e_id_value As Object = Me.results(0)
                If (e_id_value Is Nothing) Then
                    Return CType(Nothing,System.Guid)
                Else
                    ' A non-Guid element throws InvalidCastException here, after the error check
                    ' has passed. The exception type therefore tells a bad payload apart from a
                    ' failed or cancelled call.
                    Return CType(e_id_value,System.Guid)
                End If
            End Get
        End Property
    End Class
    
End Namespace
