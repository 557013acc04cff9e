' A menu entry for one list view: the caption is the view's title, clicks go to the supplied
' handler, and the view's id and query are exposed to whoever handles the click.
Namespace App.Lists
Public Class ViewMenuItem
    Inherits ToolStripMenuItem
    Private _view As SiteManagement.ListView2

    Public Sub New(ByVal view As SiteManagement.ListView2, ByVal onClick As EventHandler)
        MyBase.New(view.Title, Nothing, onClick)
        _view = view
        ' The entry starts checked only for the list's default view.
        Me.Checked = view.IsDefault
    End Sub

    Public ReadOnly Property ViewId() As Guid
        Get
            Return _view.Id
        End Get
    End Property

    Public ReadOnly Property ViewQuery() As SiteManagement.ConnectionSettings
        Get
            Return _view.Query
        End Get
    End Property

    Public ReadOnly Property IsSelected() As Boolean
        Get
            Return Me.Checked
        End Get
    End Property
End Class
End Namespace
