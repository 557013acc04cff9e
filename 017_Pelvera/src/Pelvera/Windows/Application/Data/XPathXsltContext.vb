Imports System.Xml
Imports System.Xml.Xsl
Imports System.Xml.XPath
Namespace Pelvera.Windows.Application.Data
''' <summary>
''' XPath context whose custom functions come only from the two namespace URIs below. Prefixes must
''' be mapped with AddNamespace first.
''' </summary>
Public Class XPathXsltContext
    Inherits XsltContext
    Public Sub New()
        MyBase.New()
    End Sub


    Public Overrides Function ResolveFunction(prefix As String, name As String, argTypes() As XPathResultType) As IXsltContextFunction

        Dim namespaceUriStr As String = Me.LookupNamespace(prefix)

        Select Case namespaceUriStr


            Case My.ErrorMessages.xsQuery

                Return New MsXsltText(name)

            Case My.ErrorMessages.sqlMappingSchema

                Return New XsltText(name)

        End Select

        ' Any other namespace, or an unbound prefix, resolves to no function.
        Return Nothing

    End Function

    ''' <summary>
    ''' XPath variables are never resolved by this context.
    ''' </summary>
    Public Overrides Function ResolveVariable(prefix As String, name As String) As IXsltContextVariable

        ' Resolve a variable 
        '''' This is a return code recommended in msdn for this method
        '''' Use the default implementation in the base class
        Return Nothing
    End Function


    ''' <summary>
    ''' Nodes from different documents compare as equal in document order.
    ''' </summary>
    Public Overrides Function CompareDocument(baseUri As String, nextBaseUri As String) As Integer

        '''' This is a return code recommended in msdn for this method
        '''' use the default view comparison implementation  
        Return 0
    End Function

    ''' <summary>
    ''' Together with Whitespace, whitespace-only text nodes are kept for every node.
    ''' </summary>
    Public Overrides Function PreserveWhitespace(node As XPathNavigator) As Boolean

        ' Preserve xml:space tags
        '''' This is a return code recommended in msdn for this method
        ''' Use the default implementation in the base class
        Return True
    End Function

    Public Overrides ReadOnly Property Whitespace() As Boolean
        Get

            Return True
        End Get
    End Property


End Class
End Namespace
