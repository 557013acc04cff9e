' Event argument classes here carry a copied selection list or a node with a copied child list,
' and a list view item is built from a key object.
Namespace App.Lists
Public Class SelectionChangedArgs
    Inherits System.EventArgs
    Friend SelectedItems As System.Collections.ArrayList
    Public Sub New()
        SelectedItems = New System.Collections.ArrayList()
    End Sub
    Public WriteOnly Property Selection() As System.Collections.ArrayList
        Set(ByVal Value As System.Collections.ArrayList)
            ' Clone makes a shallow copy, so later changes to the caller's list leave this one
            ' alone while the elements stay shared; a Nothing value throws.
            SelectedItems = CType(Value.Clone(), System.Collections.ArrayList)
        End Set
    End Property
End Class

Public Class NodeEventArgs
    Inherits System.EventArgs
    Private nodeValue As ResourceLinkRewriter
    Friend Children As System.Collections.ArrayList

    Public Sub New(ByVal targetNode As ResourceLinkRewriter)
        Children = New System.Collections.ArrayList()
        nodeValue = targetNode
    End Sub
    Public WriteOnly Property ChildNodes() As System.Collections.ArrayList
        Set(ByVal Value As System.Collections.ArrayList)
            Children = CType(Value.Clone(), System.Collections.ArrayList)
        End Set
    End Property
    Public ReadOnly Property Node() As ResourceLinkRewriter
        Get
            Return nodeValue
        End Get
    End Property
End Class
End Namespace
Namespace App.Lists

Public Class ListItem2
    Inherits System.Windows.Forms.ListViewItem


    Public Sub New(ByVal key As ItemKey)
        MyBase.New(key.Text)
        Me.ImageIndex = key.ImageIndex
        ' Keeping the key in Tag lets code that holds only the list item get its key back.
        Me.Tag = key
    End Sub

End Class
End Namespace
