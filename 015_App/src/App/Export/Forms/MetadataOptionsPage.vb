' Wizard page that edits the metadata part of an export task: the metadata file format, the file
' name mask, the late-creation flag and column-to-alternate-name mappings. Load copies the task's
' settings into the radio buttons, mask text box, check box and mapping list view, and Save copies
' the controls back through the two fields set in the constructor. Validate keeps the user from
' moving forward while the mask is blank. The macro builder and column mapping dialogs only change
' the controls, so their results reach the task when Save runs.
Imports WizardViews
Imports Lst=Pelvera.SPListX.Exporting.Model.MetadataOptions
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.Windows.Application.UI
Imports Logging
Imports AppEnvironment
Imports ActivityReports

Namespace App.Export.Forms
Public Class MetadataOptionsPage
    Inherits WizardViews.WizardPageBase
    Implements IWizardPage

    Private exportTask As TaskSettings
    ''' <summary>
    ''' Taken from exportTask.Metadata in the constructor; Load and Save read and write format, mask
    ''' choice and mask through this field.
    ''' </summary>
    Private metadataSettings As MetadataOptions
    Public Sub New(ByVal viewName As String, ByVal task As TaskSettings)
        MyBase.New(viewName)
        exportTask = task
        metadataSettings = exportTask.Metadata
        InitializeComponent()
    End Sub
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, where the navigator's next view name is the
            ' empty string.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            ' Going back skips Validate, so a blank mask never blocks leaving the page backward.
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        Try
            ' A format matching no case leaves the radio buttons as the designer set them;
            ' Excel_XML shares the XML button, and Save tells the two apart by the stored format.
            Select Case metadataSettings.MetadataFileFormat
                Case Lst.MetadataFileType.Csv
                    CsvFileOptions.Checked = True
                Case Lst.MetadataFileType.Mdb
                    MdbFileOptions.Checked = True
                Case Lst.MetadataFileType.Excel
                    XlsFileOptions.Checked = True
                Case Lst.MetadataFileType.XML
                    XmlFileOptions.Checked = True
                Case Lst.MetadataFileType.Excel_XML
                    XmlFileOptions.Checked = True
            End Select

            ' Preset conventions show their mask text; Other shows the stored custom mask, or the
            ' list-name-timestamp mask when that is empty; None leaves the text box as it was.
            Select Case metadataSettings.MetadataFileNameMaskSelection
                Case Lst.MetadataFileNameConventions.DocumentName
                    MetadataFileNameMaskTextBox.Text = ReportStrings.DocumentNameMask()
                Case Lst.MetadataFileNameConventions.ListName
                    MetadataFileNameMaskTextBox.Text = ReportStrings.ListNameMask()
                Case Lst.MetadataFileNameConventions.SiteName
                    MetadataFileNameMaskTextBox.Text = ReportStrings.SiteNameMask()
                Case Lst.MetadataFileNameConventions.ListName_Timestamp
                    MetadataFileNameMaskTextBox.Text = ReportStrings.ListNameTimestampMask()
                Case Lst.MetadataFileNameConventions.ListName_DateTime
                    MetadataFileNameMaskTextBox.Text = ReportStrings.ListNameDateTimeMask()
                Case Lst.MetadataFileNameConventions.Metadata
                    MetadataFileNameMaskTextBox.Text = ReportStrings.MetadataMask()
                Case Lst.MetadataFileNameConventions.Other
                    If Not String.IsNullOrEmpty(metadataSettings.MetadataFileNameMask) Then
                        MetadataFileNameMaskTextBox.Text = metadataSettings.MetadataFileNameMask
                    Else
                        MetadataFileNameMaskTextBox.Text = ReportStrings.ListNameTimestampMask()
                    End If
                Case Lst.MetadataFileNameConventions.None
            End Select

            CreateLMFCCheckBox.Checked = exportTask.Metadata.LateMetadateFileCreation

            ' Designer items in the list view are cleared only when the task has a name or
            ' headers; otherwise they stay and are saved as headers later.
            If Not String.IsNullOrEmpty(exportTask.GetTaskName()) Or exportTask.AlternateHeaders.Count > 0 Then
                ColumnMappingListView.Items.Clear()
            End If
            For Each header As AlternateHeader In exportTask.AlternateHeaders
                Dim lvi As New ListViewItem(header.ColumnName)
                lvi.SubItems.Add(header.AlternateName)
                ColumnMappingListView.Items.Add(lvi)
            Next
        Catch ex As Exception
            LogManager.Instance().WriteToLog(ReportStrings.MetadataOptionsLogSource(), ReportStrings.LoadLogLocation(), ex.Message)
        Finally
            ' Runs even when loading fails partway, after the exception message has been logged,
            ' so the page is always loaded by the base and marked dirty.
            MyBase.Load()
            IsDirty = True
        End Try
    End Sub

    Public Overrides Function Validate() As Boolean
        ' Whitespace-only text counts as blank.
        If MetadataFileNameMaskTextBox.Text.Trim().Length = 0 Then
            ShowValidationMessage(MetadataFileNameMaskTextBox, ReportStrings.FileNameMaskRequiredMessage(), ReportStrings.FileNameMaskRequiredCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    Public Overrides Sub Save()
        Try

            ' The first checked button wins, in the order Csv, Mdb, Excel, XML; if none is checked
            ' the stored format is unchanged.
            If CsvFileOptions.Checked = True Then
                metadataSettings.MetadataFileFormat = Lst.MetadataFileType.Csv
            ElseIf MdbFileOptions.Checked = True Then
                metadataSettings.MetadataFileFormat = Lst.MetadataFileType.Mdb
            ElseIf XlsFileOptions.Checked = True Then
                metadataSettings.MetadataFileFormat = Lst.MetadataFileType.Excel
            ElseIf XmlFileOptions.Checked = True AndAlso metadataSettings.MetadataFileFormat <> Lst.MetadataFileType.Excel_XML Then
                metadataSettings.MetadataFileFormat = Lst.MetadataFileType.XML
            ElseIf XmlFileOptions.Checked = True Then
                metadataSettings.MetadataFileFormat = Lst.MetadataFileType.Excel_XML
            End If

            ' Any non-blank mask, including a preset's own text, is saved as Other with the
            ' trimmed text; a blank box leaves both selection and mask unchanged.
            If Not String.IsNullOrEmpty(MetadataFileNameMaskTextBox.Text.Trim()) Then
                metadataSettings.MetadataFileNameMaskSelection = Lst.MetadataFileNameConventions.Other
                metadataSettings.MetadataFileNameMask = MetadataFileNameMaskTextBox.Text.Trim()
            End If

            metadataSettings.LateMetadateFileCreation = CreateLMFCCheckBox.Checked

            ' Headers are rebuilt in list order; an item with fewer than two subitems throws,
            ' which is logged and leaves only the headers added before it.
            exportTask.AlternateHeaders.Clear()
            For Each lvi As ListViewItem In ColumnMappingListView.Items
                Dim AlternateHeader As New AlternateHeader()
                AlternateHeader.ColumnName = lvi.SubItems(0).Text
                AlternateHeader.AlternateName = lvi.SubItems(1).Text
                exportTask.AlternateHeaders.Add(AlternateHeader)
            Next
        Catch ex As Exception
            LogManager.Instance().WriteToLog(ReportStrings.MetadataOptionsLogSource(), ReportStrings.SaveLogLocation(), ex.Message)
        Finally
            ' Base Save runs even after a logged failure.
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' Each change handler re-runs IsValid and marks the page dirty.
    ''' </summary>
    Private Sub FileFormatOptions_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles XlsFileOptions.CheckedChanged, XmlFileOptions.CheckedChanged, MdbFileOptions.CheckedChanged, CsvFileOptions.CheckedChanged
        IsValid()
        IsDirty = True
    End Sub

    Private Sub MetadataFileNameMaskTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MetadataFileNameMaskTextBox.TextChanged
        IsValid()
        IsDirty = True
    End Sub

    Private Sub showMacroBuilderDlgButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles showMacroBuilderDlgButton.Click
        Dim macroDialog As MacroBuilderDialog = Nothing
        Dim macroValues As Dictionary(Of String, String)
        Try
            ' Sample values the dialog pairs with each macro key; the third uses the task name
            ' when there is one.
            macroValues = New Dictionary(Of String, String)
            macroValues.Add(ReportStrings.MacroKey1(), ReportStrings.MacroSample1())
            macroValues.Add(ReportStrings.MacroKey2(), ReportStrings.MacroSample2())
            If Not String.IsNullOrEmpty(exportTask.GetTaskName()) Then
                macroValues.Add(ReportStrings.MacroKey3(), exportTask.GetTaskName())
            Else
                macroValues.Add(ReportStrings.MacroKey3(), ReportStrings.MacroSample3())
            End If
            ' The current time, formatted with the application's date-time format.
            macroValues.Add(ReportStrings.MacroKey4(), DateTime.Now.ToString(AppPaths.DateTimeFormat()))
            macroValues.Add(ReportStrings.MacroKey5(), ReportStrings.MacroSample5())
            macroValues.Add(ReportStrings.MacroKey6(), ReportStrings.MacroSample6())
            macroDialog = New MacroBuilderDialog(ReportStrings.MacroBuilderHeading(), Me.MetadataFileNameMaskTextBox.Text, macroValues)
            macroDialog.SupportsFileNameMacros = True
            DirectCast(macroDialog, Form).Text = ReportStrings.MacroBuilderDialogText()
            macroDialog.SetTemplateFieldLabels(ReportStrings.TemplateFieldLabel(), ReportStrings.MacroFieldLabel())
            macroDialog.SetMacroFieldParenthesis(MacroFieldParenthesis.DoubleBrace)
            If DirectCast(macroDialog, Form).ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Only OK replaces the mask; the new text raises TextChanged, which revalidates
                ' and marks the page dirty.
                Me.MetadataFileNameMaskTextBox.Text = macroDialog.GetMacroString()
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog(ReportStrings.MacroBuilderLogSource(), ReportStrings.MacroBuilderLogLocation(), ex.Message)
        Finally
            macroValues = Nothing
            ' The dialog is disposed even when building or showing it failed.
            If Not macroDialog Is Nothing Then
                DirectCast(macroDialog, IDisposable).Dispose()
                macroDialog = Nothing
            End If
        End Try
    End Sub

    Private Sub OptionValue_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        IsValid()
        IsDirty = True
    End Sub

    Private Sub SettingValue_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        IsValid()
        IsDirty = True
    End Sub

    Private Sub ControlValue_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        IsValid()
        IsDirty = True
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The dialog gets the current items and the task; Cancel leaves the list untouched.
        Using frm As New ColumnMappingDialog(ColumnMappingListView.Items, exportTask)
        If frm.ShowDialog(Me) = DialogResult.OK Then
            ' On OK the list is replaced with new items holding the first and second subitem text
            ' of each dialog item.
            ColumnMappingListView.Items.Clear()
            Try
                ColumnMappingListView.BeginUpdate()
                For Each results As ListViewItem In frm.ListViewItems
                    Dim itm As ListViewItem
                    itm = New ListViewItem(results.Text)
                    itm.SubItems.Add(results.SubItems(1).Text)
                    ColumnMappingListView.Items.Add(itm)
                Next
            Catch ex As Exception
                LogManager.Instance().WriteToLog(ReportStrings.ColumnMappingLogSource(), ReportStrings.ColumnMappingLogLocation(), ex.Message)
            Finally
                ' Paired with BeginUpdate in Finally so drawing resumes even if copying fails.
                ColumnMappingListView.EndUpdate()
            End Try
        End If
        End Using
    End Sub
End Class
End Namespace
