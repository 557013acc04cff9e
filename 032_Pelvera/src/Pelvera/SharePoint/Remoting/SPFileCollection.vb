Namespace Pelvera.SharePoint.Remoting
    'Summary: Represents a collection of files in a folder or document library.
    Public Class SPFileCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Folder whose files this collection holds. Only code in this assembly can add files.
        ''' </summary>
        Private m_context As SPFolder

        Friend Sub New(context As SPFolder)
            MyBase.New()
            m_context = context
        End Sub

        Public ReadOnly Property Folder() As SPFolder
            Get
                Return m_context
            End Get
        End Property

        'Summary: Add the specified file to this file collection.
        Friend Function Add(file As SPFile) As Integer
            Return MyBase.InnerList.Add(file)
        End Function
    End Class
End Namespace
