' Declares the data types and completion arguments used by the site data web service calls. Eight
' serializable classes are plain property bags whose public properties map onto XML elements in
' the SharePoint SOAP namespace. The XML serializer fills them, and they arrive nested inside call
' results. Twelve completion-argument classes each wrap the object array a finished asynchronous
' call produced: slot 0 is the call's return value, and the remaining slots carry further returned
' values in a fixed order. Every getter first rethrows any stored error or cancellation, then
' casts its own slot, so reading any property of a failed call throws.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.SiteDataManagement

    ''' <summary>
    ''' These are site-level values, received through GetSiteCompletedEventArgs.sSiteMetadata. The
    ''' type has an XmlType but no XmlRoot, so the namespace applies to the type and the element
    ''' name comes from whatever member holds it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class _sSiteMetadata

        ''' <summary>
        ''' Date is a value type, so an absent element leaves Date.MinValue rather than Nothing. A
        ''' caller cannot tell a missing time from that value.
        ''' </summary>
        Private LastModifiedField As Date

        ''' <summary>
        ''' This value is held independently of LastModified. Nothing in the class compares the two
        ''' or requires one to follow the other.
        ''' </summary>
        Private LastModifiedForceRecrawlField As Date

        ''' <summary>
        ''' A Boolean defaults to False, so an omitted SmallSite element reads the same as an
        ''' explicit False.
        ''' </summary>
        Private SmallSiteField As Boolean

        Private PortalUrlField As String

        ''' <summary>
        ''' The GUID is kept as String rather than Guid, so deserialization applies no format check
        ''' and any text passes through unchanged.
        ''' </summary>
        Private UserProfileGUIDField As String

        ''' <summary>
        ''' This flag is False both when the server sends False and when the element is missing.
        ''' </summary>
        Private ValidSecurityInfoField As Boolean

        Public Property LastModified() As Date
            Get
                Return Me.LastModifiedField
            End Get
            Set(value As Date)
                Me.LastModifiedField = value
            End Set
        End Property

        Public Property LastModifiedForceRecrawl() As Date
            Get
                Return Me.LastModifiedForceRecrawlField
            End Get
            Set(value As Date)
                Me.LastModifiedForceRecrawlField = value
            End Set
        End Property

        Public Property SmallSite() As Boolean
            Get
                Return Me.SmallSiteField
            End Get
            Set(value As Boolean)
                Me.SmallSiteField = value
            End Set
        End Property

        Public Property PortalUrl() As String
            Get
                Return Me.PortalUrlField
            End Get
            Set(value As String)
                Me.PortalUrlField = value
            End Set
        End Property

        Public Property UserProfileGUID() As String
            Get
                Return Me.UserProfileGUIDField
            End Get
            Set(value As String)
                Me.UserProfileGUIDField = value
            End Set
        End Property

        Public Property ValidSecurityInfo() As Boolean
            Get
                Return Me.ValidSecurityInfoField
            End Get
            Set(value As Boolean)
                Me.ValidSecurityInfoField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each instance is one entry of GetListCollectionCompletedEventArgs.vLists and describes a
    ''' list with text and flag values only.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class _sList

        Private InternalNameField As String

        Private TitleField As String

        Private DescriptionField As String

        Private BaseTypeField As String

        Private BaseTemplateField As String

        Private DefaultViewUrlField As String

        ''' <summary>
        ''' Unlike the Date-typed LastModified on _sListMetadata and _sListWithTime, this one is
        ''' plain text. No parsing or time-zone handling happens here, so comparing it with those
        ''' needs an explicit conversion by the caller.
        ''' </summary>
        Private LastModifiedField As String

        Private PermIdField As String

        ''' <summary>
        ''' This flag and the two anonymous-access flags after it all default to False. A response
        ''' that omits them is indistinguishable from one that sends False.
        ''' </summary>
        Private InheritedSecurityField As Boolean

        Private AllowAnonymousAccessField As Boolean

        Private AnonymousViewListItemsField As Boolean

        ''' <summary>
        ''' An Integer defaulting to 0. No range check is made, so any 32-bit value present in the
        ''' XML is accepted as is.
        ''' </summary>
        Private ReadSecurityField As Integer

        Public Property InternalName() As String
            Get
                Return Me.InternalNameField
            End Get
            Set(value As String)
                Me.InternalNameField = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return Me.TitleField
            End Get
            Set(value As String)
                Me.TitleField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set(value As String)
                Me.DescriptionField = value
            End Set
        End Property

        Public Property BaseType() As String
            Get
                Return Me.BaseTypeField
            End Get
            Set(value As String)
                Me.BaseTypeField = value
            End Set
        End Property

        Public Property BaseTemplate() As String
            Get
                Return Me.BaseTemplateField
            End Get
            Set(value As String)
                Me.BaseTemplateField = value
            End Set
        End Property

        Public Property DefaultViewUrl() As String
            Get
                Return Me.DefaultViewUrlField
            End Get
            Set(value As String)
                Me.DefaultViewUrlField = value
            End Set
        End Property

        Public Property LastModified() As String
            Get
                Return Me.LastModifiedField
            End Get
            Set(value As String)
                Me.LastModifiedField = value
            End Set
        End Property

        Public Property PermId() As String
            Get
                Return Me.PermIdField
            End Get
            Set(value As String)
                Me.PermIdField = value
            End Set
        End Property

        Public Property InheritedSecurity() As Boolean
            Get
                Return Me.InheritedSecurityField
            End Get
            Set(value As Boolean)
                Me.InheritedSecurityField = value
            End Set
        End Property

        Public Property AllowAnonymousAccess() As Boolean
            Get
                Return Me.AllowAnonymousAccessField
            End Get
            Set(value As Boolean)
                Me.AllowAnonymousAccessField = value
            End Set
        End Property

        Public Property AnonymousViewListItems() As Boolean
            Get
                Return Me.AnonymousViewListItemsField
            End Get
            Set(value As Boolean)
                Me.AnonymousViewListItemsField = value
            End Set
        End Property

        Public Property ReadSecurity() As Integer
            Get
                Return Me.ReadSecurityField
            End Get
            Set(value As Integer)
                Me.ReadSecurityField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each instance describes one property of a list and is returned in
    ''' GetListCompletedEventArgs.vProperties.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class _sProperty

        Private NameField As String

        Private TitleField As String

        ''' <summary>
        ''' The property's type is carried as text, and no mapping to a .NET type happens in this
        ''' class.
        ''' </summary>
        Private TypeField As String

        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set(value As String)
                Me.NameField = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return Me.TitleField
            End Get
            Set(value As String)
                Me.TitleField = value
            End Set
        End Property

        Public Property Type() As String
            Get
                Return Me.TypeField
            End Get
            Set(value As String)
                Me.TypeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' This is per-list metadata, read from slot 1 of a GetList result. It repeats most _sList
    ''' values but holds LastModified as a Date and adds a forced-recrawl time, the author and a
    ''' permissions string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class _sListMetadata

        Private TitleField As String

        Private DescriptionField As String

        Private BaseTypeField As String

        Private BaseTemplateField As String

        Private DefaultViewUrlField As String

        ''' <summary>
        ''' Both time members here default to Date.MinValue when absent, so a check for a missing
        ''' time should compare against that value.
        ''' </summary>
        Private LastModifiedField As Date

        Private LastModifiedForceRecrawlField As Date

        Private AuthorField As String

        Private ValidSecurityInfoField As Boolean

        Private InheritedSecurityField As Boolean

        Private AllowAnonymousAccessField As Boolean

        Private AnonymousViewListItemsField As Boolean

        ''' <summary>
        ''' This has the same Integer type and 0 default as _sList.ReadSecurity, with no validation
        ''' of the value.
        ''' </summary>
        Private ReadSecurityField As Integer

        ''' <summary>
        ''' The permissions arrive as a single string, and nothing in this class splits or
        ''' interprets it.
        ''' </summary>
        Private PermissionsField As String

        Public Property Title() As String
            Get
                Return Me.TitleField
            End Get
            Set(value As String)
                Me.TitleField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set(value As String)
                Me.DescriptionField = value
            End Set
        End Property

        Public Property BaseType() As String
            Get
                Return Me.BaseTypeField
            End Get
            Set(value As String)
                Me.BaseTypeField = value
            End Set
        End Property

        Public Property BaseTemplate() As String
            Get
                Return Me.BaseTemplateField
            End Get
            Set(value As String)
                Me.BaseTemplateField = value
            End Set
        End Property

        Public Property DefaultViewUrl() As String
            Get
                Return Me.DefaultViewUrlField
            End Get
            Set(value As String)
                Me.DefaultViewUrlField = value
            End Set
        End Property

        Public Property LastModified() As Date
            Get
                Return Me.LastModifiedField
            End Get
            Set(value As Date)
                Me.LastModifiedField = value
            End Set
        End Property

        Public Property LastModifiedForceRecrawl() As Date
            Get
                Return Me.LastModifiedForceRecrawlField
            End Get
            Set(value As Date)
                Me.LastModifiedForceRecrawlField = value
            End Set
        End Property

        Public Property Author() As String
            Get
                Return Me.AuthorField
            End Get
            Set(value As String)
                Me.AuthorField = value
            End Set
        End Property

        Public Property ValidSecurityInfo() As Boolean
            Get
                Return Me.ValidSecurityInfoField
            End Get
            Set(value As Boolean)
                Me.ValidSecurityInfoField = value
            End Set
        End Property

        Public Property InheritedSecurity() As Boolean
            Get
                Return Me.InheritedSecurityField
            End Get
            Set(value As Boolean)
                Me.InheritedSecurityField = value
            End Set
        End Property

        Public Property AllowAnonymousAccess() As Boolean
            Get
                Return Me.AllowAnonymousAccessField
            End Get
            Set(value As Boolean)
                Me.AllowAnonymousAccessField = value
            End Set
        End Property

        Public Property AnonymousViewListItems() As Boolean
            Get
                Return Me.AnonymousViewListItemsField
            End Get
            Set(value As Boolean)
                Me.AnonymousViewListItemsField = value
            End Set
        End Property

        Public Property ReadSecurity() As Integer
            Get
                Return Me.ReadSecurityField
            End Get
            Set(value As Integer)
                Me.ReadSecurityField = value
            End Set
        End Property

        Public Property Permissions() As String
            Get
                Return Me.PermissionsField
            End Get
            Set(value As String)
                Me.PermissionsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A URL paired with its change time and a folder flag. Arrays of these appear in
    ''' GetWebCompletedEventArgs.vFPUrls and EnumerateFolderCompletedEventArgs.vUrls.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class _sFPUrl

        Private UrlField As String

        Private LastModifiedField As Date

        ''' <summary>
        ''' This defaults to False, so an entry whose flag was omitted looks like a non-folder.
        ''' </summary>
        Private IsFolderField As Boolean

        Public Property Url() As String
            Get
                Return Me.UrlField
            End Get
            Set(value As String)
                Me.UrlField = value
            End Set
        End Property

        Public Property LastModified() As Date
            Get
                Return Me.LastModifiedField
            End Get
            Set(value As Date)
                Me.LastModifiedField = value
            End Set
        End Property

        Public Property IsFolder() As Boolean
            Get
                Return Me.IsFolderField
            End Get
            Set(value As Boolean)
                Me.IsFolderField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A compact list entry used in GetWebCompletedEventArgs.vLists. It holds only the internal
    ''' name, a change time and a flag, without the descriptive values _sList carries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class _sListWithTime

        Private InternalNameField As String

        Private LastModifiedField As Date

        ''' <summary>
        ''' This flag is set only from the response. No member here derives it from the other
        ''' values.
        ''' </summary>
        Private IsEmptyField As Boolean

        Public Property InternalName() As String
            Get
                Return Me.InternalNameField
            End Get
            Set(value As String)
                Me.InternalNameField = value
            End Set
        End Property

        Public Property LastModified() As Date
            Get
                Return Me.LastModifiedField
            End Get
            Set(value As Date)
                Me.LastModifiedField = value
            End Set
        End Property

        Public Property IsEmpty() As Boolean
            Get
                Return Me.IsEmptyField
            End Get
            Set(value As Boolean)
                Me.IsEmptyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' These are web-level values, received through GetWebCompletedEventArgs.sWebMetadata.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class _sWebMetadata

        Private WebIDField As String

        Private TitleField As String

        Private DescriptionField As String

        Private AuthorField As String

        ''' <summary>
        ''' UInteger maps to an unsigned XML integer. A negative or out-of-range number in the
        ''' response makes deserialization of the whole result fail rather than wrap around.
        ''' </summary>
        Private LanguageField As UInteger

        Private LastModifiedField As Date

        Private LastModifiedForceRecrawlField As Date

        ''' <summary>
        ''' The value is held as text rather than Boolean, so the serializer accepts whatever the
        ''' server sends. Any test of it is a string comparison done by the caller.
        ''' </summary>
        Private NoIndexField As String

        Private ValidSecurityInfoField As Boolean

        Private InheritedSecurityField As Boolean

        Private AllowAnonymousAccessField As Boolean

        Private AnonymousViewListItemsField As Boolean

        ''' <summary>
        ''' As on _sListMetadata, permissions are one opaque string.
        ''' </summary>
        Private PermissionsField As String

        Private ExternalSecurityField As Boolean

        ''' <summary>
        ''' The category and bucket members are four independent strings. Nothing here keeps
        ''' CategoryIdPath consistent with CategoryId or CategoryBucketID.
        ''' </summary>
        Private CategoryIdField As String

        Private CategoryNameField As String

        Private CategoryIdPathField As String

        ''' <summary>
        ''' Like every Boolean in these classes, this reads False when its element is missing.
        ''' </summary>
        Private IsBucketWebField As Boolean

        Private UsedInAutocatField As Boolean

        Private CategoryBucketIDField As String

        Public Property WebID() As String
            Get
                Return Me.WebIDField
            End Get
            Set(value As String)
                Me.WebIDField = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return Me.TitleField
            End Get
            Set(value As String)
                Me.TitleField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set(value As String)
                Me.DescriptionField = value
            End Set
        End Property

        Public Property Author() As String
            Get
                Return Me.AuthorField
            End Get
            Set(value As String)
                Me.AuthorField = value
            End Set
        End Property

        Public Property Language() As UInteger
            Get
                Return Me.LanguageField
            End Get
            Set(value As UInteger)
                Me.LanguageField = value
            End Set
        End Property

        Public Property LastModified() As Date
            Get
                Return Me.LastModifiedField
            End Get
            Set(value As Date)
                Me.LastModifiedField = value
            End Set
        End Property

        Public Property LastModifiedForceRecrawl() As Date
            Get
                Return Me.LastModifiedForceRecrawlField
            End Get
            Set(value As Date)
                Me.LastModifiedForceRecrawlField = value
            End Set
        End Property

        Public Property NoIndex() As String
            Get
                Return Me.NoIndexField
            End Get
            Set(value As String)
                Me.NoIndexField = value
            End Set
        End Property

        Public Property ValidSecurityInfo() As Boolean
            Get
                Return Me.ValidSecurityInfoField
            End Get
            Set(value As Boolean)
                Me.ValidSecurityInfoField = value
            End Set
        End Property

        Public Property InheritedSecurity() As Boolean
            Get
                Return Me.InheritedSecurityField
            End Get
            Set(value As Boolean)
                Me.InheritedSecurityField = value
            End Set
        End Property

        Public Property AllowAnonymousAccess() As Boolean
            Get
                Return Me.AllowAnonymousAccessField
            End Get
            Set(value As Boolean)
                Me.AllowAnonymousAccessField = value
            End Set
        End Property

        Public Property AnonymousViewListItems() As Boolean
            Get
                Return Me.AnonymousViewListItemsField
            End Get
            Set(value As Boolean)
                Me.AnonymousViewListItemsField = value
            End Set
        End Property

        Public Property Permissions() As String
            Get
                Return Me.PermissionsField
            End Get
            Set(value As String)
                Me.PermissionsField = value
            End Set
        End Property

        Public Property ExternalSecurity() As Boolean
            Get
                Return Me.ExternalSecurityField
            End Get
            Set(value As Boolean)
                Me.ExternalSecurityField = value
            End Set
        End Property

        Public Property CategoryId() As String
            Get
                Return Me.CategoryIdField
            End Get
            Set(value As String)
                Me.CategoryIdField = value
            End Set
        End Property

        Public Property CategoryName() As String
            Get
                Return Me.CategoryNameField
            End Get
            Set(value As String)
                Me.CategoryNameField = value
            End Set
        End Property

        Public Property CategoryIdPath() As String
            Get
                Return Me.CategoryIdPathField
            End Get
            Set(value As String)
                Me.CategoryIdPathField = value
            End Set
        End Property

        Public Property IsBucketWeb() As Boolean
            Get
                Return Me.IsBucketWebField
            End Get
            Set(value As Boolean)
                Me.IsBucketWebField = value
            End Set
        End Property

        Public Property UsedInAutocat() As Boolean
            Get
                Return Me.UsedInAutocatField
            End Get
            Set(value As Boolean)
                Me.UsedInAutocatField = value
            End Set
        End Property

        Public Property CategoryBucketID() As String
            Get
                Return Me.CategoryBucketIDField
            End Get
            Set(value As String)
                Me.CategoryBucketIDField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A web URL with its change time. Arrays of these are returned as vWebs by both the GetSite
    ''' and GetWeb results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class _sWebWithTime

        Private UrlField As String

        Private LastModifiedField As Date

        Public Property Url() As String
            Get
                Return Me.UrlField
            End Get
            Set(value As String)
                Me.UrlField = value
            End Set
        End Property

        Public Property LastModified() As Date
            Get
                Return Me.LastModifiedField
            End Get
            Set(value As Date)
                Me.LastModifiedField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Slot 0 holds the UInteger return value, slot 1 the site string and slot 2 the web string.
    ''' For example, results of {0UI, "s", "w"} give Result 0, strSite "s" and strWeb "w". With a
    ''' two-slot array, reading strWeb would throw IndexOutOfRangeException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetSiteAndWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The array is assigned, not copied, so this instance reads the same array object the
        ''' caller passed in.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Only code in this assembly can construct this. The base class keeps the exception,
        ''' cancel flag and user state used by every getter below.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UInteger
            Get
                ' This check runs first in every getter. If the call was cancelled it throws
                ' InvalidOperationException, and if the call failed it throws
                ' TargetInvocationException with the stored exception inside. Results are read
                ' only after a successful call.
                Me.RaiseExceptionIfNecessary()
                ' CType turns a Nothing slot into 0UI, so a missing return value reads the same as
                ' a returned 0.
                Return CType(Me.results(0), UInteger)
            End Get
        End Property

        Public ReadOnly Property strSite() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' String slots pass through unchanged, and a Nothing slot yields Nothing.
                Return CType(Me.results(1), String)
            End Get
        End Property

        Public ReadOnly Property strWeb() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(2), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This result uses six slots in order: the return value, site metadata, webs, users text,
    ''' groups text and a groups array. For example, vGroups reads results(5), so an array shorter
    ''' than six makes that getter throw IndexOutOfRangeException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetSiteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), UInteger)
            End Get
        End Property

        ''' <summary>
        ''' The cast is to a class, so an empty slot comes back as Nothing, and callers should test
        ''' for that before reading site values.
        ''' </summary>
        Public ReadOnly Property sSiteMetadata() As _sSiteMetadata
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), _sSiteMetadata)
            End Get
        End Property

        ''' <summary>
        ''' CType on an array returns the same array object. Changes a caller makes to its elements
        ''' are seen by anyone else reading vWebs from this instance.
        ''' </summary>
        Public ReadOnly Property vWebs() As _sWebWithTime()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(2), _sWebWithTime())
            End Get
        End Property

        Public ReadOnly Property strUsers() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(3), String)
            End Get
        End Property

        Public ReadOnly Property strGroups() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(4), String)
            End Get
        End Property

        ''' <summary>
        ''' This is a separate slot from strGroups, which sits at index 4. The two are not derived
        ''' from each other here.
        ''' </summary>
        Public ReadOnly Property vGroups() As String()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(5), String())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This result uses eight slots: the return value, web metadata, webs, lists, URLs, roles text,
    ''' and two string arrays for role users and role groups. vRolesGroups reads the last slot,
    ''' index 7.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetWebCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), UInteger)
            End Get
        End Property

        Public ReadOnly Property sWebMetadata() As _sWebMetadata
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), _sWebMetadata)
            End Get
        End Property

        Public ReadOnly Property vWebs() As _sWebWithTime()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(2), _sWebWithTime())
            End Get
        End Property

        Public ReadOnly Property vLists() As _sListWithTime()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(3), _sListWithTime())
            End Get
        End Property

        Public ReadOnly Property vFPUrls() As _sFPUrl()
            Get
                Me.RaiseExceptionIfNecessary()
                ' Entries are _sFPUrl, the same type EnumerateFolder returns, so code that handles
                ' one array can handle the other.
                Return CType(Me.results(4), _sFPUrl())
            End Get
        End Property

        Public ReadOnly Property strRoles() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(5), String)
            End Get
        End Property

        Public ReadOnly Property vRolesUsers() As String()
            Get
                Me.RaiseExceptionIfNecessary()
                ' This slot and the next are both String arrays at indexes 6 and 7, and swapping
                ' them would go unnoticed by the compiler.
                Return CType(Me.results(6), String())
            End Get
        End Property

        Public ReadOnly Property vRolesGroups() As String()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(7), String())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Three slots: the return value, the list metadata and the property array. Both
    ''' reference-typed slots may be Nothing even when the call succeeded.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), UInteger)
            End Get
        End Property

        Public ReadOnly Property sListMetadata() As _sListMetadata
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), _sListMetadata)
            End Get
        End Property

        Public ReadOnly Property vProperties() As _sProperty()
            Get
                Me.RaiseExceptionIfNecessary()
                ' The array holds _sProperty entries, and an empty slot returns Nothing, not an
                ' empty array.
                Return CType(Me.results(2), _sProperty())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This is the only completion class here whose return value in slot 0 is a String rather than
    ''' a number or flag. Since there are no further slots, the whole result is that one string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetListItemsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' A Nothing slot returns Nothing, so callers should check before parsing the text.
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Two slots: the UInteger return value, then the URL array read by vUrls.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class EnumerateFolderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), UInteger)
            End Get
        End Property

        Public ReadOnly Property vUrls() As _sFPUrl()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), _sFPUrl())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Two slots: the return value, then a String array read by vAttachments. A Nothing array stays
    ''' Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetAttachmentsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), UInteger)
            End Get
        End Property

        Public ReadOnly Property vAttachments() As String()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), String())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike the UInteger return codes elsewhere, slot 0 here is a Boolean, followed by four
    ''' string slots. For example, results of {True, "w", "b", "l", "i"} give strItemID "i" from
    ''' index 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetURLSegmentsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' An empty slot reads as False, the same as a returned False.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property

        Public ReadOnly Property strWebID() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), String)
            End Get
        End Property

        Public ReadOnly Property strBucketID() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(2), String)
            End Get
        End Property

        Public ReadOnly Property strListID() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(3), String)
            End Get
        End Property

        Public ReadOnly Property strItemID() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(4), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Two slots: the return value, then the _sList array read by vLists.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetListCollectionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), UInteger)
            End Get
        End Property

        Public ReadOnly Property vLists() As _sList()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), _sList())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Two string slots: the content text in slot 0 and lastItemIdOnPage in slot 1. Each is read
    ''' separately, and each read repeats the failure check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetContentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property

        Public ReadOnly Property lastItemIdOnPage() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Three slots: the return value, then siteUrl and siteId, both read as plain strings with no
    ''' URL or identifier parsing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetSiteUrlCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As UInteger
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), UInteger)
            End Get
        End Property

        Public ReadOnly Property siteUrl() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), String)
            End Get
        End Property

        Public ReadOnly Property siteId() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(2), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Four slots: the change text, LastChangeId, CurrentChangeId and the moreChanges flag at index
    ''' 3. For example, results of {"x", "a", "b", True} make moreChanges True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class GetChangesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property

        Public ReadOnly Property LastChangeId() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), String)
            End Get
        End Property

        Public ReadOnly Property CurrentChangeId() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(2), String)
            End Get
        End Property

        Public ReadOnly Property moreChanges() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' A Nothing slot converts to False, so a missing flag reads as no further changes.
                Return CType(Me.results(3), Boolean)
            End Get
        End Property
    End Class
End Namespace
