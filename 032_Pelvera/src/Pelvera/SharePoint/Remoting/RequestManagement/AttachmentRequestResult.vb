Namespace Pelvera.SharePoint.Remoting.RequestManagement

    ''' <summary>
    ''' Represents the class which indicates the attachment information of the list item.
    ''' </summary>
    Public Class AttachmentRequestResult
        Inherits RequestResult

        Private _attachmentUrl As String

        ''' <summary>
        ''' The URL is stored exactly as passed, with no check or change. This is a single-object
        ''' result, not a collection.
        ''' </summary>
        Friend Sub New(ByVal attachmentUrl As String)
            MyBase.New(RequestResultType.ObjectItem)
            _attachmentUrl = attachmentUrl
        End Sub

        ''' <summary>
        ''' Gets the attachment URL.
        ''' </summary>
        Public ReadOnly Property AttachmentUrl() As String
            Get
                Return _attachmentUrl
            End Get
        End Property

    End Class

End Namespace
