' Presents a wizard page where the user chooses how folder structure is reproduced in an export
' and which file versions are exported, then writes those choices back into the task's
' FolderOptions and FileOptions. Load pulls the task settings from the navigator and maps their
' flags onto the radio options. The change handlers mark the page dirty and enable the range
' inputs, Validate parses the range into StartVer and EndVer, and Save turns the checked options
' back into flags and reads those parsed versions. Save therefore depends on Load having set
' taskFolderOptions and, for a range export, on Validate having run first. Initialize only
' relabels the structure options to match the task's output mode.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports namespacePelvera11 = Pelvera.SPListX.Exporting.Model

Namespace App.Export.Forms

    Friend Class ExportOptionsPage
        Inherits WizardFramework.WizardPageBase
        Implements WizardFramework.IRequiresContext


#Region " Windows Form Designer generated code "

        ''' <summary>
        ''' Keeps the passed settings and their FileOptions so the page has data before Load runs;
        ''' Load later replaces both with the navigator's TaskSettings.
        ''' </summary>
        Friend Sub New(ByVal viewName As String, ByVal taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings)
            MyBase.New(viewName)

            _taskSettings = taskSettings
            OptionsSettings = _taskSettings.FileOptions
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call

        End Sub

#End Region

#Region "Public Properties"

        Public ReadOnly Property SupportsCancel As Boolean Implements WizardFramework.IRequiresContext.SupportsCancel
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property SupportsFinish As Boolean Implements WizardFramework.IRequiresContext.SupportsFinish
            Get
                ' Finish is offered only when the navigator has no next view name; Back and Next
                ' below use the same empty-name test on the neighbouring views.
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property
        Public ReadOnly Property SupportsBack As Boolean Implements WizardFramework.IRequiresContext.SupportsBack
            Get
                Return Not Navigator.PreviousViewName = String.Empty
            End Get
        End Property
        Public ReadOnly Property SupportsNext As Boolean Implements WizardFramework.IRequiresContext.SupportsNext
            Get
                Return Not Navigator.NextViewName = String.Empty
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean
            Get
                Return (Not Navigator.NextViewName = String.Empty)
            End Get
        End Property

