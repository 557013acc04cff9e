' Exposes an XPath extension function that, when called as "text", converts its arguments to
' strings, finds a static Text method on XsltFunctions by reflection and calls it; any other name
' returns Nothing.
Option Explicit On
Option Strict On

#Region "DataSources"

Imports System

#Region "MsXsltText"

Namespace Pelvera.Windows.Application.Data
Class MsXsltText
    Inherits XsltContextFunctionBase
    Sub New(ByVal name As String)
        ' Declares two required and two optional arguments, all string-typed, and reports a number
        ' result to the XPath engine.
        MyBase.New(name, 2, 4, New XPath.XPathResultType() {XPath.XPathResultType.String, XPath.XPathResultType.String, XPath.XPathResultType.String, XPath.XPathResultType.String}, XPath.XPathResultType.Number)
    End Sub
    Public Overrides Function Invoke(ByVal xsltContext As Xsl.XsltContext, ByVal args() As Object, ByVal docContext As XPath.XPathNavigator) As Object
        Select Case name
            Case "text"
                ' The reflection lookup runs only while method is unset, so later calls reuse it.
                If method Is Nothing Then
                    method = GetType(Xsl.Runtime.XsltFunctions).GetMethod("Text")
                End If
                Dim targs(m_maxArgs - 1) As Object
                targs(0) = ConvertToString(args(0)) 'arg0 : text
                targs(1) = ConvertToString(args(1)) 'arg1 : format
                ' Omitted optional arguments become empty strings, so a two-argument call passes
                ' text, format, "" and "".
                targs(2) = If(args.Length <= 2, String.Empty, ConvertToString(args(2)))
                targs(3) = If(args.Length <= 3, String.Empty, ConvertToString(args(3)))

                Return method.Invoke(Nothing, targs)
            Case Else
                Return Nothing
        End Select
    End Function
End Class 'MsXsltText
End Namespace

#End Region

#End Region
