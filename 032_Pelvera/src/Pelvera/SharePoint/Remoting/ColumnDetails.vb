#Region "Imports."

Imports System.Xml

#End Region

Namespace Pelvera.SharePoint.Remoting

    ''' <summary>
    '''  Column Details.
    ''' </summary>
    Public Class ColumnDetails

#Region "Declarations"

        ''' <summary>
        ''' Column details schema object.
        ''' </summary>
        Public Schema As XmlElement

        ''' <summary>
        ''' Default View of the Column.
        ''' </summary>
        Public DefaultView As String

        ''' <summary>
        ''' Content Type of the Column.
        ''' </summary>
        Public ContentType As String

#End Region ' End of Declarations.

#Region "Constructors"

        ''' <summary>
        ''' Leaves all three fields Nothing, so set Schema before reading from it.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Keeps a reference to the element, which stays tied to its owning XmlDocument, so edits
        ''' through either are shared.
        ''' </summary>
        Public Sub New(schema As XmlElement, defaultView As String, contentType As String)
            Me.Schema = schema
            Me.DefaultView = defaultView
            Me.ContentType = contentType
        End Sub

#End Region ' End of Constructors.

    End Class ' End of Class.

End Namespace ' End of Namespace.