#End Region

        ''' <summary>
        ''' A change among the four folder-structure options only flags unsaved edits; nothing
        ''' reaches the settings until Save.
        ''' </summary>
        Private Sub OnOptionsSettingsChange(ByVal sender As Object, ByVal e As EventArgs) Handles ImportFullStructureOption.CheckedChanged, ImportSubFoldersOnlyOption.CheckedChanged _
            , ImportTopLevelOnlyOption.CheckedChanged, IgnoreStructureOption.CheckedChanged
            IsDirty = True
        End Sub

        ''' <summary>
        ''' Changing the version mode also refreshes the version folder name group and toggles the
        ''' range inputs, whose enabled state Validate relies on.
        ''' </summary>
        Private Sub OnVersionOptionChange(sender As Object, e As EventArgs) Handles VersionRangeOption.CheckedChanged, AllVersionsOption.CheckedChanged
            IsDirty = True
            UpdateVersionFolderNameGroup()
            UpdateVersionsGroup()
        End Sub

        ''' <summary>
        ''' Enables the start and end inputs only while the range option is checked; Validate treats
        ''' both text boxes being enabled as its signal to check the range, so leftover text is not
        ''' validated when another version mode is chosen.
        ''' </summary>
        Private Sub UpdateVersionsGroup()
            Dim latestVersionChecked As Boolean = Not Me.LatestVersionOption.Checked
            Dim onRange As Boolean = Me.VersionRangeOption.Checked
            Me.VersionStartLabel.Enabled = onRange
            Me.VersionStartTextBox.Enabled = onRange
            Me.VersionEndLabel.Enabled = onRange
            Me.VersionEndTextBox.Enabled = onRange
        End Sub

#Region "Properties"

        ''' <summary>
        ''' Replaced in Load by the navigator's TaskSettings, so after Load it reflects the
        ''' navigator rather than the constructor argument.
        ''' </summary>
        Private _taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings

        'Holds the object being edited on the UI 
        Private taskFolderOptions As namespacePelvera11.FolderOptions

        Private OptionsSettings As namespacePelvera11.FileOptions
        ''' <summary>
        ''' Parsed range bounds, filled only by Validate when the range inputs are enabled and read
        ''' by Save for a Range export.
        ''' </summary>
        Private StartVer As System.Version
        Private EndVer As System.Version
#End Region

        Public Overrides Sub Initialize()
            MyBase.Initialize()
            Try
                ' ExportPhysicalFile is tested first, so when both it and CreateMetadataFile are
                ' set the file-only labels win; when neither is set the designer texts stay.
                If (_taskSettings.FileOptions.ExportPhysicalFile) Then
                    ImportFullStructureOption.Text = "Create file only task - Export top level files / subfolders / files in subfolders"
                    ImportTopLevelOnlyOption.Text = "Create file only task - Export top level files only (files directly under folders)"
                    ImportSubFoldersOnlyOption.Text = "Create file only task - Export subfolders only (subfolders and files in subfolders)"
                    IgnoreStructureOption.Text = "Create file only task - Export files only (names of subfolders will be inserted in file names)"
                ElseIf _taskSettings.Metadata.CreateMetadataFile Then
                    ImportFullStructureOption.Text = "Create metadata file only - Export top level files / subfolders / files in subfolders"
                    ImportTopLevelOnlyOption.Text = "Create metadata file only - Export top level files only (files directly under folders)"
                    ImportSubFoldersOnlyOption.Text = "Create metadata file only - Export subfolders only (subfolders and files in subfolders)"
                    IgnoreStructureOption.Text = "Create metadata file only - Export files only (names of subfolders will be inserted in file names)"
                End If
                OptionsSettings = _taskSettings.FileOptions
            Catch ex As Exception
                ' Errors are logged by message only and swallowed, so the page still opens with
                ' whatever labels it already had.
                Logging.LogManager.Instance().WriteToLog("", "", ex.Message)
            Finally
                MyBase.Initialize()
            End Try
        End Sub

#Region " Method - Load"

        Public Overloads Overrides Sub Load()
            MyBase.Load()
            Try
                ' Redraw is suspended while the options are set and restored in Finally with
                ' IntPtr.Zero, so the page repaints even if loading fails.
                AppEnvironment.NativeHandles.InhibitRedraw(Handle)
                ' Requires the Navigator to be an ExportNavigator; if the cast fails, the
                ' exception goes to the Catch below and the fields keep their earlier values.
                _taskSettings = CType(Navigator, ActivityReports.ExportNavigator).TaskSettings
                taskFolderOptions = _taskSettings.FolderOptions
                OptionsSettings = _taskSettings.FileOptions
                ' Flags are tested in priority order, and DoNotImportAnyContent maps to the
                ' full-structure option. ImportFolderStructureOnly is tested before
                ' ImportWithFolderStructure because Save sets both for the subfolders-only choice,
                ' e.g. both True reselects subfolders only rather than full structure. With no
                ' flag set, the ignore-structure option is checked.
                If taskFolderOptions.DoNotImportAnyContent Then
                    ImportFullStructureOption.Checked = True
                ElseIf taskFolderOptions.ImportFolderStructureOnly Then
                    ImportSubFoldersOnlyOption.Checked = True
                ElseIf taskFolderOptions.ImportTopLevelOnly Then
                    ImportTopLevelOnlyOption.Checked = True
                ElseIf taskFolderOptions.ImportWithFolderStructure Then
                    ImportFullStructureOption.Checked = True
                Else
                    IgnoreStructureOption.Checked = True
                End If
                Select Case OptionsSettings.VersionType
                    Case namespacePelvera11.FileOptions.ExportVersionType.Latest
                        LatestVersionOption.Checked = True
                    Case namespacePelvera11.FileOptions.ExportVersionType.All
                        AllVersionsOption.Checked = True
                    ' CustomFolderName, Custom and Manual check no version option, leaving the
                    ' designer state; if the user also picks none, Save writes no version
                    ' settings.
                    Case Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.CustomFolderName : Exit Select
                    Case Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.Custom : Exit Select
                    Case Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.Manual : Exit Select
                    Case namespacePelvera11.FileOptions.ExportVersionType.Range
                        Me.VersionRangeOption.Checked = True
                        ' The stored bounds are shown as text so that Validate re-parses them into
                        ' StartVer and EndVer before the next Save.
                        Me.VersionStartTextBox.Text = Me.OptionsSettings.VersionStartRange
                        Me.VersionEndTextBox.Text = Me.OptionsSettings.VersionEndRange
                End Select

            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog("", "", ex.Message)
            Finally
                AppEnvironment.NativeHandles.InhibitRedraw(IntPtr.Zero)
                ' Setting Checked and Text above fires the change handlers, which set IsDirty;
                ' resetting it here makes a freshly loaded page count as unchanged.
                IsDirty = False
                MyBase.Load()
            End Try
        End Sub

#End Region

#Region " Method - Save"

        Public Overloads Overrides Sub Save()
            MyBase.Save()
            Try
                ' Each structure choice writes all four flags, so flags from an earlier choice
                ' never linger; ignore-structure and the fallback both clear every flag, which
                ' Load reads back as ignore structure.
                If ImportTopLevelOnlyOption.Checked Then
                    taskFolderOptions.ImportTopLevelOnly = True
                    taskFolderOptions.ImportWithFolderStructure = False
                    taskFolderOptions.ImportFolderStructureOnly = False
                    taskFolderOptions.DoNotImportAnyContent = False
                ElseIf ImportFullStructureOption.Checked Then
                    taskFolderOptions.ImportTopLevelOnly = False
                    taskFolderOptions.ImportWithFolderStructure = True
                    taskFolderOptions.ImportFolderStructureOnly = False
                    taskFolderOptions.DoNotImportAnyContent = False
                ElseIf IgnoreStructureOption.Checked Then
                    taskFolderOptions.ImportTopLevelOnly = False
                    taskFolderOptions.ImportWithFolderStructure = False
                    taskFolderOptions.ImportFolderStructureOnly = False
                    taskFolderOptions.DoNotImportAnyContent = False
                ElseIf ImportSubFoldersOnlyOption.Checked Then
                    taskFolderOptions.ImportTopLevelOnly = False
                    taskFolderOptions.ImportWithFolderStructure = True
                    taskFolderOptions.ImportFolderStructureOnly = True
                    taskFolderOptions.DoNotImportAnyContent = False
                Else
                    taskFolderOptions.ImportTopLevelOnly = False
                    taskFolderOptions.ImportWithFolderStructure = False
                    taskFolderOptions.ImportFolderStructureOnly = False
                    taskFolderOptions.DoNotImportAnyContent = False
                End If
                'Versions
                If LatestVersionOption.Checked Then
                    ' Latest clears the range and the version folder name; All below clears only
                    ' the range and keeps any folder name.
                    OptionsSettings.VersionType = namespacePelvera11.FileOptions.ExportVersionType.Latest
                    OptionsSettings.VersionStartRange = 0
                    OptionsSettings.VersionEndRange = 0
                    OptionsSettings.VersionFolderName = String.Empty
                ElseIf AllVersionsOption.Checked Then
                    OptionsSettings.VersionType = namespacePelvera11.FileOptions.ExportVersionType.All
                    OptionsSettings.VersionStartRange = 0
                    OptionsSettings.VersionEndRange = 0
                ElseIf VersionRangeOption.Checked Then
                    OptionsSettings.VersionType = namespacePelvera11.FileOptions.ExportVersionType.Range
                    ' StartVer and EndVer come from Validate, so Validate must have run with the
                    ' range inputs enabled; if it has not, a Nothing field throws into the Catch
                    ' below and the range is left as it was.
                    OptionsSettings.VersionStartRange = StartVer.ToString
                    OptionsSettings.VersionEndRange = EndVer.ToString
                End If

            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog("", "", ex.Message)
            Finally
                ' The navigator is flagged dirty on every Save, even when nothing changed or an
                ' exception was logged.
                Navigator.IsDirty = True
                MyBase.Save()
            End Try
        End Sub

#End Region


#Region " Method - Validate"

        Public Overloads Overrides Function Validate() As Boolean
            Dim returnValue As Boolean = True
            ' A parse result equal to Version(0,0) is treated as invalid input.
            Dim defaultVersion As New System.Version(0, 0)

            ' Range checks run only when both inputs are enabled, that is when the range option is
            ' checked; otherwise the page is always valid and StartVer and EndVer keep their
            ' previous values.
            If VersionStartTextBox.Enabled And VersionEndTextBox.Enabled Then
                StartVer = Utilities.VersionParser.ConvertStringToVersion(Me.VersionStartTextBox.Text.Trim)
                EndVer = Utilities.VersionParser.ConvertStringToVersion(Me.VersionEndTextBox.Text.Trim)
                ' Checks stop at the first failure, in the order start, end, then ordering; the
                ' failing box gets focus with its text selected so the user can retype it.
                If StartVer = defaultVersion Then
                    MessageBox.Show(Me.VersionStartTextBox, Resources.Strings.VersionStartMessage, Resources.Strings.VersionStartCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    returnValue = False
                    Me.VersionStartTextBox.Focus()
                    Me.VersionStartTextBox.SelectAll()
                ElseIf EndVer = defaultVersion Then
                    MessageBox.Show(Me.VersionEndTextBox, Resources.Strings.VersionStartMessage, Resources.Strings.VersionStartCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    returnValue = False
                    Me.VersionEndTextBox.Focus()
                    Me.VersionEndTextBox.SelectAll()
                ElseIf StartVer > EndVer Then
                    MessageBox.Show(Me.VersionEndTextBox, Resources.Strings.VersionEndMessage, Resources.Strings.VersionStartCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    returnValue = False
                    Me.VersionEndTextBox.Focus()
                    Me.VersionEndTextBox.SelectAll()
                End If
            End If
            Return returnValue
        End Function

        ''' <summary>
        ''' Any text change, including the one Load makes when showing a stored range, refreshes the
        ''' folder name group and marks the page dirty.
        ''' </summary>
        Private Sub OnFileStartVersionChange(sender As Object, e As EventArgs) Handles VersionStartTextBox.TextChanged
            UpdateVersionFolderNameGroup()
            IsDirty = True
        End Sub

        Private Sub OnFileEndVersionChange(sender As Object, e As EventArgs) Handles VersionEndTextBox.TextChanged
            UpdateVersionFolderNameGroup()
            IsDirty = True
        End Sub

#End Region

    End Class

End Namespace
