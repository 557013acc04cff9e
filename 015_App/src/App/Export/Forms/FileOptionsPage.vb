' Lets a wizard page edit an export task's file options: keeping created and modified dates, the
' overwrite behaviour, and a file-name mask built from macros. The constructor caches the task's
' FileOptions, and every later step works on that object. Load copies its values into the controls
' and Save copies them back. Validate checks the mask text only while the rename option is
' selected, and the macro builder button rewrites that text. The radio handler and the text-change
' handler keep the mask panel and error markers in step with what the user picks.
#Region "Import Namespaces"

Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.Windows.Application.UI
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Resources
Imports System.Drawing

#End Region

Namespace App.Export.Forms
''' <summary>
''' Wizard page whose IViewEx properties report which navigation buttons apply, based on the
''' navigator's previous and next view names.
''' </summary>
Friend Class FileOptionsPage : Inherits WizardPageBase : Implements IViewEx

#Region "Variable Declaration"

    Private m_TaskSettings As TaskSettings
    ''' <summary>
    ''' Set once in the constructor from m_TaskSettings.FileOptions; Load, Save and the handlers all
    ''' read and write this object instead of fetching the options again.
    ''' </summary>
    Private storeFileSystemOptions As FileOptions

#End Region

#Region "Constructors"

    Friend Sub New(ByVal viewName As String, ByVal taskSettings As TaskSettings)
        MyBase.New(viewName)
        InitializeComponent()
        Me.m_TaskSettings = taskSettings
        Me.storeFileSystemOptions = Me.m_TaskSettings.FileOptions
        ' The Using disposes only the Icon; ToBitmap makes its own Bitmap, so the picture box
        ' image stays valid afterwards.
        Using infoIcon As New Icon(SystemIcons.Information, 16, 16)
            Me.AlternateFileMaskPictureBox.Image = infoIcon.ToBitmap
        End Using
    End Sub

#End Region

