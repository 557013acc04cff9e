' Plain mutable record of one formula's name, integer tallies, a position and a parameter list;
' each property reads and writes only its own backing field, with no checks or links between them.
Namespace Pelvera.Dockit.AllList.UIManagement
Public Class FormulaStructure


    Private _position As Integer = 0
    Private _comma As Integer = 0
    Private _quotes As Integer = 0
    ''' <summary>
    ''' Starts as Nothing, unlike the integer fields, which start at zero, so a list must be
    ''' assigned through Parameter before items can be added.
    ''' </summary>
    Private _parameter As List(Of String)
    Private _openParenthesis As Integer = 0
    Private _closeParenthesis As Integer = 0
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so a fresh instance never returns Nothing
    ''' from FormulaName.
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
    ''' <summary>
    ''' OpenParenthesis and CloseParenthesis are independent, so any balance between them is kept by
    ''' the caller.
    ''' </summary>
    Public Property OpenParenthesis() As Integer
        Get
            Return _openParenthesis
        End Get
        Set(ByVal value As Integer)
            _openParenthesis = value
        End Set
    End Property
    Public Property CloseParenthesis() As Integer
        Get
            Return _closeParenthesis
        End Get
        Set(ByVal value As Integer)
            _closeParenthesis = value
        End Set
    End Property
    Public Property Comma() As Integer
        Get
            Return _comma
        End Get
        Set(ByVal value As Integer)
            _comma = value
        End Set
    End Property
    Public Property Quotes() As Integer
        Get
            Return _quotes
        End Get
        Set(ByVal value As Integer)
            _quotes = value
        End Set
    End Property
    ''' <summary>
    ''' Any integer is accepted, including negative values, and nothing ties it to the length of
    ''' FormulaName.
    ''' </summary>
    Public Property Position() As Integer
        Get
            Return _position
        End Get
        Set(ByVal value As Integer)
            _position = value
        End Set
    End Property
    ''' <summary>
    ''' Returns and stores the same list reference, so changes made through the returned list show
    ''' up here.
    ''' </summary>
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
