' Provides custom XPath functions that an XSLT stylesheet can call, through IXsltContextFunction.
' The base class holds each function's argument count limits, argument types and return type,
' which the XSLT engine reads; it also has shared helpers that turn XPath argument values into
' strings. Each subclass picks its behavior from the name given to its constructor. One subclass
' sends a string comparison to a method found by reflection and caches that method in a base
' field; the other does case-insensitive equality and prefix tests using the invariant culture.
Imports System.Xml.Xsl
Imports System.Reflection
Imports System.Xml.XPath
Imports System.Globalization

Namespace XPathFunctions
    ''' <summary>
    ''' Supports extended xsl functions to execute from stylesheet.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class XsltFunctionBase
        Implements IXsltContextFunction
        Protected _argTypes As XPathResultType()
        Protected _returnType As XPathResultType
        Protected _functionName As String
        Protected _minArgs As Integer
        Protected _maxArgs As Integer
        ''' <summary>
        ''' Filled on the first string-compare call and reused by later calls on the same instance.
        ''' </summary>
        Protected _cachedMethodInfo As MethodInfo

        Public ReadOnly Property Minargs As Integer Implements IXsltContextFunction.Minargs
            Get
                Return Me._minArgs
            End Get
        End Property

        Public ReadOnly Property Maxargs As Integer Implements IXsltContextFunction.Maxargs
            Get
                Return Me._maxArgs
            End Get
        End Property

        Public ReadOnly Property ArgTypes As XPathResultType() Implements IXsltContextFunction.ArgTypes
            Get
                Return Me._argTypes
            End Get
        End Property

        Public ReadOnly Property ReturnType As XPathResultType Implements IXsltContextFunction.ReturnType
            Get
                Return Me._returnType
            End Get
        End Property

        Public Sub New(ByVal name As String, ByVal minArgs As Integer, ByVal maxArgs As Integer, ByVal argTypes As XPathResultType(), ByVal returnType As XPathResultType)
            Me._functionName = name
            Me._minArgs = minArgs
            Me._maxArgs = maxArgs
            Me._argTypes = argTypes
            Me._returnType = returnType
        End Sub

        ''' <summary>
        ''' The base version does nothing and returns Nothing; subclasses override it to act on
        ''' their stored function name.
        ''' </summary>
        Public Overridable Function Invoke(ByVal xsltContext As XsltContext, ByVal args As Object(), ByVal docContext As XPathNavigator) As Object Implements IXsltContextFunction.Invoke
            Return Nothing
        End Function

        ''' <summary>
        ''' Node-set arguments are read through NodeIteratorToString; strings, numbers, booleans and
        ''' other values go through ObjectToString.
        ''' </summary>
        Protected Friend Shared Function ConvertArgToString(ByVal e As Object) As String
            Dim nodeIterator As XPathNodeIterator = TryCast(e, XPathNodeIterator)
            If nodeIterator IsNot Nothing Then
                Return XsltFunctionBase.NodeIteratorToString(nodeIterator)
            End If
            Return XsltFunctionBase.ObjectToString(e)
        End Function

        ''' <summary>
        ''' Only the first node's string value is used, and an empty node set gives an empty string.
        ''' MoveNext moves the iterator forward, so calling this again on the same iterator reads
        ''' the next node.
        ''' </summary>
        Protected Friend Shared Function NodeIteratorToString(ByVal e As XPathNodeIterator) As String
            If e.MoveNext() Then
                Return e.Current.Value
            End If
            Return String.Empty
        End Function

        Protected Friend Shared Function ObjectToString(ByVal e As Object) As String
            Dim s As String = TryCast(e, String)
            If Not s Is Nothing Then
                Return s
            End If
            If TypeOf e Is Double Then
                Dim num As Double = CDbl(e)
                ' The "R" round-trip format with invariant info keeps full precision and always
                ' uses a period, so 0.1 gives "0.1" under any current culture.
                Return num.ToString("R", NumberFormatInfo.InvariantInfo)
            End If
            If TypeOf e Is Boolean Then
                ' Gives lowercase XPath-style literals instead of Boolean.ToString's
                ' "True"/"False".
                Return If(CBool(e), "true", "false")
            End If
            ' Any other type is formatted with the invariant culture.
            Return Convert.ToString(e, NumberFormatInfo.InvariantInfo)
        End Function
    End Class

    Friend Class StringCompareFunction
        Inherits XsltFunctionBase

        Public Sub New(ByVal name As String)
            ' Takes two to four string arguments and declares a number result.
            MyBase.New(name, 2, 4, New XPathResultType() {XPathResultType.String, XPathResultType.String, XPathResultType.String, XPathResultType.String}, XPathResultType.Number)
        End Sub

        Public Overrides Function Invoke(ByVal xsltContext As XsltContext, ByVal args As Object(), ByVal docContext As XPathNavigator) As Object
            If MyBase._functionName = "string-compare" Then
                If MyBase._cachedMethodInfo Is Nothing Then
                    MyBase._cachedMethodInfo = GetType(System.Xml.Xsl.Runtime.XsltFunctions).GetMethod("MSStringCompare")
                End If
                ' The array is sized from _maxArgs (4), so the reflected method always gets four
                ' values; a two-argument call such as ("a","b") becomes {"a","b","",""}.
                Dim array As Object() = New Object(MyBase._maxArgs - 1) {}
                array(0) = XsltFunctionBase.ConvertArgToString(args(0))
                array(1) = XsltFunctionBase.ConvertArgToString(args(1))
                ' The optional third and fourth arguments default to an empty string when the
                ' stylesheet omits them.
                array(2) = If(args.Length > 2, XsltFunctionBase.ConvertArgToString(args(2)), String.Empty)
                array(3) = If(args.Length > 3, XsltFunctionBase.ConvertArgToString(args(3)), String.Empty)
                ' The target is Nothing because the reflected method is called as a shared method.
                Return MyBase._cachedMethodInfo.Invoke(Nothing, array)
            End If
            ' Any other name returns Nothing.
            Return Nothing
        End Function
    End Class

    Friend Class StringMatchFunctions
        Inherits XsltFunctionBase

        Public Sub New(ByVal name As String)
            ' Takes exactly two string arguments and declares a boolean result.
            MyBase.New(name, 2, 2, New XPathResultType() {XPathResultType.String, XPathResultType.String}, XPathResultType.Boolean)
        End Sub

        Public Overrides Function Invoke(ByVal xsltContext As XsltContext, ByVal args As Object(), ByVal docContext As XPathNavigator) As Object
            Select Case MyBase._functionName
                Case "string-equals-invariant-ignorecase"
                    Dim s As String = XsltFunctionBase.ConvertArgToString(args(0))
                    Dim b As String = XsltFunctionBase.ConvertArgToString(args(1))
                    ' For example, "ABC" and "abc" give True.
                    Return String.Equals(s, b, StringComparison.InvariantCultureIgnoreCase)
                Case "string-startswith-invariant-ignorecase"
                    Dim s As String = XsltFunctionBase.ConvertArgToString(args(0))
                    Dim b As String = XsltFunctionBase.ConvertArgToString(args(1))
                    ' For example, "Hello" with "he" gives True, and any string with "" gives
                    ' True.
                    Return s.StartsWith(b, StringComparison.InvariantCultureIgnoreCase)
            End Select
            ' A name that matches neither case gives Nothing.
            Return Nothing
        End Function
    End Class
End Namespace