#Region "Properties"

    Public Overloads ReadOnly Property SupportsCancel() As Boolean Implements IViewEx.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public Overloads ReadOnly Property SupportsFinish() As Boolean Implements IViewEx.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the navigator has no next view name.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IViewEx.SupportsBack
        Get
            Return Not (Me.Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IViewEx.SupportsNext
        Get
            Return Not (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IViewEx.ValidateOnBack
        Get
            ' False means moving back does not have to pass Validate, so an unfinished mask does
            ' not trap the user on this page.
            Return False
        End Get
    End Property
#End Region

#Region "Overridden Methods"

    Public Overrides Sub Load()
        MyBase.Load()
        Me.RetainCreatedDateCheckBox.Checked = storeFileSystemOptions.RetainCreatedDate
        Me.RetainModifiedDateCheckBox.Checked = storeFileSystemOptions.RetainModifiedDate
        ' With masking on, the text box shows the stored name, or the default when there is none.
        ' A stored name without m_OpeningCurlyBrace gets it put in front: a stored "Report" shows
        ' as m_OpeningCurlyBrace & "Report", so the name still passes the brace test in
        ' ValidateMaskTextBoxText.
        If storeFileSystemOptions.FileMaskingOption Then
            MaskPanel.Enabled = True
            FileMaskRadioButton.Checked = True
            If String.IsNullOrEmpty(storeFileSystemOptions.AlternateFileName) Then
                AlternateFileNameMaskTextBox.Text = m_DefaultNewFileNameValue
            Else
                If storeFileSystemOptions.AlternateFileName.Contains(m_OpeningCurlyBrace) Then
                    AlternateFileNameMaskTextBox.Text = storeFileSystemOptions.AlternateFileName
                Else
                    AlternateFileNameMaskTextBox.Text = m_OpeningCurlyBrace & storeFileSystemOptions.AlternateFileName
                End If
            End If
        Else
            ' The overwrite radios are set only when the stored name is empty or one overwrite
            ' flag is true. A non-empty name with both flags false leaves the radios as the
            ' designer set them.
            If String.IsNullOrEmpty(storeFileSystemOptions.AlternateFileName) Or storeFileSystemOptions.FileDoNotOverWriteOption Or storeFileSystemOptions.FileOverWriteOption Then
                MaskPanel.Enabled = False
                DoNotOverwriteRadioButton.Checked = storeFileSystemOptions.FileDoNotOverWriteOption
                OverwriteRadioButton.Checked = storeFileSystemOptions.FileOverWriteOption
            End If
        End If
        ' Set on every load, so the page counts as changed even if the user edits nothing.
        Me.IsDirty = True
    End Sub

    Public Overrides Sub Save()
        storeFileSystemOptions.RetainCreatedDate = RetainCreatedDateCheckBox.Checked
        storeFileSystemOptions.RetainModifiedDate = RetainModifiedDateCheckBox.Checked
        storeFileSystemOptions.FileDoNotOverWriteOption = DoNotOverwriteRadioButton.Checked
        storeFileSystemOptions.FileOverWriteOption = OverwriteRadioButton.Checked
        storeFileSystemOptions.FileMaskingOption = FileMaskRadioButton.Checked
        ' Trimmed and saved even when masking is off, so a mask typed earlier is kept in the
        ' settings.
        storeFileSystemOptions.AlternateFileName = AlternateFileNameMaskTextBox.Text.Trim()
        MyBase.Save()
    End Sub

    Private Sub FileMaskRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FileMaskRadioButton.CheckedChanged
        ' Uses the same fill-in logic as Load but reads the stored AlternateFileName, not the
        ' current text. Reselecting the option therefore replaces any unsaved typing with the
        ' saved value or the default.
        If FileMaskRadioButton.Checked Then
            MaskPanel.Enabled = True
            If String.IsNullOrEmpty(storeFileSystemOptions.AlternateFileName) Then
                AlternateFileNameMaskTextBox.Text = m_DefaultNewFileNameValue
            Else
                If storeFileSystemOptions.AlternateFileName.Contains(m_OpeningCurlyBrace) Then
                    AlternateFileNameMaskTextBox.Text = storeFileSystemOptions.AlternateFileName
                Else
                    AlternateFileNameMaskTextBox.Text = m_OpeningCurlyBrace & storeFileSystemOptions.AlternateFileName
                End If
            End If
        Else
            MaskPanel.Enabled = False

        End If
    End Sub

    Public Overrides Function Validate() As Boolean
        ' Passes the trimmed mask; the helper also reads the text box directly for its own checks.
        If Not Me.ValidateMaskTextBoxText(AlternateFileNameMaskTextBox.Text.Trim()) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Mask checks, including the final blank check below, run only while the rename option is
    ''' selected.
    ''' </summary>
    Private Function ValidateMaskTextBoxText(ByVal maskTextBoxText As String) As Boolean
        Dim resultantString As String
        Dim valid As Boolean = True
        ' When another radio is selected, the mask checks are skipped and valid stays True.
        If FileMaskRadioButton.Checked Then
            If String.IsNullOrEmpty(AlternateFileNameMaskTextBox.Text.Trim()) Then
                MessageBox.Show(m_EmptyMaskMsg, m_InformationMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                FormViewError.SetError(AlternateFileNameMaskTextBox, m_EmptyMaskErrorMsg)
                AlternateFileNameMaskTextBox.Focus()
                valid = False
            Else
                ' A mask with no m_OpeningCurlyBrace is refused and marked with the error
                ' provider, because a usable mask must hold at least one macro field.
                If AlternateFileNameMaskTextBox.Text.Contains(m_OpeningCurlyBrace) Then
                    Try
                        ' A mask holding characters that are illegal in file names is refused.
                        ' Path-illegal characters and the macro delimiters are then stripped before
                        ' ValidFileName is called, and the mask is judged on what remains.
                        If maskTextBoxText.IndexOfAny(m_PresentIllegalFileCharacters.ToCharArray()) >= 0 Then
                            MessageBox.Show(String.Format(m_InvalidTextInTheFileMaskTextbox, m_SpecialCharacters), m_InformationMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            AlternateFileNameMaskTextBox.Focus()
                            Return False
                        End If
                        maskTextBoxText = maskTextBoxText.Replace(m_BackSlashCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_ForwardSlashCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_DoubleQuotesCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_AsteriskCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_ColonCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_QuestionMarkCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_LeftAngularBracketCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_RightAngularBracketCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_PipeCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_FullStopCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_ReservedMacroCharacter, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_ClosingCurlyBrace, String.Empty)
                        maskTextBoxText = maskTextBoxText.Replace(m_OpeningCurlyBrace, String.Empty)
                        ' ValidFileName sees only what is left after stripping, so a mask made
                        ' only of macros and delimiters is judged on its remaining literal text.
                        If Not AppEnvironment.AppPaths.ValidFileName(maskTextBoxText) Then
                            MessageBox.Show(String.Format(m_InvalidTextInTheFileMaskTextbox, m_SpecialCharacters), m_InformationMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            AlternateFileNameMaskTextBox.Focus()
                            valid = False
                        End If
                    Catch ex As Exception
                        Logging.LogManager.Instance().WriteToLog(ServicesNamespaceName, ValidateMaskTextBoxTextMethodName, ex.Message)
                    End Try
                Else
                    MessageBox.Show(m_InvalidInputForFileMaskTextBox, m_InformationMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    FormViewError.SetError(AlternateFileNameMaskTextBox, m_InvalidInputForFileMaskTextBox)
                    AlternateFileNameMaskTextBox.Focus()
                    valid = False
                End If
            End If
        Else
            valid = True
        End If
        ' Only opening braces are removed here. Text such as a lone m_OpeningCurlyBrace passes the
        ' empty check above but strips to nothing, so this message can appear after an earlier one
        ' in the same call.
        resultantString = AlternateFileNameMaskTextBox.Text.Trim()
        resultantString = resultantString.Replace(m_OpeningCurlyBrace, String.Empty)
        If FileMaskRadioButton.Checked AndAlso String.IsNullOrWhiteSpace(resultantString) Then
            MessageBox.Show(m_EmptyMaskWithoutSpecialCharacters, m_InformationMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            valid = False
        End If
        Return valid
    End Function

    Private Sub showAlternateFileNameMaskButton_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles showAlternateFileNameMaskButton.Click

        ' Declared before the Try so the Finally block can dispose the dialog whether it was shown
        ' or an exception came first.
        Dim iptb As MacroBuilderDialog = Nothing
        Dim parameterCollection As Dictionary(Of String, String)
        Try
            ' Maps each macro name to a sample value so the builder dialog has something to show
            ' for each macro.
            parameterCollection = New Dictionary(Of String, String)
            ' When the task has no list name yet, NamedTask is used as the sample value.
            If (Not String.IsNullOrEmpty(Me.m_TaskSettings.SharePointListName())) Then
                parameterCollection.Add(SharePointListNameMacroConstant, Me.m_TaskSettings.SharePointListName())
            Else
                parameterCollection.Add(SharePointListNameMacroConstant, NamedTask)
            End If
            ' The current time uses the format from AppPaths.CurrentDateFormatMacro; the
            ' item-created samples use DefaultDateFormat, so the two can look different.
            parameterCollection.Add(CurrentDateAndTimeMacroConstant, DateTime.Now.ToString(AppEnvironment.AppPaths.CurrentDateFormatMacro()))
            parameterCollection.Add(UserNameMacroConstant, m_GivenUserDisplayNameMacroSupport)
            parameterCollection.Add(FirstItemCreatedDateTimeMacroConstant, DateTime.Now.ToString(DefaultDateFormat))
            parameterCollection.Add(CurrentItemCreatedDateTimeMacroConstant, DateTime.Now.ToString(DefaultDateFormat))
            parameterCollection.Add(ReportIdMacroConstant, DefaultNewReportIdentificationNumber)
            parameterCollection.Add(FileNumberMacroConstant, DefaultNewReportFileNumber)
            parameterCollection.Add(CurrentListCreatedDateMacroConstant, m_GivenUserDisplayNameMacroSupport)
            ' Sheet and worksheet macros are offered only when the workbook type differs from
            ' WorkbookTypeColumnConstant; otherwise the dialog does not list them.
            If (Me.m_TaskSettings.WorkbookType() <> WorkbookTypeColumnConstant) Then
                parameterCollection.Add(SheetNumberMacroConstant, SheetNumberDefaultValue)
                parameterCollection.Add(SheetName, SheetNameDefaultValue)
                parameterCollection.Add(CurrentListNameMacroConstant, m_GivenUserDisplayNameMacroSupport)
                parameterCollection.Add(SimpleDataWorkSheetName, SimpleDataWorkSheetNameDefaultValue)
                parameterCollection.Add(WorkSheetTitleMacroConstant, WorkSheetTitleDefaultValue)
            End If
            ' The dialog starts from the current trimmed mask, so the user edits the existing text
            ' rather than starting over.
            iptb = New MacroBuilderDialog(FileMaskMacroFormTitle, AlternateFileNameMaskTextBox.Text.Trim(), parameterCollection)
            iptb.MacroOnly = True
            iptb.Text = MacroCaption
            iptb.SetFieldLabel(OpeningCurlyBraceCharacter, ClosingCurlyBraceCharacter)
            iptb.AllowedFields = MacroFieldParenthesis.Curly
            ' Uses the same m_PresentIllegalFileCharacters set that ValidateMaskTextBoxText
            ' rejects, so text built in the dialog meets the same character rule.
            iptb.IllegalCharacters = m_PresentIllegalFileCharacters
            ' Only OK replaces the mask and clears error markers; Cancel leaves the text box
            ' unchanged.
            If (iptb.ShowDialog() = DialogResult.OK) Then
                AlternateFileNameMaskTextBox.Text = iptb.CurrentText()
                FormViewError.Clear()
            End If
        Catch ex As Exception
            ' Failures are logged under ViewsNamespaceName and not shown to the user; the mask
            ' keeps its previous text.
            Logging.LogManager.Instance().WriteToLog(ViewsNamespaceName, showAlternateFileNameMaskButtonClickMethodName, ex.Message)
        Finally
            parameterCollection = Nothing
            If Not iptb Is Nothing Then
                iptb.Dispose()
                iptb = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears the error provider on any edit and on any change of the mask radio, so a marker from
    ''' a failed Validate disappears as soon as the user responds.
    ''' </summary>
    Private Sub AlternateFileNameMaskTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles AlternateFileNameMaskTextBox.TextChanged, FileMaskRadioButton.CheckedChanged
        FormViewError.Clear()
    End Sub

#End Region

End Class
End Namespace
