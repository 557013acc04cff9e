' Wizard page where the user chooses how list items that match a file are handled: create a new
' item, update with a version, overwrite, or update without a new file version. Load reads the
' TaskSettings object passed to the constructor, enables the update options only when they can
' apply, and preselects one from the stored ItemAction or the version-suppress flag. Validate
' rejects an update choice while those options are disabled. Save writes the chosen option back
' into the same TaskSettings instance and marks the navigator dirty. Back, Next and Finish
' availability come from the navigator's neighbouring view names.
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.UIManagement.Wizards
Imports Pelvera.DMS.Controls
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
Friend Class FileVersionStatusView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' The same instance passed to the constructor; Load reads it and Save changes it in place.
    ''' </summary>
    Private _taskSettings As TaskSettings
    Private _lookup As LookupDataFile

#Region "Constructor"

    ''' <summary>
    ''' Settings are stored before InitializeComponent runs, and the information and exclamation
    ''' system icons are drawn as 16x16 bitmaps.
    ''' </summary>
    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings

        InitializeComponent()

        TimestampFolderBox.Image = _
            New Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap
        UpdateWithoutVersionOptionBox.Image = _
            New Icon(System.Drawing.SystemIcons.Exclamation, 16, 16).ToBitmap
    End Sub

#End Region

#Region "Overrides"

    Public Overrides Sub Load()
        MyBase.Load()

        ' The try block covers only control setup; if it throws, the message is logged and loading
        ' still goes on to the option selection below.
        Try
            GridView.LockWindowUpdate(Handle)

            _lookup = _taskSettings.Lookup
            Dim lookupTable As DataTable = _lookup.ContentTable

            ' Shown only for plain Import, so SyncImport hides it.
            ImportActionPanel.Visible = _taskSettings.ActionType = BaseActionType.Import

            'Show the File Name column if a reference column has not been specified hence
            'indicating that the File Name field will be used for matching list items
            If String.IsNullOrEmpty(_taskSettings.Metadata.ReferenceColumn) Then
                ReferenceColumnLabel.Text = Global.ResourceLiterals.FileNameColumnText
                TimestampFolderBox.Visible = True
            Else
                ReferenceColumnLabel.Text = _taskSettings.Metadata.ReferenceColumn
                TimestampFolderBox.Visible = False
            End If

            'If both an import and update action is chosen and the File Name field mapped
            'as the reference column, then disable the versioning options.
            EnableVersioningOptions(Not (_taskSettings.ActionType = BaseActionType.Import AndAlso _
                _taskSettings.Metadata.ReferenceColumn = String.Empty))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.ResourceLiterals.FileVersionStatusViewName, Global.ResourceLiterals.LoadErrorMessage, ex.Message)
        End Try

        ' Default selection from the version-suppress flag; when StandardActionOption is set, the
        ' Select below replaces it.
        If _taskSettings.FileOptions.VersionSuppressRequired Then
            UpdateWithoutVersionOption.Checked = True
        Else
            UpdateWithVersionOption.Checked = True
        End If

        ' Example: ItemAction UpdateWithoutTracking checks UpdateWithVersionOption, and Save then
        ' writes UpdateWithTracking, so that value does not survive a load and save. ItemAction
        ' values with no case, such as None, fall to CreateAsNewListItem.
        If _taskSettings.Metadata.StandardActionOption Then
            WarningPanel.Visible = False

            Select Case _taskSettings.Metadata.ItemAction
                Case ItemActionOptions.InsertNewItems
                    CreateAsNewListItem.Checked = True
                Case ItemActionOptions.UpdateWithTracking, ItemActionOptions.UpdateWithoutTracking
                    UpdateWithVersionOption.Checked = True
                Case ItemActionOptions.OverwriteItems
                    OverwriteExistingItemOption.Checked = True
                Case ItemActionOptions.UpdateWithOutFileVersion
                    UpdateWithoutVersionOption.Checked = True
                Case Else
                    CreateAsNewListItem.Checked = True
            End Select
            ' The panel was hidden above and is recomputed here, after EnableVersioningOptions has
            ' already set which options are enabled.
            InvalidateWarningPanel()
        End If

        If _taskSettings.ActionType = BaseActionType.Import Or _
            _taskSettings.ActionType = BaseActionType.SyncImport Then
        Else
            Select Case _taskSettings.ActionType
                Case BaseActionType.Import
                Case BaseActionType.Export
                Case BaseActionType.SyncImport
                Case BaseActionType.SyncExport

            End Select
        End If

        IsDirty = True

    End Sub

    Public Overrides Function Validate() As Boolean
        Try

            ' UpdateWithVersionOption is disabled only when Load passes False to
            ' EnableVersioningOptions. Disabling does not uncheck an option, so an update choice
            ' preselected by Load can still be checked here; it is rejected and the error points
            ' at CreateAsNewListItem.
            If UpdateWithVersionOption.Enabled = False And CreateAsNewListItem.Checked = False Then
                ShowErrorMessage(CreateAsNewListItem, Global.ResourceLiterals.NoReferenceColumnMessage, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.ResourceLiterals.FileVersionStatusViewName, Global.ResourceLiterals.ValidateErrorMessage, ex.Message)
        End Try
        ' Base validation runs only when the check above passes or throws.
        Return MyBase.Validate()
    End Function

    Public Overrides Sub Save()
        ' Base save runs first. The ElseIf chain means the first checked option in this order
        ' decides the item action.
        MyBase.Save()

        If _taskSettings.Metadata.StandardActionOption Then
            ' CreateAsNewListItem leaves VersionSuppressRequired unchanged, while each of the
            ' three update choices sets it explicitly; ActionColumn is cleared for all four.
            If CreateAsNewListItem.Checked Then
                _taskSettings.Metadata.ItemAction = ItemActionOptions.InsertNewItems
                _taskSettings.Metadata.ActionColumn = ""
            ElseIf UpdateWithVersionOption.Checked Then
                _taskSettings.Metadata.ItemAction = ItemActionOptions.UpdateWithTracking
                _taskSettings.Metadata.ActionColumn = ""
                _taskSettings.FileOptions.VersionSuppressRequired = False
            ElseIf OverwriteExistingItemOption.Checked Then
                _taskSettings.Metadata.ItemAction = ItemActionOptions.OverwriteItems
                _taskSettings.Metadata.ActionColumn = ""
                _taskSettings.FileOptions.VersionSuppressRequired = False
            ElseIf UpdateWithoutVersionOption.Checked Then
                _taskSettings.Metadata.ItemAction = ItemActionOptions.UpdateWithOutFileVersion
                _taskSettings.Metadata.ActionColumn = ""
                _taskSettings.FileOptions.VersionSuppressRequired = True
            End If
        Else
            ' Without StandardActionOption the item action is reset to None and the option buttons
            ' are ignored.
            _taskSettings.Metadata.ItemAction = ItemActionOptions.None
        End If

        ' These three settings are written on every save, whatever option is selected.
        _taskSettings.Metadata.CountAsError = False
        _taskSettings.Metadata.DoesContinueWithWarnings = False
        _taskSettings.FolderOptions.CreateUnavailableFolders = True

        Me.Navigator.IsDirty = True

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Invalidates the Warning panel according to the selected set of options.
    ''' </summary>
    Private Sub InvalidateWarningPanel()
        Try

            ' Visible when at least one of the eight file or folder created or modified date and
            ' user options is not None and UpdateWithoutVersionOption is enabled. Example:
            ' FileModifiedByOptions set, Import with a named reference column gives True; the same
            ' settings with Import and no reference column give False because the option is
            ' disabled.
            WarningPanel.Visible = (_taskSettings.Metadata.FileCreatedDateOptions <> MetadataSystemDateUpdateOptions.None OrElse _
                                    _taskSettings.Metadata.FileModifiedDateOptions <> MetadataSystemDateUpdateOptions.None OrElse _
                                    _taskSettings.Metadata.FileCreatedByOptions <> MetadataSystemUserUpdateOptions.None OrElse _
                                    _taskSettings.Metadata.FileModifiedByOptions <> MetadataSystemUserUpdateOptions.None OrElse _
                                    _taskSettings.Metadata.FolderCreatedDateOptions <> MetadataSystemDateUpdateOptions.None OrElse _
                                    _taskSettings.Metadata.FolderModifiedDateOptions <> MetadataSystemDateUpdateOptions.None OrElse _
                                    _taskSettings.Metadata.FolderCreatedByOptions <> MetadataSystemUserUpdateOptions.None OrElse _
                                    _taskSettings.Metadata.FolderModifiedByOptions <> MetadataSystemUserUpdateOptions.None) And _
                                    UpdateWithoutVersionOption.Enabled

        Catch ex As Exception

            ' Any failure while reading the settings hides the panel.
            WarningPanel.Visible = False

        End Try
    End Sub

