' Defines the data shapes exchanged with a SOAP forms service and the event arguments that deliver
' the results of its asynchronous calls. Message, SourceLocation, CategoryType and
' DesignCheckerInformation hold values only, and their XML serialization attributes tell
' XmlSerializer which members become XML attributes and which become child elements in the
' formsServices namespace. A DesignCheckerInformation gathers arrays of CategoryType and Message,
' and each Message may point at a SourceLocation. Each completed-event argument class keeps the
' raw results array passed to its constructor. Its Result property first rethrows any failure or
' cancellation recorded by AsyncCompletedEventArgs, then returns the first element cast to the
' expected type.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.FormServiceManagement
	
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
Public Class Message
    Inherits Object
	
	Private shortMessageField As String
	
	Private detailedMessageField As String
	
	''' <summary>
	''' Written as a nested SourceLocation child element, because its property has no XmlAttribute
	''' marker, unlike Id, Type, Feature and Category.
	''' </summary>
	Private sourceLocationField As SourceLocation
	
	''' <summary>
	''' Id, Type, Feature and Category are written as attributes of the Message element. Integer is
	''' a value type with no Specified partner, so an Id that was never set is still written as 0.
	''' </summary>
	Private idField As Integer
	
	Private typeField As MessageType
	
	Private featureField As Feature
	
	Private categoryField As Category
	
	'''<remarks/>
	Public Property ShortMessage() As String
		Get
			Return Me.shortMessageField
		End Get
		Set
			Me.shortMessageField = value
		End Set
	End Property
	
	'''<remarks/>
	Public Property DetailedMessage() As String
		Get
			Return Me.detailedMessageField
		End Get
		Set
			Me.detailedMessageField = value
		End Set
	End Property
	
	'''<remarks/>
	Public Property SourceLocation() As SourceLocation
		Get
			Return Me.sourceLocationField
		End Get
		Set
			Me.sourceLocationField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlAttributeAttribute()>  _
	Public Property Id() As Integer
		Get
			Return Me.idField
		End Get
		Set
			Me.idField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlAttributeAttribute()>  _
	Public Property Type() As MessageType
		Get
			Return Me.typeField
		End Get
		Set
			Me.typeField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlAttributeAttribute()>  _
	Public Property Feature() As Feature
		Get
			Return Me.featureField
		End Get
		Set
			Me.featureField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlAttributeAttribute()>  _
	Public Property Category() As Category
		Get
			Return Me.categoryField
		End Get
		Set
			Me.categoryField = value
		End Set
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
Public Class SourceLocation
	Inherits Object
	
	''' <summary>
	''' ControlId and FileName are attributes too; a Nothing value leaves the attribute out rather
	''' than writing an empty one.
	''' </summary>
	Private controlIdField As String
	
	Private fileNameField As String
	
	Private lineNumberField As Integer
	
	''' <summary>
	''' The serializer sets this flag to True when it reads a LineNumber attribute. The LineNumber
	''' setter never touches it, so callers must set it themselves, and XmlIgnore keeps the flag out
	''' of the XML.
	''' </summary>
	Private lineNumberFieldSpecified As Boolean
	
	Private linePositionField As Integer
	
	''' <summary>
	''' The same pairing applies to LinePosition: for example, LinePosition = 5 with this flag False
	''' serializes with no LinePosition attribute at all.
	''' </summary>
	Private linePositionFieldSpecified As Boolean
	
	'''<remarks/>
	<System.Xml.Serialization.XmlAttributeAttribute()>  _
	Public Property ControlId() As String
		Get
			Return Me.controlIdField
		End Get
		Set
			Me.controlIdField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlAttributeAttribute()>  _
	Public Property FileName() As String
		Get
			Return Me.fileNameField
		End Get
		Set
			Me.fileNameField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlAttributeAttribute()>  _
	Public Property LineNumber() As Integer
		Get
			Return Me.lineNumberField
		End Get
		Set
			Me.lineNumberField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlIgnoreAttribute()>  _
	Public Property LineNumberSpecified() As Boolean
		Get
			Return Me.lineNumberFieldSpecified
		End Get
		Set
			Me.lineNumberFieldSpecified = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlAttributeAttribute()>  _
	Public Property LinePosition() As Integer
		Get
			Return Me.linePositionField
		End Get
		Set
			Me.linePositionField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlIgnoreAttribute()>  _
	Public Property LinePositionSpecified() As Boolean
		Get
			Return Me.linePositionFieldSpecified
		End Get
		Set
			Me.linePositionFieldSpecified = value
		End Set
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
Public Class CategoryType
    Inherits Object
	
	Private idField As Category
	
	Private labelField As String
	
	''' <summary>
	''' These three values are child elements of CategoryType, not attributes. This Boolean is False
	''' unless a caller or the incoming XML sets it.
	''' </summary>
	Private hideWarningsByDefaultField As Boolean
	
	'''<remarks/>
	Public Property Id() As Category
		Get
			Return Me.idField
		End Get
		Set
			Me.idField = value
		End Set
	End Property
	
	'''<remarks/>
	Public Property Label() As String
		Get
			Return Me.labelField
		End Get
		Set
			Me.labelField = value
		End Set
	End Property
	
	'''<remarks/>
	Public Property HideWarningsByDefault() As Boolean
		Get
			Return Me.hideWarningsByDefaultField
		End Get
		Set
			Me.hideWarningsByDefaultField = value
		End Set
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
Public Class DesignCheckerInformation
    Inherits Object
	
	Private applicationIdField As String
	
	Private lcidField As Integer
	
	''' <summary>
	''' Because of the XmlArrayItem name on the property, the array is written inside a Categories
	''' wrapper with one Category element per entry. A Nothing array leaves out the wrapper
	''' altogether.
	''' </summary>
	Private categoriesField() As CategoryType
	
	''' <summary>
	''' No item name is given here, so each entry is written under the Messages wrapper as an
	''' element named after its type, Message.
	''' </summary>
	Private messagesField() As Message
	
	'''<remarks/>
	Public Property ApplicationId() As String
		Get
			Return Me.applicationIdField
		End Get
		Set
			Me.applicationIdField = value
		End Set
	End Property
	
	'''<remarks/>
	Public Property Lcid() As Integer
		Get
			Return Me.lcidField
		End Get
		Set
			Me.lcidField = value
		End Set
	End Property
	
	'''<remarks/>
	<System.Xml.Serialization.XmlArrayItemAttribute("Category")>  _
	Public Property Categories() As CategoryType()
		Get
			Return Me.categoriesField
		End Get
		Set
			Me.categoriesField = value
		End Set
	End Property
	
	'''<remarks/>
	Public Property Messages() As Message()
		Get
			Return Me.messagesField
		End Get
		Set
			Me.messagesField = value
		End Set
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class BrowserEnableUserFormTemplateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
	
	''' <summary>
	''' Holds the values returned by the call. Result reads only index 0, so the array must have at
	''' least one element for Result to succeed.
	''' </summary>
	Private results() As Object
	
	''' <summary>
	''' a holds the call's results, e any error, h whether the call was cancelled, and m the
	''' caller's state object. The last three go to the base class, which Result checks before it
	''' touches a.
	''' </summary>
	Friend Sub New(ByVal a() As Object, ByVal e As System.Exception, ByVal h As Boolean, ByVal m As Object)
		MyBase.New(e, h, m)
		Me.results = a
	End Sub
	
	'''<remarks/>
	Public ReadOnly Property Result() As MessagesResponse
		Get
			' Throws before anything is read if the call failed or was cancelled. A failure
			' surfaces as a TargetInvocationException that wraps the error, and a cancellation as
			' an InvalidOperationException.
			Me.RaiseExceptionIfNecessary
			' An element of any other type makes this cast throw InvalidCastException, while
			' Nothing comes back as Nothing.
			Return CType(Me.results(0),MessagesResponse)
		End Get
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class DesignCheckFormTemplateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
	
	Private results() As Object
	
	''' <summary>
	''' Takes the same four arguments as the other completion classes, keeping only the results
	''' array here.
	''' </summary>
	Friend Sub New(ByVal a() As Object, ByVal e As System.Exception, ByVal h As Boolean, ByVal m As Object)
		MyBase.New(e, h, m)
		Me.results = a
	End Sub
	
	'''<remarks/>
	Public ReadOnly Property Result() As DesignCheckerInformation
		Get
			' Guards the cast below the same way: no DesignCheckerInformation is returned from a
			' failed or cancelled call.
			Me.RaiseExceptionIfNecessary
			Return CType(Me.results(0),DesignCheckerInformation)
		End Get
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SetFormsForListItemCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
	
	''' <summary>
	''' Unlike its siblings' fields, the first element here is expected to be a
	''' DesignCheckerInformation, not a type specific to this call.
	''' </summary>
	Private results() As Object
	
	Friend Sub New(ByVal a() As Object, ByVal e As System.Exception, ByVal h As Boolean, ByVal m As Object)
		MyBase.New(e, h, m)
		Me.results = a
	End Sub
	
	'''<remarks/>
	Public ReadOnly Property Result() As DesignCheckerInformation
		Get
			Me.RaiseExceptionIfNecessary
			' Returns the same type as the DesignCheckFormTemplate completion, so handlers for
			' both calls can share code that reads DesignCheckerInformation.
			Return CType(Me.results(0),DesignCheckerInformation)
		End Get
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetListFormLocationCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
	
	''' <summary>
	''' The first element is expected to be a String; any other element is never read.
	''' </summary>
	Private results() As Object
	
	Friend Sub New(ByVal a() As Object, ByVal e As System.Exception, ByVal h As Boolean, ByVal m As Object)
		MyBase.New(e, h, m)
		Me.results = a
	End Sub
	
	'''<remarks/>
	Public ReadOnly Property Result() As String
		Get
			Me.RaiseExceptionIfNecessary
			' A String element is returned as is, and Nothing stays Nothing, so callers should
			' check for a missing location.
			Return CType(Me.results(0),String)
		End Get
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SetSchemaChangesForListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
	
	''' <summary>
	''' The first element is expected to be an XmlNode returned by the service.
	''' </summary>
	Private results() As Object
	
	Friend Sub New(ByVal a() As Object, ByVal e As System.Exception, ByVal h As Boolean, ByVal m As Object)
		MyBase.New(e, h, m)
		Me.results = a
	End Sub
	
	'''<remarks/>
	Public ReadOnly Property Result() As System.Xml.XmlNode
		Get
			Me.RaiseExceptionIfNecessary
			' The cast keeps the node reference as is, so changes made through Result affect the
			' same node held in the results array.
			Return CType(Me.results(0),System.Xml.XmlNode)
		End Get
	End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetUserCodeDeploymentDependenciesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
	
	''' <summary>
	''' The first element is expected to be a UserSolutionActivationStatus; a Nothing or empty array
	''' makes Result throw instead.
	''' </summary>
	Private results() As Object
	
	Friend Sub New(ByVal a() As Object, ByVal e As System.Exception, ByVal h As Boolean, ByVal m As Object)
		MyBase.New(e, h, m)
		Me.results = a
	End Sub
	
	'''<remarks/>
	Public ReadOnly Property Result() As UserSolutionActivationStatus
		Get
			Me.RaiseExceptionIfNecessary
			' Reached only after the error and cancellation checks succeed, so a handler that
			' catches the exception from Result never sees this cast.
			Return CType(Me.results(0),UserSolutionActivationStatus)
		End Get
	End Property
End Class

End Namespace
