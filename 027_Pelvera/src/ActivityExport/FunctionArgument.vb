' Holds the state for one formula call: its name, five integer counters or positions, and a list
' of parameter strings, all exposed as read-write properties with no checks or logic between them.
Namespace ActivityExport
Public Class FunctionArgument
    ''' <summary>
    ''' Every integer field starts at zero, and each setter accepts any Int32, negatives included,
    ''' without validation.
    ''' </summary>
    Private _position As Int32 = 0
    Private _comma As Int32 = 0
    Private _quotes As Int32 = 0

    ''' <summary>
    ''' Not initialized, so Parameter returns Nothing until a caller assigns a list; the getter
    ''' hands back this same list object, so changes made through it are seen by everyone holding
    ''' it.
    ''' </summary>
    Private _parameter As List(Of String)

    Private _openParenthesis As Int32 = 0
    Private _closeParenthesis As Int32 = 0

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so FormulaName can be read safely before it
    ''' is ever set.
    ''' </summary>
    Private _formulaName As String = String.Empty

    Public Property FormulaName() As String
        Get
            Return _formulaName
        End Get
        Set(ByVal value As String)
            _formulaName = value
        End Set
    End Property


    Public Property OpenParenthesis() As Int32
        Get
            Return _openParenthesis
        End Get
        Set(ByVal value As Int32)
            _openParenthesis = value
        End Set
    End Property

    Public Property CloseParenthesis() As Int32
        Get
            Return _closeParenthesis
        End Get
        Set(ByVal value As Int32)
            _closeParenthesis = value
        End Set
    End Property

    Public Property Comma() As Int32
        Get
            Return _comma
        End Get
        Set(ByVal value As Int32)
            _comma = value
        End Set
    End Property
    Public Property Quotes() As Int32
        Get
            Return _quotes
        End Get
        Set(ByVal value As Int32)
            _quotes = value
        End Set
    End Property
    Public Property Position() As Int32
        Get
            Return _position
        End Get
        Set(ByVal value As Int32)
            _position = value
        End Set
    End Property
    Public Property Parameter() As List(Of String)
        Get
            Return _parameter
        End Get
        Set(ByVal value As List(Of String))
            _parameter = value
        End Set
    End Property
End Class
End Namespace