#End Region

#Region "Events"

    Private Sub CheckedOutOptions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
        ClearError()
    End Sub

    ''' <summary>
    ''' One handler for all four option buttons: any change marks the view dirty and clears an error
    ''' shown earlier by Validate.
    ''' </summary>
    Private Sub VersioningOptions_CheckedChanged(sender As Object, e As EventArgs) _
        Handles UpdateWithVersionOption.CheckedChanged, UpdateWithoutVersionOption.CheckedChanged, _
        CreateAsNewListItem.CheckedChanged, OverwriteExistingItemOption.CheckedChanged
        IsDirty = True
        ClearError()
    End Sub


    Private Sub txtCheckInComments_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
        ClearError()
    End Sub

    Private Sub CheckInCommentDefaultOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        IsDirty = True
        ClearError()
    End Sub

#End Region

#Region "IWizardView Members"

    ReadOnly Property SupportsBack() As Boolean Implements IWizardView.SupportsBack
        Get
            ' Back is offered only when the navigator names a previous view.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ReadOnly Property SupportsCancel() As Boolean Implements IWizardView.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ReadOnly Property SupportsFinish() As Boolean Implements IWizardView.SupportsFinish
        Get
            ' Finish is offered on the last view, or on any view when GetWizardObjectIsNewValue
            ' returns False for the parent form; the non-short-circuit Or evaluates both sides.
            Return (Me.Navigator.NextViewName = String.Empty) Or (Not TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm))
        End Get
    End Property

    ReadOnly Property SupportsNext() As Boolean Implements IWizardView.SupportsNext
        Get
            Return Not (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

#End Region

#Region "IWizardViewTransition Members"

    ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return True
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' CreateAsNewListItem stays enabled in every case, so one selectable choice always remains.
    ''' Load passes False only for Import with an empty reference column (VB's = treats Nothing as
    ''' equal to String.Empty, matching the IsNullOrEmpty check); SyncImport, Export or any named
    ''' reference column pass True.
    ''' </summary>
    Private Sub EnableVersioningOptions(ByVal bEnabled As Boolean)
        CreateAsNewListItem.Enabled = True

        UpdateWithVersionOption.Enabled = bEnabled
        OverwriteExistingItemOption.Enabled = bEnabled
        UpdateWithoutVersionOption.Enabled = bEnabled
    End Sub

#End Region

    Private Sub FindAndSelectMetadataField(ByVal sender As System.Windows.Forms.ComboBox, ByVal find As String)
        Try

            ' FindStringExact returns -1 when no item matches exactly, so the selection falls back
            ' to the first item; the count check avoids setting index 0 on an empty list, which
            ' the ComboBox would reject.
            Dim index As Integer = sender.FindStringExact(find)

            If index < 0 Then index = 0

            If sender.Items.Count > 0 Then sender.SelectedIndex = index

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Global.ResourceLiterals.FindAndSelectLogSource, Global.ResourceLiterals.FindAndSelectLogContext, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a new browser window to show the content of the link.
    ''' </summary>
    Private Sub LinkLabel_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' Builds a file URI to the help page under the application's startup folder and hands it
        ' to the shell to open.
        System.Diagnostics.Process.Start("file:///" & System.Windows.Forms.Application.StartupPath & "\Help\Help.html")
    End Sub
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WarningLinkMoreInfoLabel.LinkClicked
        ' Same help page, with a fragment that jumps to the UpdateTab7 anchor.
        System.Diagnostics.Process.Start("file:///" & System.Windows.Forms.Application.StartupPath & "\Help\Help.html#UpdateTab7")
    End Sub
End Class
End Namespace
