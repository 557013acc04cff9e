' Stores SPFolder items in a list tied to the folder given at construction, which Folder returns;
' only same-assembly code can create the collection or add to it.
Namespace Pelvera.SharePoint.Remoting
	Public Class SPFolderCollection
		Inherits CollectionBase
	Private parentFolder As SPFolder

	Friend Sub New(ByVal host As SPFolder)
		parentFolder = host
	End Sub

	Public ReadOnly Property Folder() As SPFolder
		Get
			Return parentFolder
		End Get
	End Property

	''' <summary>
	''' Returns the zero-based index the new entry gets from InnerList.Add.
	''' </summary>
	Friend Function Add(ByVal value As SPFolder) As Integer
		Return Me.InnerList.Add(value)
	End Function
	End Class

End Namespace
