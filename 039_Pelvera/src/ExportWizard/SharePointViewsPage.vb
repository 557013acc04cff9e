Imports System.Windows.Forms
Imports Pelvera.XPlica.Common
Imports Pelvera.XPlica.Exporting.Model

Namespace ExportWizard
Friend Class SharePointViewsPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPage

    Private taskSettings As TaskSettings
    Private metadata As MetadataSettings

    Friend Sub New(ByVal controlHelpFileSection As String, ByVal task As TaskSettings)
        MyBase.New(controlHelpFileSection)
        taskSettings = task
        metadata = taskSettings.Metadata
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' This property return true, So that the wizard cancel button will be enabled.
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' This property return true or false based on either navigator object next view name
    ''' is a blank string. In both the cases, finish button will be enabled or disabled.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' This property return true or false based on either navigator object previous view name
    ''' is a blank string. In both the cases, back button will be enabled or disabled
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' This property return true or false based on either navigator object next view name
    ''' is a blank string. In both the cases, next button will be enabled or disabled.
    ''' </summary>
    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    ''' <summary>
    ''' This property is added for the to avoid the validation while click the back button.
    ''' </summary>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            ' Back skips Validate, so the user can leave with an empty selection.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Init the controls from the metadata settings
    ''' </summary>
    Public Overrides Sub Load()
        Try
            ' AllViewsRadio stands for ExportSharePointViewsOptions.DoNotExport and NoViewsRadio for All,
            ' in both Load and Save.
            Select Case metadata.ExportSharePointViews
                Case ExportSharePointViewsOptions.DoNotExport
                    AllViewsRadio.Checked = True
                Case ExportSharePointViewsOptions.ExportAll
                    NoViewsRadio.Checked = True
                Case ExportSharePointViewsOptions.ExportSelected
                    ' This must be checked before the text is set: its CheckedChanged enables the
                    ' box, so the TextChanged from the next line clears Tag and the loaded views
                    ' are no longer treated as the prompt.
                    SelectViewsRadio.Checked = True

                    ViewsTextBox.Text = ""
                    ' add selected views to the text box.
                    Dim view As String
                    ' Blank entries, which Save can store, are skipped here.
                    For Each view In taskSettings.Metadata.Views
                        view = view.Trim()
                        If Not (view = String.Empty) Then
                            ViewsTextBox.AppendText(view & WIN_NEW_LINE)
                        End If
                    Next
                    ViewsTextBox.SelectionStart = 0

            End Select
            ' Unknown values leave the radio buttons as the designer set them.
            Select Case metadata.viewOption
                Case MetadataSettings.ExistingViewSettingsOptions.DontOverwrite
                    KeepExistingRadio.Checked = True
                Case MetadataSettings.ExistingViewSettingsOptions.Overwrite
                    ReplaceExistingRadio.Checked = True
            End Select
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(FormView, Strings2.GetLogSource(), ex.Message)
        Finally
            ' Runs even when loading fails; the error is only logged.
            MyBase.Load()
        End Try
    End Sub

    ''' <summary>
    ''' Validate the controls based on the values.
    ''' </summary>
    Public Overrides Function Validate() As Boolean

        If ViewsTextBox.Enabled Then
            ' A non-empty Tag means the box still shows the prompt, so the prompt never counts as
            ' a selection.
            If ViewsTextBox.Tag <> String.Empty Then
                ViewsTextBox.Text = String.Empty
            End If
            If ViewsTextBox.Text.Trim = String.Empty Then
                ShowError(ViewsTextBox, ExportLeftPanelMsg, SelectLibraryErrorMsg_92, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ViewsTextBox.Focus()
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' This function save the dialog controls value to metadata settings.
    ''' </summary>
    Public Overrides Sub Save()

        Try

            If AllViewsRadio.Checked Then
                taskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.DoNotExport
                taskSettings.Metadata.Views.Clear()

            ElseIf NoViewsRadio.Checked Then
                taskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.ExportAll
                taskSettings.Metadata.Views.Clear()

            ElseIf SelectViewsRadio.Checked Then
                taskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.ExportSelected
                taskSettings.Metadata.Views.Clear()
                ' Lines end in CR LF, so splitting on CR leaves a leading LF that Trim removes.
                ' Example: "A" CR LF "B" gives "A" and "B". Blank lines are stored as empty
                ' strings.
                Dim folderArray As String() = ViewsTextBox.Text.Trim().Split(Chr(13))
                For iIndex = 0 To folderArray.Length - 1 Step 1
                    Dim folder As String = folderArray(iIndex)
                    taskSettings.Metadata.Views.Add(folder.Trim)
                Next

            Else
                taskSettings.Metadata.ExportSharePointViews = ExportSharePointViewsOptions.DoNotExport
                taskSettings.Metadata.Views.Clear()
            End If

            'Option for views that already exist.
            If ReplaceExistingRadio.Enabled Then
                If KeepExistingRadio.Checked Then
                    taskSettings.Metadata.viewOption = MetadataSettings.ExistingViewSettingsOptions.DontOverwrite
                Else : taskSettings.Metadata.viewOption = MetadataSettings.ExistingViewSettingsOptions.Overwrite
                End If
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(FormView, LogMethodName.Save, ex.Message)
        Finally
            MyBase.Save()
        End Try

    End Sub

#Region " Events - Private "

    ''' <summary>
    ''' Focusing the box clears the prompt before the user types.
    ''' </summary>
    Private Sub FolderAdded(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewsTextBox.GotFocus

        SetViewFormat()

    End Sub

    Private Sub SetRadioButonChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoViewsRadio.CheckedChanged, AllViewsRadio.CheckedChanged, SelectViewsRadio.CheckedChanged
        IsDirty = True
        RaiseItemChanged()
        SetViewMessage()
    End Sub

    Private Sub SetIsDirtyTxtBoxText(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewsTextBox.TextChanged
        SetViewFormat()
        IsDirty = True
        RaiseItemChanged()
    End Sub

    Private Sub SetViewMessage()
        ' A non-empty Tag marks the prompt, shown in grey text.
        If ViewsTextBox.Tag = String.Empty Then
            ViewsTextBox.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
        Else : ViewsTextBox.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.GrayText)
        End If
        ViewsTextBox.Enabled = SelectViewsRadio.Checked
        ViewsNoteLabel.Enabled = SelectViewsRadio.Checked
        ' How existing views are handled applies only when some views are exported.
        ExistingViewsLabel.Enabled = Not AllViewsRadio.Checked
        ExistingViewsPanel.Enabled = Not AllViewsRadio.Checked
    End Sub
    Private Sub SetViewFormat()
        If ViewsTextBox.Enabled Then
            ' The prompt is cleared only once the box is enabled, so a disabled box keeps it.
            If ViewsTextBox.Tag <> String.Empty Then
                ViewsTextBox.Tag = String.Empty
                ViewsTextBox.Text = String.Empty
            End If
        End If
        SetViewMessage()
    End Sub

#End Region

End Class
End Namespace
