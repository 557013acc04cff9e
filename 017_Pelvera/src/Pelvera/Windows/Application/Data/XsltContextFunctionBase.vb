' Provides custom functions that an XSLT context can call from XPath expressions. The base class
' stores the arity and argument and result types given to its constructor, and reports them
' through the interface properties. The subclass overrides Invoke and uses the stored name to
' choose between two case-insensitive string comparisons. Arguments are first turned into strings
' by the shared conversion helpers.
Imports System
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.Globalization

Namespace Pelvera.Windows.Application.Data

    Friend Class XsltContextFunctionBase
        Implements IXsltContextFunction
        ''' <summary>
        ''' ArgTypes returns this same array reference, so it is the exact array passed to the
        ''' constructor.
        ''' </summary>
        Protected m_argTypes As XPathResultType()
        Protected m_returnType As XPathResultType

        Public ReadOnly Property Minargs() As Integer Implements IXsltContextFunction.Minargs
            Get
                Return m_minArgs
            End Get
        End Property
        Protected m_minArgs As Integer


        Public ReadOnly Property Maxargs() As Integer Implements IXsltContextFunction.Maxargs
            Get
                Return m_maxArgs
            End Get
        End Property
        Protected m_maxArgs As Integer
        Public ReadOnly Property ArgTypes() As XPathResultType() Implements IXsltContextFunction.ArgTypes
            Get
                Return m_argTypes
            End Get
        End Property
        Public ReadOnly Property ReturnType() As XPathResultType Implements IXsltContextFunction.ReturnType
            Get
                Return m_returnType
            End Get
        End Property
        Protected name As String
        Protected method As System.Reflection.MethodInfo

        Public Sub New(ByVal name As String, ByVal minArgs As Integer, ByVal maxArgs As Integer, ByVal argTypes As XPathResultType(), ByVal returnType As XPathResultType)
            Me.name = name
            Me.m_minArgs = minArgs
            Me.m_maxArgs = maxArgs
            Me.m_argTypes = argTypes
            Me.m_returnType = returnType
        End Sub

        ''' <summary>
        ''' By default Invoke returns Nothing, and subclasses must override it to produce a value.
        ''' </summary>
        Public Overridable Function Invoke(ByVal xsltContext As XsltContext, ByVal args As Object(), ByVal docContext As XPathNavigator) As Object Implements IXsltContextFunction.Invoke
            Return Nothing
        End Function

        ' Converts 'argument' to a String using XPath-to-string convertion rules
        Protected Friend Shared Function ConvertToString(ByVal argument As Object) As String
            ' A node-set argument is checked before the generic conversion, because a node-set's
            ' string value comes from its nodes, not from the iterator object.
            Dim it As XPathNodeIterator = TryCast(argument, XPathNodeIterator)
            If it IsNot Nothing Then
                Return IteratorToString(it)
            End If
            Return ToXPathString(argument)
        End Function

        Protected Friend Shared Function IteratorToString(ByVal it As XPathNodeIterator) As String
            ' Only the first node the iterator yields is used, and reading it advances the
            ' iterator; an empty node-set gives an empty string.
            If it.MoveNext() Then
                Return it.Current.Value
            End If
            Return String.Empty
        End Function

        ' Converts  an object to a string
        Protected Friend Shared Function ToXPathString(ByVal value As Object) As String
            Dim s As String = TryCast(value, String)
            If s IsNot Nothing Then
                Return s
            End If
            If TypeOf value Is [Double] Then
                ' Invariant number info keeps the text of a double the same whatever the current
                ' culture is.
                Return (CDbl(value)).ToString(My.m.jj(), NumberFormatInfo.InvariantInfo)
            End If
            If TypeOf value Is [Boolean] Then
                Return If(CBool(value), My.m.jl(), My.m.jk())
            End If
            ' Any other value goes through Convert.ToString with invariant formatting, and Nothing
            ' becomes an empty string.
            Return Convert.[ToString](value, NumberFormatInfo.InvariantInfo)
        End Function
    End Class

    Friend Class XsltText
        Inherits XsltContextFunctionBase

        Public Sub New(ByVal name As String)
            ' Minargs and Maxargs are both 2, so callers must pass exactly two string arguments,
            ' and the result is Boolean.
            MyBase.New(name, 2, 2, New XPathResultType() {XPathResultType.[String], XPathResultType.[String]}, XPathResultType.[Boolean])
        End Sub

        Public Overrides Function Invoke(ByVal xsltContext As XsltContext, ByVal args As Object(), ByVal docContext As XPathNavigator) As Object
            Dim arg As String
            Dim strToSearch As String
            Dim subString As String

            ' The name given at construction decides which comparison runs.
            Select Case name
                Case My.m.jh()
                    arg = ConvertToString(args(0))
                    strToSearch = ConvertToString(args(1))
                    ' Comparison ignores case, so "ABC" and "abc" give True.
                    Return [String].Equals(arg, strToSearch, StringComparison.InvariantCultureIgnoreCase)
                Case My.m.ji()
                    ' start-with function                
                    strToSearch = ConvertToString(args(0))
                    subString = ConvertToString(args(1))
                    ' For example, "Hello World" with "hello" gives True, and an empty second
                    ' argument always gives True.
                    Return strToSearch.StartsWith(subString, StringComparison.InvariantCultureIgnoreCase)
            End Select

            ' A name that matches neither case returns Nothing instead of a Boolean.
            Return Nothing
        End Function

    End Class

End Namespace
