' A modal dialog that asks how folder contents should be imported and whether a root folder should
' be created, and returns both answers as strings. Clicking OK turns the checked options into
' resource strings, stores them in FolderTraversal and CreateRootFolder, and closes the dialog
' with OK. Close ends it with Cancel and leaves both values unchanged. Callers should read the
' properties only after ShowDialog returns OK.
Namespace Pelvera.Dockit.UIManagement
Public Class FolderTraversalDialog
    ''' <summary>
    ''' Stays empty until OK is clicked or the setter is called.
    ''' </summary>
    Private _folderTraversal As String = String.Empty
    Private _rootfolder As String = String.Empty

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' The options are tested in order and the first checked one wins.
        If ImportFullStructureOption.Checked Then
            _folderTraversal = My.Resources.FullFolderStructure
        ElseIf IgnoreStructureOption.Checked Then
            _folderTraversal = My.Resources.ItemsOnly
        ElseIf ImportSubFoldersOnlyOption.Checked Then
            _folderTraversal = My.Resources.FoldersOnly
        ElseIf ImportTopLevelOnlyOption.Checked Then
            _folderTraversal = My.Resources.TopLevelItemsAndSubFolders
        Else
            ' Reached when none of the four is checked, for example when
            ' DoNotImportFolderContentOption is selected.
            _folderTraversal = My.Resources.NoFolderTraversal
        End If
        If YesToCreateOption.Checked Then
            _rootfolder = Global.My.Resources.DialogStrings.Yes_Text
        Else
            _rootfolder = Global.My.Resources.DialogStrings.No_Text
        End If
        Me.DialogResult = DialogResult.OK
    End Sub


    Public Property FolderTraversal() As String
        Get
            Return _folderTraversal
        End Get
        Set(ByVal value As String)
            _folderTraversal = value
        End Set
    End Property

    ''' <summary>
    ''' 'it gives need of creating root and Y or N
    ''' </summary>
    ''' <returns></returns>
    Public Property CreateRootFolder() As String
        Get
            Return _rootfolder
        End Get
        Set(ByVal value As String)
            _rootfolder = value
        End Set
    End Property

    Public Enum TraversalOption
        AllItemsAndFolders
        AllItems
        AllFolders
        TopLevelItems
        DonotImport
    End Enum

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Passing False disables every option and OK, so the user can only close with Cancel.
    ''' </summary>
    Public Sub New(ByVal enableOptions As Boolean)
        ' Runs InitializeComponent first so the controls exist before they are enabled or
        ' disabled.
        Me.New()
        EnableFolderTraversalOptions(enableOptions)
    End Sub
    Private Sub EnableFolderTraversalOptions(ByVal enableOptions As Boolean)
        Me.ImportFullStructureOption.Enabled = enableOptions
        Me.IgnoreStructureOption.Enabled = enableOptions
        Me.ImportSubFoldersOnlyOption.Enabled = enableOptions
        Me.ImportTopLevelOnlyOption.Enabled = enableOptions
        Me.DoNotImportFolderContentOption.Enabled = enableOptions
        Me.OkButton.Enabled = enableOptions
        Me.topfolderPanel.Enabled = enableOptions
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
