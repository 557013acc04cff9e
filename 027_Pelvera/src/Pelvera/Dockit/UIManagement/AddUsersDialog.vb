' Edits a list of user names held one per line in a text box. The list is written into the box
' when the dialog is shown, then read back trimmed and without blank lines when OK is clicked.
Namespace Pelvera.Dockit.UIManagement
Public Class AddUsersDialog
    Private _usersList As New List(Of String)
    Public Property UsersList() As List(Of String)
        Get
            Return _usersList
        End Get
        Set(ByVal value As List(Of String))
            _usersList = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Cleared so the box's current lines replace the list instead of being added to it.
        _usersList.Clear()
        For Each str As String In txtdestination.Lines
            If Not String.IsNullOrEmpty(str.Trim()) Then
                _usersList.Add(str.Trim())
            End If
        Next
    End Sub

    Private Sub AddUsersDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Each pass assigns the whole list, so the box ends up with every entry once, and an empty
        ' list leaves the box unchanged.
        For Each str As String In _usersList
            Me.txtdestination.Lines = _usersList.ToArray
        Next
    End Sub

End Class
End Namespace
