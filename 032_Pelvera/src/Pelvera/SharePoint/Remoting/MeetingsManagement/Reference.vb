' Defines the data and callback shapes for a SOAP meetings service whose XML namespace is the
' schema URL given in the XmlType attributes. TimeZoneInf and SysTime are plain value holders that
' XmlSerializer maps to and from XML elements named after their public properties. TimeZoneInf
' nests two SysTime values, one beside standardBias and one beside daylightBias, and also carries
' its own bias. Each CompletedEventArgs class wraps the object array from a finished asynchronous
' call along with its error, cancellation flag and caller state, and its Result property checks
' those before returning the first array element as an XmlNode. The delegates set handler
' signatures for completion events, and handlers with no typed result take the base
' AsyncCompletedEventArgs.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.MeetingsManagement
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/meetings/")>  _
    Public Class TimeZoneInf
        
        ''' <summary>
        ''' Backing store for bias. XmlSerializer reads and writes the public property rather than
        ''' this private field, while SerializableAttribute lets field-based serializers copy the
        ''' field directly.
        ''' </summary>
        Private biasField As Integer
        
        ''' <summary>
        ''' This is a reference type, so a new TimeZoneInf holds Nothing here until a SysTime is
        ''' assigned, and XmlSerializer then omits the standardDate element instead of writing an
        ''' empty one.
        ''' </summary>
        Private standardDateField As SysTime
        
        ''' <summary>
        ''' Kept independent of bias and daylightBias. Nothing here checks that the three biases
        ''' agree with each other or lie in any range narrower than Integer's.
        ''' </summary>
        Private standardBiasField As Integer
        
        ''' <summary>
        ''' Nothing by default, like standardDateField, so setting daylightBias without a
        ''' daylightDate sends the bias with no matching date element.
        ''' </summary>
        Private daylightDateField As SysTime
        
        Private daylightBiasField As Integer
        
        '''<remarks/>
        Public Property bias() As Integer
            Get
                Return Me.biasField
            End Get
            Set
                ' The setter stores the value unchecked, so any Integer, including a negative one,
                ' is written out as xs:int.
                Me.biasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property standardDate() As SysTime
            Get
                Return Me.standardDateField
            End Get
            Set
                ' Assigns the reference, not a copy, so later changes made through the same
                ' SysTime instance also show up in this TimeZoneInf.
                Me.standardDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property standardBias() As Integer
            Get
                Return Me.standardBiasField
            End Get
            Set
                Me.standardBiasField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property daylightDate() As SysTime
            Get
                Return Me.daylightDateField
            End Get
            Set
                ' Shares the reference just as standardDate does. Assigning one SysTime to both
                ' properties makes the two dates change together.
                Me.daylightDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property daylightBias() As Integer
            Get
                Return Me.daylightBiasField
            End Get
            Set
                Me.daylightBiasField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/meetings/")>  _
    Public Class SysTime
        
        ''' <summary>
        ''' Every field is a UShort, covering 0 to 65535 and serialized as xs:unsignedShort. A new
        ''' SysTime has all fields at zero, and no field is checked against calendar limits, so a
        ''' month of 13 or an hour of 25 is stored and sent unchanged.
        ''' </summary>
        Private yearField As UShort
        
        Private monthField As UShort
        
        ''' <summary>
        ''' Stored separately from year, month and day. No code here derives it from the date or
        ''' checks it against the date, so the caller must keep it consistent.
        ''' </summary>
        Private dayOfWeekField As UShort
        
        Private dayField As UShort
        
        Private hourField As UShort
        
        Private minuteField As UShort
        
        Private secondField As UShort
        
        ''' <summary>
        ''' A UShort like the other fields, so values above 999 are accepted as well.
        ''' </summary>
        Private millisecondsField As UShort
        
        '''<remarks/>
        Public Property year() As UShort
            Get
                Return Me.yearField
            End Get
            Set
                Me.yearField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property month() As UShort
            Get
                Return Me.monthField
            End Get
            Set
                ' Like every setter in SysTime, this assigns the value directly without range
                ' checks or normalisation. For example, month 0 with day 31 stays exactly as
                ' given.
                Me.monthField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property dayOfWeek() As UShort
            Get
                Return Me.dayOfWeekField
            End Get
            Set
                Me.dayOfWeekField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property day() As UShort
            Get
                Return Me.dayField
            End Get
            Set
                Me.dayField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property hour() As UShort
            Get
                Return Me.hourField
            End Get
            Set
                Me.hourField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property minute() As UShort
            Get
                Return Me.minuteField
            End Get
            Set
                Me.minuteField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property second() As UShort
            Get
                Return Me.secondField
            End Get
            Set
                Me.secondField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property milliseconds() As UShort
            Get
                Return Me.millisecondsField
            End Get
            Set
                Me.millisecondsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateWorkspaceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw results array captured when the call completes. Only Result reads it, and
        ''' only its first element.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in this assembly can build these arguments. The base
        ''' constructor keeps exception, cancelled and userState, which back Error, Cancelled and
        ''' UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference itself, so Result sees whatever the array holds at the
            ' moment it is read.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Throws before any result is touched. It raises a TargetInvocationException
                ' wrapping Error when the call failed, or an InvalidOperationException when the
                ' call was cancelled, so only a successful, uncancelled call reaches the next
                ' line.
                Me.RaiseExceptionIfNecessary
                ' Reads element 0 only. An empty array raises IndexOutOfRangeException, a
                ' non-XmlNode element raises InvalidCastException, and a Nothing element comes
                ' back as Nothing.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetMeetingWorkspacesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-slot layout as CreateWorkspaceCompletedEventArgs. Any further elements in
        ''' the array are ignored.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference unchanged, with no null check, so a Nothing array only
            ' fails later when Result indexes it.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Uses the same checks as CreateWorkspaceCompletedEventArgs.Result, so reading
                ' Result in a handler for a failed or cancelled call throws rather than returning
                ' Nothing. Test e.Error and e.Cancelled first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddMeetingFromICalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stored as-is, like the other event-argument classes.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Raises the stored error or the cancellation before the cast, so a handler never
                ' receives a partial XmlNode from a failed call.
                Me.RaiseExceptionIfNecessary
                ' Casts without checking the type, so an element of any other type fails here with
                ' InvalidCastException rather than returning Nothing.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AddMeetingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Nothing is copied or validated at construction. All checking is deferred to Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Reading Result several times repeats the error check each time, and for a
                ' successful call it returns the same XmlNode instance each time.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateMeetingFromICalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' As in the other classes, the results array and the base-class state are set once
            ' here and never changed afterwards.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Any exception raised here carries the original failure in InnerException when
                ' Error is set.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetMeetingsInformationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Backs Result only. UserState, Error and Cancelled come from the base class, not from
        ''' this array.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference without copying it or checking its length.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Xml.XmlNode
            Get
                ' Follows the same order as every Result getter in this file, with the state check
                ' first and the cast second. Reversing them would hide errors behind cast or index
                ' exceptions.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 cast to XmlNode, so a caller needing more detail must walk its
                ' child nodes itself.
                Return CType(Me.results(0),System.Xml.XmlNode)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AddMeetingCompletedEventHandler(ByVal sender As Object, ByVal e As AddMeetingCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub AddMeetingFromICalCompletedEventHandler(ByVal sender As Object, ByVal e As AddMeetingFromICalCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/meetings/")>  _
    Public Enum AttendeeResponse
        
        '''<remarks/>
        responseAccepted
        
        '''<remarks/>
        responseTentative
        
        '''<remarks/>
        responseDeclined
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub CreateWorkspaceCompletedEventHandler(ByVal sender As Object, ByVal e As CreateWorkspaceCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub DeleteWorkspaceCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetMeetingWorkspacesCompletedEventHandler(ByVal sender As Object, ByVal e As GetMeetingWorkspacesCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub GetMeetingsInformationCompletedEventHandler(ByVal sender As Object, ByVal e As GetMeetingsInformationCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub RemoveMeetingCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub RestoreMeetingCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SetAttendeeResponseCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub SetWorkspaceTitleCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub UpdateMeetingCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub UpdateMeetingFromICalCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateMeetingFromICalCompletedEventArgs)
    
End Namespace
