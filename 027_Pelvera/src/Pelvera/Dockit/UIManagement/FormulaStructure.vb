' Stores a formula name, a list of parameter strings and five plain integer values (position and
' counts of commas, quotes and open and close parentheses), with no logic linking them to each
' other.
Namespace Pelvera.Dockit.UIManagement
Public Class FormulaStructure
    ''' <summary>
    ''' Every integer field starts at zero.
    ''' </summary>
    Private _position As Integer = 0
    Private _comma As Integer = 0
    Private _quotes As Integer = 0
    ''' <summary>
    ''' Unlike the other fields, this one has no initializer, so Parameter returns Nothing until
    ''' something assigns a list.
    ''' </summary>
    Private _parameter As List(Of String)
    Private _openParenthesis As Integer = 0
    Private _closeParenthesis As Integer = 0
    ''' <summary>
    ''' Starts as an empty string rather than Nothing.
    ''' </summary>
    Private _formulaName As String = String.Empty
    Public Property FormulaName() As String
        Get
            Return _formulaName
        End Get
        Set(value As String)
            _formulaName = value
        End Set
    End Property
    ''' <summary>
    ''' The setters accept any integer, including negative values, and nothing checks open against
    ''' close counts.
    ''' </summary>
    Public Property OpenParenthesis As Integer
        Get
            Return _openParenthesis
        End Get
        Set(ByVal value As Integer)
            _openParenthesis = value
        End Set
    End Property
    Public Property CloseParenthesis As Integer
        Get
            Return _closeParenthesis
        End Get
        Set(ByVal value As Integer)
            _closeParenthesis = value
        End Set
    End Property
    Public Property Comma As Integer
        Get
            Return _comma
        End Get
        Set(ByVal value As Integer)
            _comma = value
        End Set
    End Property
    Public Property Quotes As Integer
        Get
            Return _quotes
        End Get
        Set(ByVal value As Integer)
            _quotes = value
        End Set
    End Property
    Public Property Position As Integer
        Get
            Return _position
        End Get
        Set(ByVal value As Integer)
            _position = value
        End Set
    End Property
    ''' <summary>
    ''' Getter and setter hand over the stored list reference itself, so changes made through it
    ''' also change this object.
    ''' </summary>
    Public Property Parameter As List(Of String)
        Get
            Return _parameter
        End Get
        Set(ByVal value As List(Of String))
            _parameter = value
        End Set
    End Property
End Class
End Namespace
