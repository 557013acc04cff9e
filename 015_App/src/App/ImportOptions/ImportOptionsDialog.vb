' A Windows Forms dialog that records which folder-traversal choice the user picks for an import.
' When OK is clicked, OnOk stores a string-table value for the checked option, which callers read
' back through FolderTraversal. The flag constructor can disable every choice and the OK button.
Namespace App.ImportOptions
Public Class ImportOptionsDialog

    Enum TraversalOption
        AllItemsAndFolders
        AllItems
        AllFolders
        TopLevelItems
    End Enum

    ''' <summary>
    ''' Options are tested in order, and the first checked one wins. If none is checked, the stored
    ''' value is left unchanged. Setting DialogResult closes the form when it was shown with
    ''' ShowDialog.
    ''' </summary>
    Private Sub OnOk(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        If ImportFullStructureOption.Checked Then
            mTraversalOption = App.Strings.StringTable.DecodeAt48654Len42()
        ElseIf IgnoreStructureOption.Checked Then
            mTraversalOption = App.Strings.StringTable.DecodeAt47876Len28()
        ElseIf ImportSubFoldersOnlyOption.Checked Then
            mTraversalOption = App.Strings.StringTable.DecodeAt4510Len32()
        ElseIf ImportTopLevelOnlyOption.Checked Then
            mTraversalOption = App.Strings.StringTable.DecodeAt46608Len30()
        End If

        Me.DialogResult = DialogResult.OK
    End Sub
    ''' <summary>
    ''' Stays empty until OK is clicked with an option checked, or until a caller assigns
    ''' FolderTraversal.
    ''' </summary>
    Private mTraversalOption As String = String.Empty
    Public Property FolderTraversal() As String
        Get
            Return mTraversalOption
        End Get
        Set(ByVal value As String)
            mTraversalOption = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Passing False disables the options and OK, so OnOk cannot run from that button.
    ''' </summary>
    Public Sub New(ByVal mustEnableOptions As Boolean)
        InitializeComponent()

        Me.SetStatus(mustEnableOptions)
    End Sub

    Private Sub SetStatus(ByVal mustEnableOptions As Boolean)
        Me.ImportFullStructureOption.Enabled = mustEnableOptions
        Me.IgnoreStructureOption.Enabled = mustEnableOptions
        Me.ImportSubFoldersOnlyOption.Enabled = mustEnableOptions
        Me.ImportTopLevelOnlyOption.Enabled = mustEnableOptions
        Me.OkButton.Enabled = mustEnableOptions
        Me.BannerLabel.Enabled = mustEnableOptions
    End Sub
End Class
End Namespace
