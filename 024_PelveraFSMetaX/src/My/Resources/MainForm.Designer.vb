' Form texts and control names of MainForm, read through My.Resources.MainForm. The values
' are placeholders that equal their names (My/Resources/MainForm.resx).
Namespace My.Resources
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MainForm
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Pelvera.FSMetaX.My.Resources.MainForm", GetType(MainForm).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ADDButton() As String
            Get
                Return ResourceManager.GetString("ADDButton")
            End Get
        End Property

        Friend ReadOnly Property AboutToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("AboutToolStripMenuItem")
            End Get
        End Property

        Friend ReadOnly Property AddCustomPropertyButton() As String
            Get
                Return ResourceManager.GetString("AddCustomPropertyButton")
            End Get
        End Property

        Friend ReadOnly Property BrowseButton() As String
            Get
                Return ResourceManager.GetString("BrowseButton")
            End Get
        End Property

        Friend ReadOnly Property BrowseCmdButton() As String
            Get
                Return ResourceManager.GetString("BrowseCmdButton")
            End Get
        End Property

        Friend ReadOnly Property CloseButton() As String
            Get
                Return ResourceManager.GetString("CloseButton")
            End Get
        End Property

        Friend ReadOnly Property CustomPropertyNameTextBox() As String
            Get
                Return ResourceManager.GetString("CustomPropertyNameTextBox")
            End Get
        End Property

        Friend ReadOnly Property DefaultFont() As String
            Get
                Return ResourceManager.GetString("DefaultFont")
            End Get
        End Property

        Friend ReadOnly Property DetailsListView() As String
            Get
                Return ResourceManager.GetString("DetailsListView")
            End Get
        End Property

        Friend ReadOnly Property ExitToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("ExitToolStripMenuItem")
            End Get
        End Property

        Friend ReadOnly Property ExportListView() As String
            Get
                Return ResourceManager.GetString("ExportListView")
            End Get
        End Property

        Friend ReadOnly Property FileToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("FileToolStripMenuItem")
            End Get
        End Property

        Friend ReadOnly Property FileTypeComboBox() As String
            Get
                Return ResourceManager.GetString("FileTypeComboBox")
            End Get
        End Property

        Friend ReadOnly Property FileTypeLabel() As String
            Get
                Return ResourceManager.GetString("FileTypeLabel")
            End Get
        End Property

        Friend ReadOnly Property FolderBrowserDialog() As String
            Get
                Return ResourceManager.GetString("FolderBrowserDialog")
            End Get
        End Property

        Friend ReadOnly Property FolderNameLabel() As String
            Get
                Return ResourceManager.GetString("FolderNameLabel")
            End Get
        End Property

        Friend ReadOnly Property FolderNameTextBox() As String
            Get
                Return ResourceManager.GetString("FolderNameTextBox")
            End Get
        End Property

        Friend ReadOnly Property FoldersDataGridView() As String
            Get
                Return ResourceManager.GetString("FoldersDataGridView")
            End Get
        End Property

        Friend ReadOnly Property GenerateButton() As String
            Get
                Return ResourceManager.GetString("GenerateButton")
            End Get
        End Property

        Friend ReadOnly Property HelpToolStripMenuItem() As String
            Get
                Return ResourceManager.GetString("HelpToolStripMenuItem")
            End Get
        End Property

        Friend ReadOnly Property Label1() As String
            Get
                Return ResourceManager.GetString("Label1")
            End Get
        End Property

        Friend ReadOnly Property Label2() As String
            Get
                Return ResourceManager.GetString("Label2")
            End Get
        End Property

        Friend ReadOnly Property Label3() As String
            Get
                Return ResourceManager.GetString("Label3")
            End Get
        End Property

        Friend ReadOnly Property Label4() As String
            Get
                Return ResourceManager.GetString("Label4")
            End Get
        End Property

        Friend ReadOnly Property MOVEDOWNButton() As String
            Get
                Return ResourceManager.GetString("MOVEDOWNButton")
            End Get
        End Property

        Friend ReadOnly Property MOVEUPButton() As String
            Get
                Return ResourceManager.GetString("MOVEUPButton")
            End Get
        End Property

        Friend ReadOnly Property MainForm() As String
            Get
                Return ResourceManager.GetString("MainForm")
            End Get
        End Property

        Friend ReadOnly Property MainFormIcon() As String
            Get
                Return ResourceManager.GetString("MainFormIcon")
            End Get
        End Property

        Friend ReadOnly Property MetadataFileFormatCombobox() As String
            Get
                Return ResourceManager.GetString("MetadataFileFormatCombobox")
            End Get
        End Property

        Friend ReadOnly Property MetadataFileFormatLabel() As String
            Get
                Return ResourceManager.GetString("MetadataFileFormatLabel")
            End Get
        End Property

        Friend ReadOnly Property MetadataFileNameLabel() As String
            Get
                Return ResourceManager.GetString("MetadataFileNameLabel")
            End Get
        End Property

        Friend ReadOnly Property MetadataFileNameTextBox() As String
            Get
                Return ResourceManager.GetString("MetadataFileNameTextBox")
            End Get
        End Property

        Friend ReadOnly Property MetadataFolderPathLabel() As String
            Get
                Return ResourceManager.GetString("MetadataFolderPathLabel")
            End Get
        End Property

        Friend ReadOnly Property MetadataFolderPathTextBox() As String
            Get
                Return ResourceManager.GetString("MetadataFolderPathTextBox")
            End Get
        End Property

        Friend ReadOnly Property MoveLeftButton() As String
            Get
                Return ResourceManager.GetString("MoveLeftButton")
            End Get
        End Property

        Friend ReadOnly Property MoveRightButton() As String
            Get
                Return ResourceManager.GetString("MoveRightButton")
            End Get
        End Property

        Friend ReadOnly Property REMOVEButton() As String
            Get
                Return ResourceManager.GetString("REMOVEButton")
            End Get
        End Property

        Friend ReadOnly Property RemoveCustomPropertyButton() As String
            Get
                Return ResourceManager.GetString("RemoveCustomPropertyButton")
            End Get
        End Property

        Friend ReadOnly Property SheetNameLabel() As String
            Get
                Return ResourceManager.GetString("SheetNameLabel")
            End Get
        End Property

        Friend ReadOnly Property SheetNameTextBox() As String
            Get
                Return ResourceManager.GetString("SheetNameTextBox")
            End Get
        End Property

        Friend ReadOnly Property StandardMenuBar() As String
            Get
                Return ResourceManager.GetString("StandardMenuBar")
            End Get
        End Property

        Friend ReadOnly Property removeAllButton() As String
            Get
                Return ResourceManager.GetString("removeAllButton")
            End Get
        End Property
    End Module
End Namespace
