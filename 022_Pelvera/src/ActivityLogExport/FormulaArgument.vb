' Holds a formula name, a list of parameter strings and integer counters for position, commas,
' quotes and open and close parentheses, all exposed through read-write properties with no checks
' or logic of their own.
Option Strict Off
Namespace ActivityLogExport
Public Class FormulaArgument
    ''' <summary>
    ''' Each integer counter starts at zero and changes only through its property setter; nothing in
    ''' this class increments them or checks them against each other.
    ''' </summary>
    Private m_Position As Integer = 0
    Private m_Comma As Integer = 0
    Private m_Quotes As Integer = 0
    ''' <summary>
    ''' Has no initializer, so it is Nothing until a list is assigned, and reading Parameter before
    ''' then returns Nothing rather than an empty list.
    ''' </summary>
    Private m_Parameter As List(Of String)
    Private m_OpenParenthesis As Integer = 0
    Private m_CloseParenthesis As Integer = 0
    Private m_FormulaName As String = String.Empty
    Public Property FormulaName() As String
        Get
            Return m_FormulaName
        End Get
        Set(ByVal value As String)
            m_FormulaName = value
        End Set
    End Property
    Public Property OpenParenthesis() As Integer
        Get
            Return m_OpenParenthesis
        End Get
        Set(ByVal value As Integer)
            m_OpenParenthesis = value
        End Set
    End Property
    Public Property CloseParenthesis() As Integer
        Get
            Return m_CloseParenthesis
        End Get
        Set(ByVal value As Integer)
            m_CloseParenthesis = value
        End Set
    End Property
    Public Property Comma() As Integer
        Get
            Return m_Comma
        End Get
        Set(ByVal value As Integer)
            m_Comma = value
        End Set
    End Property

    Public Property Quotes() As Integer
        Get
            Return m_Quotes
        End Get
        Set(ByVal value As Integer)
            m_Quotes = value
        End Set
    End Property
    Public Property Position() As Integer
        Get
            Return m_Position
        End Get
        Set(ByVal value As Integer)
            m_Position = value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the list reference it is given, so later changes the caller makes to that
    ''' list show through this property.
    ''' </summary>
    Public Property Parameter() As List(Of String)
        Get
            Return m_Parameter
        End Get
        Set(ByVal value As List(Of String))
            m_Parameter = value
        End Set
    End Property
End Class
End Namespace
