' Data shapes for resolving and searching principals. PrincipalInfo is a serializable property bag
' that XmlSerializer maps to the SOAP namespace given on its XmlType attribute. Two
' AsyncCompletedEventArgs subclasses hand back arrays of it. Each PrincipalInfo can hold further
' PrincipalInfo entries in MoreMatches, so one reply can nest candidates. Result on either event
' class rethrows a stored error or cancellation before it casts slot 0.
Namespace Pelvera.SharePoint.Remoting.PeopleManagement

    ''' <summary>
    ''' Each public property is a plain read/write wrapper over one private field, which lets
    ''' XmlSerializer fill and write it. Fields that are never set keep their defaults: Nothing for
    ''' the strings and the array, 0 for UserInfoID and False for IsResolved.
    ''' </summary>
    <System.SerializableAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Class PrincipalInfo

        Private accountNameField As String
        Private userInfoIDField As Integer
        Private displayNameField As String
        Private emailField As String
        Private departmentField As String
        Private titleField As String
        Private isResolvedField As Boolean
        ''' <summary>
        ''' Same type as the containing class, so entries can carry their own MoreMatches. The array
        ''' itself can be Nothing.
        ''' </summary>
        Private moreMatchesField() As PrincipalInfo
        Private principalTypeField As SPPrincipalType


        Public Property AccountName() As String
            Get
                Return Me.accountNameField
            End Get
            Set(ByVal value As String)
                Me.accountNameField = value
            End Set
        End Property

        Public Property UserInfoID() As Integer
            Get
                Return Me.userInfoIDField
            End Get
            Set(ByVal value As Integer)
                Me.userInfoIDField = value
            End Set
        End Property

        Public Property DisplayName() As String
            Get
                Return Me.displayNameField
            End Get
            Set(ByVal value As String)
                Me.displayNameField = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set(ByVal value As String)
                Me.emailField = value
            End Set
        End Property

        Public Property Department() As String
            Get
                Return Me.departmentField
            End Get
            Set(ByVal value As String)
                Me.departmentField = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set(ByVal value As String)
                Me.titleField = value
            End Set
        End Property

        ''' <summary>
        ''' A plain flag. Nothing in this class links it to whether MoreMatches is filled.
        ''' </summary>
        Public Property IsResolved() As Boolean
            Get
                Return Me.isResolvedField
            End Get
            Set(ByVal value As Boolean)
                Me.isResolvedField = value
            End Set
        End Property

        ''' <summary>
        ''' With IsNullable:=False, XmlSerializer writes no element for a Nothing entry in the
        ''' array, rather than a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property MoreMatches() As PrincipalInfo()
            Get
                Return Me.moreMatchesField
            End Get
            Set(ByVal value As PrincipalInfo())
                Me.moreMatchesField = value
            End Set
        End Property

        ''' <summary>
        ''' The setter does no checking. If the property is never set, it holds the enum's zero
        ''' value.
        ''' </summary>
        Public Property PrincipalType() As SPPrincipalType
            Get
                Return Me.principalTypeField
            End Get
            Set(ByVal value As SPPrincipalType)
                Me.principalTypeField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Completion data for resolving principals. Result returns slot 0 as an array of PrincipalInfo
    ''' after the base error and cancellation check.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"), System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Class ResolvePrincipalsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As PrincipalInfo()
            Get
                Me.RaiseExceptionIfNecessary()
                ' Returns the stored array object itself, which can be Nothing or empty. Changes
                ' made to its items are seen by every holder of this argument.
                Return CType(Me.results(0), PrincipalInfo())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for searching principals, with the same slot-0 array cast as the resolve
    ''' arguments.
    ''' </summary>
    <System.ComponentModel.DesignerCategoryAttribute("code"), System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")> _
    Public Class SearchPrincipalsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As PrincipalInfo()
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), PrincipalInfo())
            End Get
        End Property
    End Class
End Namespace
