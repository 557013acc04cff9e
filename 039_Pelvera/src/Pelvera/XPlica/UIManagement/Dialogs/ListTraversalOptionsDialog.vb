' A modal dialog where the user chooses how a folder or site structure is traversed and whether
' that choice applies to later items too. The constructor sets the form's title, banner and option
' texts from its flags. Callers preset properties such as FolderTraversalOption and ApplyAll
' before showing it. When the form is shown, Load copies those values into the radio buttons and
' check box. On OK, the checked radio button becomes a string token, stored in
' FolderTraversalOption and copied to TraversalOptions.
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class ListTraversalOptionsDialog

    ''' <summary>
    ''' Holds one of four tokens ("FullStructure", "IgnoreStructure", "ImportSubFoldars",
    ''' "TopLevelOnly") that Load and OkButton_Click translate to and from radio buttons; an empty
    ''' value selects no radio button on show.
    ''' </summary>
    Private _folderTraversalOption As String = String.Empty
    Private _siteTraversalOption As String = String.Empty
    ''' <summary>
    ''' Only OkButton_Click assigns this, so it stays empty unless the OK handler runs.
    ''' </summary>
    Private _traversalOptions As String = String.Empty
    Private _isFolderUrl As Boolean = True
    ''' <summary>
    ''' Read by InvalidateControls to show or hide the whole option panel.
    ''' </summary>
    Private _enableOptions As Boolean = True
    Private _isLibrary As Boolean = False
    Private _createRootFolder As Boolean = True
    Private _applyAll As Boolean = False
    Private _replace As Boolean = False
    Private _uniqueColumn As String = String.Empty
    Private _existingOption As String = String.Empty
    Private _createUnavailableFolder As Boolean = True
    Private _siteCreationOption As String = ""
    Private _listColumns As New List(Of String)



    ''' <summary>
    ''' Text is assigned in three passes, and a later pass overwrites an earlier one. For example,
    ''' isFolderUrl False, isLibrary True and enableOptions False give the title "Site Traversal
    ''' Options" after the first pass, then the same title again, and finally "Crawling Options on
    ''' the Document Library".
    ''' </summary>
    Public Sub New(ByVal isFolderUrl As Boolean, ByVal enableOptions As Boolean, ByVal isLibrary As Boolean, ByVal isListExists As Boolean)
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _isFolderUrl = isFolderUrl
        _enableOptions = enableOptions
        _isLibrary = isLibrary

        ' Folder mode keeps the designer's radio button texts; site mode replaces all four with
        ' site-oriented wording.
        If isFolderUrl Then
            Me.Text = "Folder Structure Mapping Options"
            FolderTraversalLabel.Text = "Folder Structure Selection"
            BannerLabel.Text = "Configure options that control how the folder/file structure are created in document library"
            chkApplyAll.Text = "Apply this option for all the Document library creations in the current connector"
        Else
            Me.Text = "Site Traversal Options"
            FolderTraversalLabel.Text = "Site Structure Selection"
            BannerLabel.Text = "Configure options that control how the folder/file structure are created in document library"
            ImportFullStructureOption.Text = "Create full site structure in the document library (if list is created), then populate all the content and possibly all its sub content."
            ImportTopLevelOnlyOption.Text = "Only Top Level Site will be considered and then its contents are imported as document libraries or child web sites and possibly its sub contents."
            ImportSubFoldersOnlyOption.Text = "Create full site structure in the document library (if list is created), then populate only the its sub contents."
            IgnoreStructureOption.Text = "Ignore site structure. All the documents and site structure will be created under the given top level Site"
            chkApplyAll.Text = "Apply this option for all the Document Libraries importing under the current site"
        End If

        ' A library in site mode keeps the site radio texts from the Else branch above and only
        ' replaces the title, banner, heading and apply-all text.
        If isLibrary AndAlso Not isFolderUrl Then
            Me.Text = "Site Traversal Options"
            BannerLabel.Text = "Configure options that control how the document library structure affects the current site"
            FolderTraversalLabel.Text = "Site Structure Selection"
            chkApplyAll.Text = "Apply this option for all the document library in the crawling the SharePoint site"
        End If

        ' With options disabled, InvalidateControls hides the radio panel, so only the
        ' crawling-oriented title, banner and apply-all text remain meaningful.
        If Not enableOptions Then
            If isLibrary Then
                Me.Text = "Crawling Options on the Document Library"
                BannerLabel.Text = "Configure the options that control how the iteration needs to be carried out Document Library"
                chkApplyAll.Text = "Apply this option to all the folders crawling in Document Library."
            Else
                Me.Text = "Crawling Options on the website"
                BannerLabel.Text = "Configure the options that control how the iteration needs to be carried out on the SharePoint Sites"
                chkApplyAll.Text = "Apply this option to all the web sites crawling in SharePoint."
            End If

        End If

    End Sub
    ''' <summary>
    ''' Mirrors FolderTraversalOption as it was at the last OK click; setting FolderTraversalOption
    ''' afterwards does not change it.
    ''' </summary>
    Public ReadOnly Property TraversalOptions As String
        Get
            Return _traversalOptions
        End Get
    End Property

    Public Property FolderTraversalOption As String
        Get
            Return _folderTraversalOption
        End Get
        Set(ByVal value As String)
            _folderTraversalOption = value
        End Set
    End Property

    Public Property SiteTraversalOption As String
        Get
            Return _siteTraversalOption
        End Get
        Set(ByVal value As String)
            _siteTraversalOption = value
        End Set
    End Property


    Public Property SiteCreationOption As String
        Get
            Return _siteCreationOption
        End Get
        Set(ByVal value As String)
            _siteCreationOption = value
        End Set
    End Property

    Public Property UniqueColumn As String
        Get
            Return _uniqueColumn
        End Get
        Set(ByVal value As String)
            _uniqueColumn = value
        End Set
    End Property

    Public Property ExistingOption As String
        Get
            Return _existingOption
        End Get
        Set(ByVal value As String)
            _existingOption = value
        End Set
    End Property

    Public Property CreateRootFolder As Boolean
        Get
            Return _createRootFolder
        End Get
        Set(ByVal value As Boolean)
            _createRootFolder = value
        End Set
    End Property

    Public Property CreateUnavailableFolder As Boolean
        Get
            Return _createUnavailableFolder
        End Get
        Set(ByVal value As Boolean)
            _createUnavailableFolder = value
        End Set
    End Property


    ''' <summary>
    ''' Works in both directions: a preset value ticks the check box when the form is shown, and OK
    ''' overwrites it with the check box state.
    ''' </summary>
    Public Property ApplyAll As Boolean
        Get
            Return _applyAll
        End Get
        Set(ByVal value As Boolean)
            _applyAll = value
        End Set
    End Property

    Public Property Replace As Boolean
        Get
            Return _replace
        End Get
        Set(ByVal value As Boolean)
            _replace = value
        End Set
    End Property


    Public Property AvailableColumns As List(Of String)
        Get
            Return _listColumns
        End Get
        Set(ByVal value As List(Of String))
            _listColumns = value
        End Set
    End Property


    ''' <summary>
    ''' Runs on Shown rather than at construction, so property values assigned between New and
    ''' ShowDialog reach the controls.
    ''' </summary>
    Private Sub SiteTraversalOption_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Load()
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order and stop at the first checked button. If no radio button is
    ''' checked, the previous token (preset or empty) is kept. Each token must match Load's Select
    ''' Case exactly, character for character.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If ImportFullStructureOption.Checked Then
            _folderTraversalOption = "FullStructure"
        ElseIf IgnoreStructureOption.Checked Then
            _folderTraversalOption = "IgnoreStructure"
        ElseIf ImportSubFoldersOnlyOption.Checked Then
            _folderTraversalOption = "ImportSubFoldars"
        ElseIf ImportTopLevelOnlyOption.Checked Then
            _folderTraversalOption = "TopLevelOnly"
        End If
        ' TraversalOptions is refreshed only here, so callers should read it after the dialog
        ' closes through OK.
        _traversalOptions = _folderTraversalOption

        ' Records the check box state even when the option panel is hidden.
        If chkApplyAll.Checked Then
            _applyAll = True
        Else
            _applyAll = False
        End If

    End Sub

    ''' <summary>
    ''' Declared WithEvents so that the ProcessStart handler below is wired to this instance.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        Dim processName As String = e.ProcessName

    End Sub

    ''' <summary>
    ''' Pushes the stored flags into the controls; it must run before the radio selection so that
    ''' the panel's visibility is set when the form first appears.
    ''' </summary>
    Private Sub InvalidateControls()

        Me.FolderTraversalOptionPanel.Visible = _enableOptions
        If _applyAll Then
            chkApplyAll.Checked = True
        Else
            chkApplyAll.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' A token that matches no case (including empty) leaves the radio buttons at their designer
    ''' state, and a later OK click would then record whichever one is checked by default.
    ''' </summary>
    Private Sub Load()

        InvalidateControls()
        Select Case _folderTraversalOption
            Case "FullStructure"
                ImportFullStructureOption.Checked = True
            Case "IgnoreStructure"
                IgnoreStructureOption.Checked = True
            Case "ImportSubFoldars"
                ImportSubFoldersOnlyOption.Checked = True
            Case "TopLevelOnly"
                ImportTopLevelOnlyOption.Checked = True
        End Select

        ' Starts the status updater with this form as owner only when the dialog is not for a
        ' library; the Nothing argument is passed as is.
        If Not _isLibrary Then
            processStatusUpdater.StartProcess(Me, "Importing Documents...", Nothing)
        End If
    End Sub


    Private Sub rdoAllowDuplicates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
End Namespace
