' Lets the user choose how folders are handled when an import task updates or deletes items. The
' page copies the task's folder options into radio buttons and a check box, and later copies them
' back. Load takes the options object from the TaskSettings given to the constructor, checks the
' matching controls, and shows the update panel, the delete panel or both, depending on the task's
' action type. Save writes the checked controls back into that same object, so Load must run
' first. Both methods log any exception and still run the base implementation and set a dirty
' flag.
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList.Updating.Service

Namespace App.MetadataPages
Friend Class FolderOptionsPage
    Inherits WizardPageBase
    Implements IWizardPageNavigation

    ''' <summary>
    ''' Task whose FolderOptions this page edits. It is supplied by the constructor and read again
    ''' on each Load.
    ''' </summary>
    Private _preImportTask As TaskSettings
    ''' <summary>
    ''' Options object taken from the task in Load and written in Save. It stays Nothing until Load
    ''' has assigned it.
    ''' </summary>
    Private _folderOptions As IFolderOptions

    Friend Sub New(ByVal name As String, ByVal preImportTask As TaskSettings)
        MyBase.New(name)
        _preImportTask = preImportTask

        InitializeComponent()

    End Sub

#Region "Methods and Properties for implementing IFinishViewSupport interface"

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPageNavigation.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPageNavigation.SupportsFinish
        Get
            ' Finish is offered only when the navigator has no next view. Under VB string
            ' comparison, a Nothing name also equals String.Empty here.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

#End Region

#Region "Methods and Properties for implementing IBackViewSupport interface"

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPageNavigation.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

#End Region

#Region "Methods and Properties for implementing INextViewSupport interface"

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPageNavigation.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPageNavigation.ValidateOnBack
        Get
            Return True
        End Get
    End Property


#End Region

    Public Overrides Sub Load()
        Try
            _folderOptions = _preImportTask.FolderOptions
            ' Each enum value checks one update radio. A value outside these cases leaves every
            ' update radio as the designer set it.
            Select Case _folderOptions.TraverseFolderForUpdateAction
                Case FolderUpdateOption.NoAction
                    UpdateNeverRadio.Checked = True
                Case FolderUpdateOption.NotMatchingFolderProperties
                    UpdateOverwriteRadio.Checked = True
                Case FolderUpdateOption.MatchingFolderProperties
                    UpdateIfNewerRadio.Checked = True
                Case FolderUpdateOption.AllFolderProperties
                    UpdateAllRadio.Checked = True
            End Select
            ' Go by these value-to-radio pairs, not by the radio names. Save reverses exactly this
            ' mapping, so both blocks must change together.
            Select Case _folderOptions.TraverseFolderForDeleteAction
                Case FolderDeleteOption.DeleteFolder
                    DeleteNoneRadio.Checked = True
                Case FolderDeleteOption.FailImport
                    DeleteAllRadio.Checked = True
                Case FolderDeleteOption.SkipFolders
                    DeleteMoveRadio.Checked = True
                Case FolderDeleteOption.NoAction
                    DeleteNoActionRadio.Checked = True
            End Select

            CreateFoldersCheck.Visible = True
            If _folderOptions.CreateUnavailableFolders Then
                CreateFoldersCheck.Checked = True
            Else
                CreateFoldersCheck.Checked = False
            End If

            ' Update shows only the update choices, Delete only the delete choices, and Combined
            ' shows both. Any other action type leaves the panels' visibility as it was.
            If Me._preImportTask.ActionType = BaseActionType.Update Then
                UpdateOptionsPanel.Visible = True
                DeleteOptionsPanel.Visible = False


            ElseIf Me._preImportTask.ActionType = BaseActionType.Delete Then
                UpdateOptionsPanel.Visible = False
                DeleteOptionsPanel.Visible = True

            ElseIf Me._preImportTask.ActionType = BaseActionType.Combined Then
                UpdateOptionsPanel.Visible = True
                DeleteOptionsPanel.Visible = True
            End If

        Catch ex As Exception
            ' Only the exception message is logged, and the exception is not rethrown, so the page
            ' still opens with whatever controls were set before the failure.
            Logging.LogHost.GetInstance().WriteToLog("FolderOptionsView", Utility.GetString(ResourceStrings.LoadEvent, ResourceStrings.Exception), ex.Message)
        Finally
            ' This runs after success or failure, so the page is marked dirty on every load.
            MyBase.Load()
            IsDirty = True
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            ' If no update radio is checked, the stored update action keeps its previous value.
            ' The same holds for the delete block below.
            If UpdateNeverRadio.Checked Then
                _folderOptions.TraverseFolderForUpdateAction = FolderUpdateOption.NoAction
            ElseIf UpdateOverwriteRadio.Checked Then
                _folderOptions.TraverseFolderForUpdateAction = FolderUpdateOption.NotMatchingFolderProperties
            ElseIf UpdateIfNewerRadio.Checked Then
                _folderOptions.TraverseFolderForUpdateAction = FolderUpdateOption.MatchingFolderProperties
            ElseIf UpdateAllRadio.Checked Then
                _folderOptions.TraverseFolderForUpdateAction = FolderUpdateOption.AllFolderProperties
            End If

            If CreateFoldersCheck.Checked Then
                _folderOptions.CreateUnavailableFolders = True
            Else
                _folderOptions.CreateUnavailableFolders = False
            End If


            ' Delete options are written even when the delete panel is hidden, so they keep the
            ' value Load selected.
            If DeleteNoneRadio.Checked Then
                _folderOptions.TraverseFolderForDeleteAction = FolderDeleteOption.DeleteFolder
            ElseIf DeleteAllRadio.Checked Then
                _folderOptions.TraverseFolderForDeleteAction = FolderDeleteOption.FailImport
            ElseIf DeleteMoveRadio.Checked Then
                _folderOptions.TraverseFolderForDeleteAction = FolderDeleteOption.SkipFolders
            ElseIf DeleteNoActionRadio.Checked Then
                _folderOptions.TraverseFolderForDeleteAction = FolderDeleteOption.NoAction
            End If
        Catch ex As Exception
            ' If Load never ran, _folderOptions is Nothing and the first assignment above throws.
            ' The exception is logged here and nothing is saved.
            Logging.LogHost.GetInstance().WriteToLog("FolderOptionsView", Utility.GetString(ResourceStrings.SaveEvent, ResourceStrings.Exception), ex.Message)
        Finally
            ' The base Save and the navigator's dirty flag run whether or not the options were
            ' written.
            MyBase.Save()
            Navigator.IsDirty = True
        End Try
    End Sub

    ''' <summary>
    ''' A radio group raises CheckedChanged on both the cleared button and the newly checked one, so
    ''' one click calls this twice; setting the flag again is harmless.
    ''' </summary>
    Private Sub ControlValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateFoldersCheck.CheckedChanged, UpdateNeverRadio.CheckedChanged, _
                                                UpdateIfNewerRadio.CheckedChanged, UpdateOverwriteRadio.CheckedChanged, UpdateAllRadio.CheckedChanged

        IsDirty = True
    End Sub
End Class


End Namespace
