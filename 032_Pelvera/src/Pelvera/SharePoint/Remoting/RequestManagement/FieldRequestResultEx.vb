Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>
    ''' Represents the class which is used to retrieve extended document field information.
    ''' </summary>
    Public Class FieldRequestResultEx
        Inherits RequestResult

        ''' <summary>
        ''' Both nodes stay Nothing until a constructor sets them. The list node is set only by the
        ''' two-argument constructor.
        ''' </summary>
        Private _fieldNode As System.Xml.XmlElement = Nothing
        Private _listNode As System.Xml.XmlElement = Nothing

        ''' <summary>
        ''' With this constructor ContainingListNode returns Nothing, so callers must check for it
        ''' before using the containing list.
        ''' </summary>
        Friend Sub New(ByVal fieldNode As System.Xml.XmlElement)
            MyBase.New(RequestResultType.ObjectItem)
            _fieldNode = fieldNode
        End Sub

        Friend Sub New(ByVal fieldNode As System.Xml.XmlElement, ByVal listNode As System.Xml.XmlElement)
            MyBase.New(RequestResultType.ObjectItem)
            _fieldNode = fieldNode
            _listNode = listNode
        End Sub

        ''' <summary>
        ''' Gets the field node.
        ''' </summary>
        Public ReadOnly Property FieldNode() As System.Xml.XmlElement
            Get
                Return _fieldNode
            End Get
        End Property

        ''' <summary>
        ''' Gets the list node that contains the current field node.
        ''' </summary>
        Public ReadOnly Property ContainingListNode() As System.Xml.XmlElement
            Get
                Return _listNode
            End Get
        End Property

    End Class

End Namespace
