' Carries list data to event handlers: the view collection given at construction, plus the base
' type, list type number and URL that assembly code fills through Friend fields and handlers read
' through read-only properties. Write-only properties let a handler pick a sub-view ID, a
' recursion flag and a sub-view, which only assembly code can read back.
Namespace Pelvera.SharePoint.Remoting.UI
	Public Class ListChangeEventArgs
		Inherits EventArgs

		''' <summary>
		''' Guid.Empty and False mean no choice has been made until a handler sets ViewID or
		''' IsRecursiveAll.
		''' </summary>
		Friend SubViewID As Guid = Guid.Empty
		Friend Recurse As Boolean = False
		Friend CurrentSubView As SPListView

        Private _viewCollection As SPViewCollection
        Friend _baseType As SPBaseType
        Friend _listType As Integer
        Friend _listUrl As String

        Public ReadOnly Property Views() As SPViewCollection
			Get 
				Return Me._viewCollection
			End Get 
		End Property 

		Public WriteOnly Property ViewID() As Guid 
			Set	(ByVal value As Guid )
				SubViewID = value
			End Set 
		End Property

		Public WriteOnly Property IsRecursiveAll() As Boolean 
			Set	(ByVal value As Boolean ) 
				Recurse = value
			End Set 
		End Property

		Public WriteOnly Property SubView() As SPListView
			Set	(ByVal value As SPListView )
				Me.CurrentSubView = value
			End Set 
		End Property

        Public ReadOnly Property BaseType() As SPBaseType
            Get
                Return Me._baseType
            End Get
        End Property

        Public ReadOnly Property ListType() As Integer
            Get
                Return Me._listType
            End Get
        End Property

        Public ReadOnly Property ListUrl() As String
            Get
                Return Me._listUrl
            End Get
        End Property

		Friend Sub New(ByVal v As SPViewCollection)
			Me._viewCollection = v
		End Sub 
	End Class 
End Namespace
