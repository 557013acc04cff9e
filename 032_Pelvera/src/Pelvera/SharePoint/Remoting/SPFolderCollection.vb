Namespace Pelvera.SharePoint.Remoting
    'Summary: Represents a collection of subfolders within a folder in a Microsoft SharePoint Foundation site.
    Public Class SPFolderCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Parent folder given at construction; this collection never changes it.
        ''' </summary>
        Private m_context As SPFolder

        Friend Sub New(context As SPFolder)
            MyBase.New()
            m_context = context
        End Sub

        'Summary: Gets the parent folder that contains the folders in this collection.
        Public ReadOnly Property Folder() As SPFolder
            Get
                Return m_context
            End Get
        End Property

        'Summary: Add the specified folder to this folder collection.
        '' <param name="folder">The subfolder to add to the collection.</param>
        Friend Function Add(folder As SPFolder) As Integer
            MyBase.InnerList.Add(folder)
            Return MyBase.InnerList.Count - 1
        End Function
    End Class
End Namespace
