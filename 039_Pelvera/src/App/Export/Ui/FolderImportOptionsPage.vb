' Wizard page that copies a FolderOptions model onto radio buttons and a check box, and copies the
' user's choices back. Load reads the options from the task settings given to the constructor and
' sets the controls. Save turns the checked controls back into the model's boolean flags, and any
' control change marks the page dirty. The navigation properties decide whether Next, Back and
' Finish are offered from the navigator's neighbouring view names. Load must run before Save,
' because Save writes into the options object that Load fetched.
Namespace App.Export.Ui
''' <summary>
''' Wizard page for choosing whether a root folder is created, how much of the folder content
''' is imported and whether unavailable folders are created.
''' </summary>
Friend Class FolderImportOptionsPage
    Implements WizardFramework.IWizardPage

    Private m_folderOptions As Pelvera.XPlica.Exporting.Model.FolderOptions
    ''' <summary>
    ''' Source of the folder options; fixed at construction and read again on each Load.
    ''' </summary>
    Private ReadOnly m_taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings

    Friend Sub New(ByVal viewName As String, ByVal taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)

        m_taskSettings = taskSettings

        Call InitializeComponent()

        ' Shows the system information icon, scaled to 16 by 16 pixels, as a bitmap.
        InfoIconBox.Image = CType(New Drawing.Icon(System.Drawing.SystemIcons.Information, 16, 16).ToBitmap, Drawing.Image)

    End Sub

    ' Button change notifications

#Region "Control Button Validation"

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardFramework.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardFramework.IWizardPage.SupportsFinish
        Get
            ' An empty next view name means this is the last page, so Finish is offered instead of
            ' Next; SupportsNext uses the same test with the opposite result.
            If Navigator.NextViewName = String.Empty Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements WizardFramework.IWizardPage.SupportsBack
        Get
            If Navigator.PreviousViewName = String.Empty Then
                ' No back view
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardFramework.IWizardPage.SupportsNext
        Get
            If Navigator.NextViewName = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>
    ''' Moving back does not validate this page.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardFramework.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Loads the view with the values stored in the task settings.
    ''' </summary>
    Public Overrides Sub Load()
        Try
            ' Fetched again on every Load so the page reflects the current task settings.
            m_folderOptions = m_taskSettings.FolderOptions

            ' 1 - Create Root Folder
            NoRootFolderRadio.Checked = Not m_folderOptions.CreateRootFolder
            CreateRootFolderRadio.Checked = m_folderOptions.CreateRootFolder

            ' 2 - ExportOptions
            If m_folderOptions.DoNotImportAnyContent Then
                NoContentRadio.Checked = True
            ElseIf m_folderOptions.ImportFolderStructureOnly Then
                StructureOnlyRadio.Checked = True
            ElseIf m_folderOptions.ImportTopLevelOnly Then
                TopLevelOnlyRadio.Checked = True
            ElseIf m_folderOptions.ImportWithFolderStructure Then
                FolderStructureRadio.Checked = True
            Else
                FullImportRadio.Checked = True
            End If

            ' 3 - CreateUnavailableFolders
            CreateUnavailableFoldersCheckBox.Checked = m_folderOptions.CreateUnavailableFolders

        Catch ex As Exception
            ' Errors are logged by message only and do not reach the caller; the controls may be
            ' left partly set.
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.PageName(), ResourceStrings.LoadMethodName(), ex.Message)
        Finally
            ' Setting Checked above fires FormatChanged and sets IsDirty, so this base call must
            ' come last to undo that.
            MyBase.Load() ' Invoke base to set dirty to false
        End Try
    End Sub


    ''' <summary>
    ''' Saves the selected options to the model
    ''' </summary>
    Public Overrides Sub Save()
        ' If Load has not run, m_folderOptions is Nothing, the first assignment throws, and the
        ' error is only logged.
        Try
            ' 1 - Create Root Folder
            m_folderOptions.CreateRootFolder = CreateRootFolderRadio.Checked

            ' 2 - Export options 
            If TopLevelOnlyRadio.Checked Then
                m_folderOptions.ImportTopLevelOnly = True
                m_folderOptions.ImportWithFolderStructure = False
                m_folderOptions.ImportFolderStructureOnly = False
                m_folderOptions.DoNotImportAnyContent = False
            Else
                If FolderStructureRadio.Checked Then
                    m_folderOptions.ImportTopLevelOnly = False
                    m_folderOptions.ImportWithFolderStructure = True
                    m_folderOptions.ImportFolderStructureOnly = False
                    m_folderOptions.DoNotImportAnyContent = False
                Else
                    If FullImportRadio.Checked Then
                        m_folderOptions.ImportTopLevelOnly = False
                        m_folderOptions.ImportWithFolderStructure = False
                        m_folderOptions.ImportFolderStructureOnly = False
                        m_folderOptions.DoNotImportAnyContent = False
                    Else
                        If StructureOnlyRadio.Checked Then
                            m_folderOptions.ImportTopLevelOnly = False
                            m_folderOptions.ImportWithFolderStructure = True
                            m_folderOptions.ImportFolderStructureOnly = True
                            m_folderOptions.DoNotImportAnyContent = False
                        Else
                            ' Reached when none of the four other content radios is checked,
                            ' normally the no-content option.
                            m_folderOptions.ImportTopLevelOnly = False
                            m_folderOptions.ImportWithFolderStructure = False
                            m_folderOptions.ImportFolderStructureOnly = False
                            m_folderOptions.DoNotImportAnyContent = True
                        End If
                    End If
                End If
            End If

            ' 3 - CreateUnavailable Folders 
            m_folderOptions.CreateUnavailableFolders = CreateUnavailableFoldersCheckBox.Checked
        Catch ex As Exception
            ApplicationServices.AppHost.GetInstance().WriteToLog(ResourceStrings.PageName(), ResourceStrings.SaveMethodName(), ex.Message)
        Finally
            ' Runs even when a step above failed, so the page ends clean whether or not every flag
            ' was written.
            MyBase.Save() ' Invoke base to set dirty to false
        End Try
    End Sub


    ''' <summary>
    ''' One handler serves every option control; Load's own assignments also raise it, which is why
    ''' Load calls the base last.
    ''' </summary>
    Private Sub FormatChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NoRootFolderRadio.CheckedChanged, CreateRootFolderRadio.CheckedChanged, CreateUnavailableFoldersCheckBox.CheckedChanged, NoContentRadio.CheckedChanged, FolderStructureRadio.CheckedChanged, StructureOnlyRadio.CheckedChanged, FullImportRadio.CheckedChanged, TopLevelOnlyRadio.CheckedChanged
        ' Set to true when an option is changed
        IsDirty = True
    End Sub
End Class
End Namespace
