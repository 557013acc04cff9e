Imports System.ComponentModel
Imports Pelvera.SharePoint.Remoting.UI.Utilities

Namespace Pelvera.SharePoint.Remoting.UI

	''' <summary>
	''' Represents the menu for the SPView.
	''' </summary>
	Public Class SPViewMenu
	Inherits ToolStripMenuItem

#Region "Private members"
		''' <summary>
		''' The wrapped view; every public property reads through to it.
		''' </summary>
		Private _View As SPView
#End Region

#Region "Constructor"

		''' <summary>
		''' Initializes a new instance of SPViewMenu.
		''' </summary>
		''' <param name="view">The SharePoint view</param>
		''' <param name="eventHandler">The EventHandler added to the menu item</param>
		Public Sub New(ByVal view As SPView, ByVal eventHandler As EventHandler)
			' The view title becomes the menu text, with no image, and the handler is attached to
			' Click.
			MyBase.New(view.Title, Nothing, eventHandler)
			Me._View = view
			' The check mark shows the default view. It is set only here, so it does not follow
			' later changes to the view.
			Me.Checked = view.IsDefaultView
		End Sub

#End Region

#Region "Public Properties"

		''' <summary>
		''' Gets the ID of the view.
		''' </summary>
		''' <returns>ID</returns>
		Public ReadOnly Property ViewID() As Guid
			Get
				Return Me._View.ID
			End Get
		End Property

		''' <summary>
		''' Gets the view's query.
		''' </summary>
		''' <returns>SPQuery</returns>
		Public ReadOnly Property ViewQuery() As SPQuery
			Get
				Return Me._View.Query
			End Get
		End Property

		''' <summary>
		''' Gets whether the view is a recursive view.
		''' </summary>
		''' <returns>True if it's recursive view which displays all items, false otherwise.</returns>
		Public ReadOnly Property IsRecursiveAll() As Boolean
			Get
				Return Me._View.IsRecursiveAll
			End Get
		End Property

#End Region

End Class
End Namespace
