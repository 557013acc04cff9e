' Event data tied to one list view collection, given once to the constructor. Item id, checked
' state and change kind are public write-only setters, and only code in the same assembly can read
' them, through the Friend fields. Base type, position and title work the other way: assembly code
' sets the Friend fields, and everyone else reads them through read-only properties.
Imports Pelvera.SharePoint.Remoting

Namespace App.Lists
Public Class ListItemEventArgs
    Inherits EventArgs
    Private _list As ViewCollection2
    Friend _itemGuid As Guid
    Friend _isChecked As Boolean
    Friend _changeKind As FilterListView
    Friend _baseType As SPBaseType
    Friend _position As Integer
    Friend _title As String
    ''' <summary>
    ''' Only item id and checked state are reset here; change kind, base type, position and title
    ''' keep their type defaults until assembly code assigns them.
    ''' </summary>
    Friend Sub New(ByVal viewCollection As ViewCollection2)
        _list = viewCollection
        _itemGuid = Guid.Empty
        _isChecked = False
    End Sub
    Public ReadOnly Property List() As ViewCollection2
        Get
            Return _list
        End Get
    End Property
    Public WriteOnly Property ItemId() As Guid
        Set(ByVal value As Guid)
            _itemGuid = value
        End Set
    End Property
    Public WriteOnly Property IsChecked() As Boolean
        Set(ByVal value As Boolean)
            _isChecked = value
        End Set
    End Property
    Public WriteOnly Property ChangeKind() As FilterListView
        Set(ByVal value As FilterListView)
            _changeKind = value
        End Set
    End Property
    Public ReadOnly Property BaseType() As SPBaseType
        Get
            Return _baseType
        End Get
    End Property
    Public ReadOnly Property Position() As Integer
        Get
            Return _position
        End Get
    End Property
    Public ReadOnly Property Title() As String
        Get
            Return _title
        End Get
    End Property
End Class
End Namespace
