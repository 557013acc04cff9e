' Shows a dialog form that collects how a folder, site or library target is traversed and how
' existing items are treated. The constructor picks captions from the XPExportToFile.Traversal
' resources by target kind and by whether options are enabled. When the form is shown, Load copies
' the stored fields into the controls and, for non-library targets, starts a wait indicator.
' Clicking OK reads the controls back into the fields. Callers set properties before showing the
' form and read them after it closes.
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class TraversalOptions

    ''' <summary>
    ''' This is the only value copied into TraversalOptions when OK is clicked.
    ''' </summary>
    Private _folderTraversalOption As String = String.Empty
    Private _siteTraversalOption As String = String.Empty
    Private _traversalOptions As String = String.Empty
    Private _isFolderUrl As Boolean = True
    Private _enableOptions As Boolean = True
    Private _isLibrary As Boolean = False
    Private _createRootFolder As Boolean = True
    Private _applyAll As Boolean = False
    Private _replace As Boolean = False
    Private _uniqueColumn As String = String.Empty
    Private _existingOption As String = String.Empty
    Private _createUnavailableFolder As Boolean = True
    ''' <summary>
    ''' Starts as the showmsg resource string rather than empty, so a caller that never sets
    ''' SiteCreationOption still gets that value.
    ''' </summary>
    Private _siteCreationOption As String = XPExportToFile.Traversal.showmsg
    Private _listColumns As New List(Of String)
    Private _createNewversion As Boolean = False

    ''' <summary>
    ''' Captions are applied in layers. The folder/site branch sets them first, the
    ''' library-and-not-folder branch overrides them, and the disabled-options branch overrides
    ''' again. For example, isFolderUrl False, isLibrary True and enableOptions False gives title
    ''' flibraryerrortext, banner isFolderQuestion and apply-all text skipacess. The replace and
    ''' merge captions stay as libReplace and libMerge.
    ''' </summary>
    Public Sub New(ByVal isFolderUrl As Boolean, ByVal enableOptions As Boolean, ByVal isLibrary As Boolean, ByVal isListExists As Boolean)
        InitializeComponent()

        _isFolderUrl = isFolderUrl
        _enableOptions = enableOptions
        _isLibrary = isLibrary

        ' Panel2 is hidden by default and made visible only in the folder URL branch below.
        Me.Panel2.Visible = False

        If isFolderUrl Then
            migrationOptionLabel.Text = XPExportToFile.Traversal.folderTitle
            Me.Text = XPExportToFile.Traversal.folderTitle
            BannerLabel.Text = XPExportToFile.Traversal.fbannertext
            chkApplyAll.Text = XPExportToFile.Traversal.fapplyall
            chkReplace.Text = XPExportToFile.Traversal.freplace
            chkMerge.Text = XPExportToFile.Traversal.fmerge
            Me.Panel2.Visible = True
            ListPanel.Visible = False
        Else
            migrationOptionLabel.Text = XPExportToFile.Traversal.siteTitle
            Me.Text = XPExportToFile.Traversal.siteTitle
            BannerLabel.Text = XPExportToFile.Traversal.sitebannertext
            chkApplyAll.Text = XPExportToFile.Traversal.sapplyall
            chkReplace.Text = XPExportToFile.Traversal.sreplace
            chkMerge.Text = XPExportToFile.Traversal.smerge
            ListPanel.Visible = True
        End If

        If isLibrary AndAlso Not isFolderUrl Then
            migrationOptionLabel.Text = XPExportToFile.Traversal.siteTitle
            Me.Text = XPExportToFile.Traversal.siteTitle
            BannerLabel.Text = XPExportToFile.Traversal.libBannerText
            chkApplyAll.Text = XPExportToFile.Traversal.libApplyAll
            chkReplace.Text = XPExportToFile.Traversal.libReplace
            chkMerge.Text = XPExportToFile.Traversal.libMerge
        End If

        ' Only the title, banner and apply-all captions change here; the replace and merge
        ' captions keep the values set above.
        If Not enableOptions Then
            If isLibrary Then
                Me.Text = XPExportToFile.Traversal.flibraryerrortext
                BannerLabel.Text = XPExportToFile.Traversal.isFolderQuestion
                chkApplyAll.Text = XPExportToFile.Traversal.skipacess
            Else
                Me.Text = XPExportToFile.Traversal.noLibraryText
                BannerLabel.Text = XPExportToFile.Traversal.isLibraryQuestion
                chkApplyAll.Text = XPExportToFile.Traversal.libSkipacess
            End If
        End If

    End Sub

    ''' <summary>
    ''' Has no setter and is assigned only in OkButton_Click from FolderTraversalOption. It stays
    ''' empty until OK is clicked, and SiteTraversalOption never feeds it.
    ''' </summary>
    Public ReadOnly Property TraversalOptions() As String
        Get
            Return _traversalOptions
        End Get
    End Property

    Public Property FolderTraversalOption() As String
        Get
            Return _folderTraversalOption
        End Get
        Set(ByVal value As String)
            _folderTraversalOption = value
        End Set
    End Property

    Public Property SiteTraversalOption() As String
        Get
            Return _siteTraversalOption
        End Get
        Set(ByVal value As String)
            _siteTraversalOption = value
        End Set
    End Property
    Public Property SiteCreationOption() As String
        Get
            Return _siteCreationOption
        End Get
        Set(ByVal value As String)
            _siteCreationOption = value
        End Set
    End Property
    Public Property UniqueColumn() As String
        Get
            Return _uniqueColumn
        End Get
        Set(ByVal value As String)
            _uniqueColumn = value
        End Set
    End Property
    Public Property ExistingOption() As String
        Get
            Return _existingOption
        End Get
        Set(ByVal value As String)
            _existingOption = value
        End Set
    End Property
    Public Property CreateRootFolder() As Boolean
        Get
            Return _createRootFolder
        End Get
        Set(ByVal value As Boolean)
            _createRootFolder = value
        End Set
    End Property
    Public Property CreateUnavailableFolder() As Boolean
        Get
            Return _createUnavailableFolder
        End Get
        Set(ByVal value As Boolean)
            _createUnavailableFolder = value
        End Set
    End Property

    Public Property ApplyAll() As Boolean
        Get
            Return _applyAll
        End Get
        Set(ByVal value As Boolean)
            _applyAll = value
        End Set
    End Property

    Public Property Replace() As Boolean
        Get
            Return _replace
        End Get
        Set(ByVal value As Boolean)
            _replace = value
        End Set
    End Property

    ''' <summary>
    ''' The getter hands out the field's list itself, and the setter replaces the field with the
    ''' caller's list.
    ''' </summary>
    Public Property AvailableColumns() As List(Of String)
        Get
            Return _listColumns
        End Get
        Set(ByVal value As List(Of String))
            _listColumns = value
        End Set
    End Property
    Public Property CreateNewVersion() As Boolean
        Get
            Return _createNewversion
        End Get
        Set(ByVal value As Boolean)
            _createNewversion = value
        End Set
    End Property
    ''' <summary>
    ''' Runs on Shown rather than in the constructor, so property values the caller sets after
    ''' construction are reflected in the controls.
    ''' </summary>
    Private Sub SiteTraversalOption_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Load()
    End Sub

    ''' <summary>
    ''' The selections are written back only here. If the form closes any other way, the fields keep
    ''' the values the caller set.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        _traversalOptions = _folderTraversalOption


        _createRootFolder = YesToCreateOption.Checked

        If chkApplyAll.Checked Then
            _applyAll = True
        Else
            _applyAll = False
        End If

        If chkReplace.Checked Then
            _replace = True
        Else
            _replace = False
        End If

        ' _existingOption is written only while merging; with Replace chosen it keeps whatever the
        ' caller set. _createNewversion is True only when merging with a new version chosen.
        _createNewversion = False
        ' If merging is checked but no radio button is selected, _existingOption keeps its
        ' previous value and _createNewversion stays False.
        If chkMerge.Checked Then
            If SkipRadioButton.Checked Then
                _existingOption = XPExportToFile.Traversal.skip
            ElseIf ReplaceRadioButton.Checked Then
                _existingOption = XPExportToFile.Traversal.replace
            ElseIf NewVersionRadioButton.Checked Then
                _existingOption = XPExportToFile.Traversal.newversion
                _createNewversion = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Created together with the form; the False argument is passed to its constructor.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        Dim ProcessName As String = e.ProcessName

    End Sub

    ''' <summary>
    ''' Does the reverse of OkButton_Click by pushing field values into the controls. It also resets
    ''' ListPanel to follow _enableOptions, overriding the constructor. For example, a folder URL
    ''' with enableOptions True ends up with ListPanel visible even though the constructor hid it.
    ''' </summary>
    Private Sub InvalidateControls()
        ListPanel.Visible = _enableOptions


        YesToCreateOption.Checked = _createRootFolder
        If _applyAll Then
            chkApplyAll.Checked = True
        Else
            chkApplyAll.Checked = False
        End If
        If _replace Then
            chkReplace.Checked = True
        Else
            chkReplace.Checked = False
        End If
        ' Radio buttons are restored from _existingOption only when chkMerge is already checked.
        ' Otherwise ExistingOption is not shown in the controls.
        If chkMerge.Checked Then
            If _existingOption = XPExportToFile.Traversal.skip Then
                chkMerge.Checked = True
                SkipRadioButton.Checked = True
            ElseIf _existingOption = XPExportToFile.Traversal.replace Then
                chkMerge.Checked = True
                ReplaceRadioButton.Checked = True
            ElseIf _existingOption = XPExportToFile.Traversal.newversion Then
                chkMerge.Checked = True
                NewVersionRadioButton.Checked = True
            End If
        End If

    End Sub
    Private Sub Load()

        InvalidateControls()

        ' The wait indicator starts only for non-library targets, with the waitlabel resource as
        ' its text and Nothing as the third argument.
        If Not _isLibrary Then
            processStatusUpdater.StartProcess(Me, XPExportToFile.Traversal.waitlabel, Nothing)
        End If

    End Sub


    Private Sub rdoAllowDuplicates_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Wired to both checkboxes, but only chkMerge decides the result. The skip, replace and
    ''' new-version radio buttons can be used only while merging is checked.
    ''' </summary>
    Private Sub chkReplace_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMerge.CheckedChanged, chkReplace.CheckedChanged
        ItemMergePanel.Enabled = chkMerge.Checked
    End Sub


End Class
End Namespace
