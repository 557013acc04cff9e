' Collects folder-import choices: the OK handler maps the checked options into the FolderTraversal
' and CreateRootFolder properties and closes the dialog with an OK result, so both stay empty
' unless OK was clicked. The Boolean constructor enables or disables all options and the OK button
' together.
Namespace ActivityExport
Partial Public Class FolderImportDialog
    Inherits System.Windows.Forms.Form

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' The first checked option wins, and with none of these four checked, DonotImport is
        ' stored.
        If ImportFullStructureOption.Checked Then
            FolderTraversal = TraversalOption.AllItemsAndFolders
        ElseIf IgnoreStructureOption.Checked Then
            FolderTraversal = TraversalOption.AllItems
        ElseIf ImportSubFoldersOnlyOption.Checked Then
            FolderTraversal = TraversalOption.AllFolders
        ElseIf ImportTopLevelOnlyOption.Checked Then
            FolderTraversal = TraversalOption.TopLevelItems
        Else
            FolderTraversal = TraversalOption.DonotImport
        End If
        ' Any state other than the yes option being checked yields No.
        If YesToCreateOption.Checked Then
            CreateRootFolder = "Yes"
        Else
            CreateRootFolder = "No"
        End If
        ' Setting DialogResult closes a modally shown form and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Public Enum TraversalOption
        AllItemsAndFolders
        AllItems
        AllFolders
        TopLevelItems
        DonotImport
    End Enum

    Public Property FolderTraversal() As String = String.Empty
    Public Property CreateRootFolder() As String = String.Empty
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal allowTraversal As Boolean)
        ' The designer controls must exist before SetTraversalOptions touches them.
        MyClass.New()
        SetTraversalOptions(allowTraversal)
    End Sub
    Private Sub SetTraversalOptions(ByVal allowTraversal As Boolean)
        ImportFullStructureOption.Enabled = allowTraversal
        IgnoreStructureOption.Enabled = allowTraversal
        ImportSubFoldersOnlyOption.Enabled = allowTraversal
        ImportTopLevelOnlyOption.Enabled = allowTraversal
        DoNotImportFolderContentOption.Enabled = allowTraversal
        OkButton.Enabled = allowTraversal
        topfolderPanel.Enabled = allowTraversal
    End Sub
End Class
End Namespace
