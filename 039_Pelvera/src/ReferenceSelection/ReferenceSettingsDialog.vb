' Lets the user choose how reference columns are set for a task (one common column, a named
' template, or per-row specific references) and writes that choice back into the shared
' TaskSettings when OK is pressed. The Shown handler reads the stored option into the radio
' buttons and panels, and radio changes then toggle the panels and load templates. Slow work is
' started through Notifier.RunProcess with a process name, and Notifier_BusyState dispatches on
' that name. It either loads a remote list's fields from a URL or checks the batch metadata table.
' Field names from either source fill AvailableFieldsListBox, and the selected names are joined
' into the reference text. UrlTextBox.Tag holds the last URL that was fetched, so Go skips
' reloading the same address.
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Office.SharePoint.Remoting.RequestManagement
Imports App.Export.Ui
Imports App.Levels
Imports ApplicationServices
Imports WizardFramework
Imports SiteServices
Imports ControlHost
Imports r61hVZ
Imports TlkZxZ

Namespace ReferenceSelection
Partial Public Class ReferenceSettingsDialog

#Region "Fields"
    ''' <summary>
    ''' Set by the batch metadata check in Notifier_BusyState; metadataStatus is passed into that
    ''' same check.
    ''' </summary>
    Private isValidMetadata As Boolean = False
    Private metadataStatus As Long = 0
    ''' <summary>
    ''' Shared task settings, read when the dialog is shown and written only by PopulateOptions, so
    ''' the caller sees the result on the same object.
    ''' </summary>
    Private settings As TaskSettings
    Private credentials As System.Net.ICredentials
    ''' <summary>
    ''' Row and cell values captured on every grid cell click, then consumed by EditReferenceColumn.
    ''' </summary>
    Private currentRow As DataGridViewRow = Nothing
    Private sourceUrl As String = String.Empty
    Private sourceReference As String = String.Empty
    Private itemType As String = String.Empty
    ''' <summary>
    ''' Declared WithEvents so the Handles clause on Notifier_BusyState is bound to this instance.
    ''' </summary>
    Private WithEvents Notifier As BackgroundTask = New BackgroundTask(True)
    Private firstLoad As Boolean = True
    Private currentUser As String = String.Empty
    ''' <summary>
    ''' Built once, on first use, by GetReferenceColumnTemplates and refilled by
    ''' PopulateReferenceColumnsSettings; stays Nothing until the template option is first checked.
    ''' </summary>
    Private templateTable As DataTable
    Private templateRow As DataRow
#End Region

#Region "Constructor"
    ''' <summary>
    ''' currentListResult is cleared before the designer controls are created, so an earlier
    ''' form-type result never carries over.
    ''' </summary>
    Public Sub New(ByVal taskSettings As TaskSettings)
        Me.currentListResult = Nothing

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.settings = taskSettings
        ' Combines domain and user name with a resource separator between them.
        Me.currentUser = System.Environment.UserDomainName & ResourceStrings.Ѕ() & System.Environment.UserName
        Me.firstLoad = True

    End Sub
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Does the work for each RunProcess call; e.ProcessName chooses the branch. The name cyn comes
    ''' from GoButton_Click and dja from GetReferenceColumnsView; any other name only shows the
    ''' status text.
    ''' </summary>
    Private Sub Notifier_BusyState(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles Notifier.BusyState

        Me.Notifier.ShowStatusText(ResourceStrings.cyy())
        Dim selectedCommandName As String = e.ProcessName
        If selectedCommandName = ResourceStrings.cyn() Then
            Me.LoadListFields(Me.UrlTextBox.Text.Trim())
        ElseIf selectedCommandName = ResourceStrings.dja() Then
            Me.Notifier.ShowStatusText(ResourceStrings.bls())
            Me.Notifier.SetMarqueeStyle(True)
            ' The check result lands in isValidMetadata, while the field list itself is rebuilt
            ' later by GetReferenceColumnsView from Lookup.ContentTable.
            Me.isValidMetadata = Me.settings.Lookup.IsValidMetadataTable(Me.settings.BatchOptions.BatchFileName, Me.settings.BatchOptions.BatchSheetName, Me.metadataStatus)
        End If

    End Sub


    ''' <summary>
    ''' One handler serves all three radio buttons, and each panel and its controls follow their own
    ''' button's Checked state, so only the checked option's controls are visible and enabled.
    ''' </summary>
    Private Sub ReferenceOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsePredefinedTemplateRadioButton.CheckedChanged, UseCommonReferenceRadioButton.CheckedChanged, UseSpecificReferenceRadioButton.CheckedChanged

        Me.SpecificReferencePanel.Visible = Me.UseSpecificReferenceRadioButton.Checked
        Me.UniqueReferencePanel.Visible = Me.UseCommonReferenceRadioButton.Checked
        Me.TemplatePanel.Visible = Me.UsePredefinedTemplateRadioButton.Checked
        Me.TemplateButton.Enabled = Me.UsePredefinedTemplateRadioButton.Checked 'Enabled true if UsePredefinedTemplateRadioButton is checked
        Me.TemplateNameComboBox.Enabled = Me.UsePredefinedTemplateRadioButton.Checked
        Me.TemplateLabel.Enabled = Me.UsePredefinedTemplateRadioButton.Checked
        Me.CommonReferenceLabel.Enabled = Me.UseCommonReferenceRadioButton.Checked
        Me.CommonReferenceComboBox.Enabled = Me.UseCommonReferenceRadioButton.Checked
        Me.CommonReferenceTextBox.Enabled = Me.UseCommonReferenceRadioButton.Checked

        ' Templates load only when the template option is on. The table must exist before the
        ' combo is filled, because selecting a combo item fires PopulateReferenceColumnsSettings,
        ' which writes into templateTable.
        If Me.UsePredefinedTemplateRadioButton.Checked Then
            Me.GetReferenceColumnTemplates()
            Me.GetCommonReferenceColumnTemplates()
        End If

    End Sub


    ''' <summary>
    ''' Opens the template manager modally; the form is disposed in Finally whether it closes
    ''' normally or throws.
    ''' </summary>
    Private Sub TemplateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TemplateButton.Click

        Dim form As CharacterMappingTemplateForm = Nothing
        Try
            form = New CharacterMappingTemplateForm
            form.ShowDialog()
            Me.GetCommonReferenceColumnTemplates() 'Repopulate combobox after managing templates
        Catch ex As System.Exception
            ' Errors are both shown to the user and logged, and the dialog stays open.
            MessageBox.Show(ex.Message, AppHost.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dit(), ResourceStrings.dji(), ex.Message)
        Finally
            If form IsNot Nothing Then form.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Fields are reloaded only if the URL is non-empty, differs from the last fetched URL kept in
    ''' Tag, and is well formed; otherwise the current list stays.
    ''' </summary>
    Private Sub GoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoButton.Click

        If Me.ValidateInput Then
            If Me.UrlTextBox.Tag <> Me.UrlTextBox.Text Then
                If Me.IsUrlWellFormed() Then
                    Me.Notifier.RunProcess(Me, ResourceStrings.cyn(), Nothing)
                End If
            End If
        End If
        ' Refreshed even when no reload happened, so the button matches whatever the list box
        ' holds.
        Me.SetReferenceButton.Enabled = (Me.AvailableFieldsListBox.Items.Count > 0)

    End Sub

    ''' <summary>
    ''' Any cell content click records the row's URL, reference and item type, but only clicks in a
    ''' button column open the editor.
    ''' </summary>
    Private Sub ReferenceColumnSettingsView_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ReferenceColumnSettingsView.CellContentClick

        Me.currentRow = Me.ReferenceColumnSettingsView.CurrentRow
        Me.sourceUrl = CStr(Me.currentRow.Cells(ResourceStrings.djh()).Value)
        Me.sourceReference = CStr(Me.currentRow.Cells(ResourceStrings.djf()).Value)
        Me.itemType = CStr(Me.currentRow.Cells(ResourceStrings.dcm()).Value)
        If TypeOf Me.ReferenceColumnSettingsView.Columns(e.ColumnIndex) Is System.Windows.Forms.DataGridViewButtonColumn Then
            Me.EditReferenceColumn(Me.sourceUrl, Me.sourceReference)
        End If

    End Sub

    Private Sub TemplateNameComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TemplateNameComboBox.SelectedIndexChanged

        ' Each template change rebuilds the mapping grid from the catalog.
        Me.PopulateReferenceColumnsSettings()

    End Sub

    Private Sub LoadButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadButton.Click

        Me.GetReferenceColumnsView()

    End Sub

    Private Sub SetReferenceButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetReferenceButton.Click

        ' At least one selected field is required, which SetReferenceText relies on.
        If Me.AvailableFieldsListBox.SelectedItems.Count = 0 Then
            MessageBox.Show(ResourceStrings.cyu(), AppHost.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Me.SetReferenceText()
        End If

    End Sub


    Private Sub ReferenceSettingsDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' Applies the stored settings to the controls each time the dialog is shown.
        Me.ValidateSpecificReferenceOption()

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' An invalid choice leaves the dialog open with a message; setting DialogResult closes the
        ' modal dialog with OK.
        If Me.ValidateOptions Then
            Me.PopulateOptions()
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub UrlTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UrlTextBox.TextChanged

        ' Any edit clears the remembered URL, so Go reloads even if the text is typed back to the
        ' same address.
        Me.UrlTextBox.Tag = ""

    End Sub

    ''' <summary>
    ''' Batch tasks, recognised by their task type, get the batch-file controls and lose the
    ''' specific-reference option. Other tasks keep that option, bound to
    ''' ReferenceSettings.ContentTable. Then each option's controls are enabled from the stored
    ''' ReferenceColumnOption. Example: a non-batch task stored as Common hides and unchecks the
    ''' specific option, shows the common panel and puts the stored ReferenceColumn in the combo.
    ''' </summary>
    Private Sub ValidateSpecificReferenceOption()

        Dim batchReferenceOption As Boolean = (DirectCast(Me.settings, TaskBase).GetTaskType() = ResourceStrings.baj())

        Me.BatchFileLabel.Enabled = batchReferenceOption
        Me.LoadButton.Enabled = batchReferenceOption
        Me.BatchFileTextBox.Enabled = batchReferenceOption

        If batchReferenceOption Then
            Me.BatchFileTextBox.Text = Me.settings.BatchOptions.BatchFileName
        End If

        Me.SpecificReferencePanel.Visible = Not batchReferenceOption
        Me.UseSpecificReferenceRadioButton.Visible = Not batchReferenceOption
        If Not batchReferenceOption Then
            Dim flag As Boolean = (Me.settings.ItemOptions.ReferenceColumnOption = ReferenceColumnOption.Individual)
            Me.SpecificReferencePanel.Visible = flag
            ' Setting Checked raises ReferenceOption_CheckedChanged when the value changes, so the
            ' template branch below can load templates as a side effect.
            Me.UseSpecificReferenceRadioButton.Checked = flag
            Me.ReferenceColumnSettingsView.DataSource = Me.settings.ReferenceSettings.ContentTable
        End If

        Dim same As Boolean = (Me.settings.ItemOptions.ReferenceColumnOption = ReferenceColumnOption.Common)
        Me.UniqueReferencePanel.Visible = same
        Me.UseCommonReferenceRadioButton.Checked = same
        Me.CommonReferenceLabel.Enabled = same
        Me.CommonReferenceComboBox.Enabled = same
        Me.CommonReferenceTextBox.Enabled = same
        Me.CommonReferenceComboBox.Text = Me.settings.ItemOptions.ReferenceColumn
        Me.SetReferenceButton.Enabled = (Me.AvailableFieldsListBox.Items.Count > 0)

        Dim sameTemplate As Boolean = (Me.settings.ItemOptions.ReferenceColumnOption = ReferenceColumnOption.Template)
        Me.TemplatePanel.Visible = sameTemplate
        Me.UsePredefinedTemplateRadioButton.Checked = sameTemplate
        Me.TemplateButton.Enabled = sameTemplate
        Me.TemplateLabel.Enabled = sameTemplate
        Me.TemplateNameComboBox.Enabled = sameTemplate

    End Sub

    ''' <summary>
    ''' The row's item type is parsed as an integer ReferenceLevel. User selects Single mode and the
    ''' three text-like levels select Multiple; any other level keeps the previous mode. Only in
    ''' Single mode is the chosen ReferenceUrls copied back into the row's reference cell. Failures
    ''' are logged without a message, and the form is always disposed.
    ''' </summary>
    Private Sub EditReferenceColumn(ByVal url As String, ByRef referenceColumn As String)

        Dim level As ReferenceLevel = CType(CInt(Me.itemType), ReferenceLevel)
        Select Case level
            Case ReferenceLevel.User
                Me.settings.ItemOptions.SpecificReferenceOption = SpecificReferenceOptionLevel.[Single]
            Case ReferenceLevel.SingleLine, ReferenceLevel.Choice, ReferenceLevel.MultiLine
                Me.settings.ItemOptions.SpecificReferenceOption = SpecificReferenceOptionLevel.Multiple
        End Select

        Dim selectionForm As ReferenceSelectionForm = Nothing
        Try
            selectionForm = New ReferenceSelectionForm(Me.settings, url)
            selectionForm.ReferenceUrls = Me.sourceReference
            If selectionForm.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                If Me.settings.ItemOptions.SpecificReferenceOption = SpecificReferenceOptionLevel.[Single] Then
                    Me.currentRow.Cells(ResourceStrings.djf()).Value = selectionForm.ReferenceUrls
                End If
            End If
        Catch ex As System.Exception
            AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dit(), ResourceStrings.djg(), ex.Message)
        Finally
            If selectionForm IsNot Nothing Then selectionForm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' On the first call, creates an auto-increment key column and two mapping columns, then binds
    ''' the table to DefaultMappingView. Later calls reuse the same table, so the grid binding is
    ''' set only once.
    ''' </summary>
    Private Sub GetReferenceColumnTemplates()

        If Me.templateTable Is Nothing Then
            Me.templateTable = New DataTable
            Me.templateTable.Columns.Add(New DataColumn(ResourceStrings.ddl(), Type.GetType(ResourceStrings.djc()), "", MappingType.Hidden))
            Me.templateTable.Columns.Add(New DataColumn(ResourceStrings.dix(), Type.GetType(ResourceStrings.djd()), "", MappingType.Attribute))
            Me.templateTable.Columns.Add(New DataColumn(ResourceStrings.diy(), Type.GetType(ResourceStrings.djd()), "", MappingType.Attribute))

            Me.templateTable.Columns(ResourceStrings.ddl()).AutoIncrement = True
            Me.templateTable.PrimaryKey = New DataColumn() {Me.templateTable.Columns(ResourceStrings.dje())}
            Me.DefaultMappingView.DataSource = Me.templateTable
        End If

    End Sub

    ''' <summary>
    ''' A new TemplateCatalog is created on each call, so the combo lists the templates as currently
    ''' saved. The stored template name is preselected, or the resource default when none is stored.
    ''' </summary>
    Private Sub GetCommonReferenceColumnTemplates()

        Me.referenceTemplates = New TemplateCatalog

        Me.TemplateNameComboBox.Items.Clear()
        Dim currentTemplateName As String
        For Each currentTemplateName In Me.referenceTemplates.GetTemplateNames()
            Me.TemplateNameComboBox.Items.Add(currentTemplateName)
        Next

        If String.IsNullOrEmpty(Me.settings.ItemOptions.ReferenceTemplateName) Then
            Me.TemplateNameComboBox.SelectedItem = ResourceStrings.bse()
        Else
            Me.TemplateNameComboBox.SelectedItem = Me.settings.ItemOptions.ReferenceTemplateName
        End If

    End Sub

    ''' <summary>
    ''' Runs the metadata check through Notifier, passing IntPtr.Zero to WindowPaintLock before it
    ''' and this form's handle after it. The field list is then rebuilt and a final IntPtr.Zero call
    ''' ends the sequence, followed by a repaint.
    ''' </summary>
    Private Sub GetReferenceColumnsView()

        Me.Cursor = Cursors.WaitCursor
        WindowPaintLock.LockWindowPainting(System.IntPtr.Zero)
        Me.Refresh()
        Me.Notifier.RunProcess(Me, ResourceStrings.dja(), Nothing)
        Me.Refresh()
        WindowPaintLock.LockWindowPainting(Me.Handle)

        Me.AvailableFieldsListBox.Items.Clear()
        Dim currentColumn As DataColumn
        For Each currentColumn In Me.settings.Lookup.ContentTable.Columns
            ' Column names are lower-cased before comparison, so the three excluded names match
            ' regardless of the column's casing.
            If (currentColumn.ColumnName.ToLower() <> ResourceStrings.brv()) And _
               (currentColumn.ColumnName.ToLower() <> ResourceStrings.brw()) And _
               (currentColumn.ColumnName.ToLower() <> ResourceStrings.brx()) Then
                Me.AvailableFieldsListBox.Items.Add(currentColumn.ColumnName)
            End If
        Next

        ' An empty result warns the user and leaves SetReferenceButton disabled.
        If Me.AvailableFieldsListBox.Items.Count = 0 Then
            MessageBox.Show(ResourceStrings.djb(), AppHost.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Me.SetReferenceButton.Enabled = (Me.AvailableFieldsListBox.Items.Count > 0)
        Me.Cursor = Cursors.Default
        WindowPaintLock.LockWindowPainting(System.IntPtr.Zero)
        Me.Refresh()

    End Sub

    ''' <summary>
    ''' Clears the grid table, then copies the two mapping columns from each catalog row for the
    ''' chosen template name. Rows are numbered 1, 2, 3 in the key column; for example, a template
    ''' with two mappings yields keys 1 and 2.
    ''' </summary>
    Private Sub PopulateReferenceColumnsSettings()

        Dim rows() As DataRow

        Try
            Me.templateTable.Clear()
            rows = Me.referenceTemplates.GetMappings(Me.TemplateNameComboBox.Text)

            If rows.Length > 0 Then
                Dim itemCount As Double = 0
                Dim row As DataRow
                For Each row In rows
                    Me.templateRow = Me.templateTable.NewRow()
                    itemCount += 1
                    Me.templateRow(ResourceStrings.ddl()) = itemCount
                    Me.templateRow(ResourceStrings.dix()) = row(ResourceStrings.dix())
                    Me.templateRow(ResourceStrings.diy()) = row(ResourceStrings.diy())
                    Me.templateTable.Rows.Add(Me.templateRow)
                Next
            End If
            ' Marks the loaded rows as unchanged, so the grid starts with no pending edits. An
            ' empty template leaves the table empty.
            Me.templateTable.AcceptChanges()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, ResourceStrings.cyr(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dit(), ResourceStrings.diz(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only the Common and Template options need text; whitespace-only text counts as empty because
    ''' of Trim. The specific option always passes.
    ''' </summary>
    Private Function ValidateOptions() As Boolean

        If Me.UseCommonReferenceRadioButton.Checked Then
            If String.IsNullOrEmpty(Me.CommonReferenceComboBox.Text.Trim()) Then
                MessageBox.Show(ResourceStrings.div(), AppHost.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

        ElseIf Me.UsePredefinedTemplateRadioButton.Checked Then
            If String.IsNullOrEmpty(Me.TemplateNameComboBox.Text.Trim()) Then
                MessageBox.Show(ResourceStrings.diw(), AppHost.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Writes the chosen option and resets the values that do not apply to it. Example: Template
    ''' empties ReferenceColumn and stores the combo's template name, while Common stores the combo
    ''' text and the default template name. Errors are only logged, and OKButton_Click still closes
    ''' with OK afterwards.
    ''' </summary>
    Private Sub PopulateOptions()

        Try
            If Me.UseCommonReferenceRadioButton.Checked Then
                Me.settings.ItemOptions.ReferenceColumnOption = ReferenceColumnOption.Common
                Me.settings.ItemOptions.ReferenceColumn = Me.CommonReferenceTextBox.Text
                Me.settings.ItemOptions.ReferenceColumn = Me.CommonReferenceComboBox.Text
                Me.settings.ItemOptions.ReferenceTemplateName = ResourceStrings.bse()
            ElseIf Me.UsePredefinedTemplateRadioButton.Checked Then
                Me.settings.ItemOptions.ReferenceColumnOption = ReferenceColumnOption.Template
                Me.settings.ItemOptions.ReferenceColumn = String.Empty
                Me.settings.ItemOptions.ReferenceTemplateName = Me.TemplateNameComboBox.Text
            Else
                Me.settings.ItemOptions.ReferenceColumnOption = ReferenceColumnOption.Individual
                Me.settings.ItemOptions.ReferenceColumn = String.Empty
                Me.settings.ItemOptions.ReferenceTemplateName = ResourceStrings.bse()

                If Me.settings.ReferenceSettings.ContentTable IsNot Nothing Then
                    ' Commits the edits made in the bound reference grid to the shared
                    ' ContentTable.
                    Me.settings.ReferenceSettings.ContentTable.AcceptChanges()
                End If

            End If

        Catch ex As System.Exception
            AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dit(), ResourceStrings.µ(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends a separator after each selected field name, then cuts at the last separator to drop
    ''' the trailing one. Example: fields A and B give "A", sep, "B", sep, which is trimmed to A,
    ''' sep, B. The same text goes to both the reference text box and the common combo.
    ''' </summary>
    Private Sub SetReferenceText()

        Dim referenceColText As String = String.Empty
        Dim referenceCol As String
        For Each referenceCol In Me.AvailableFieldsListBox.SelectedItems
            referenceColText = referenceColText & referenceCol & ResourceStrings.cyo()
        Next

        referenceColText = referenceColText.Substring(0, referenceColText.LastIndexOf(ResourceStrings.cyo()))
        Me.ReferenceColumnTextBox.Text = referenceColText
        Me.CommonReferenceComboBox.Text = referenceColText

    End Sub

    Private Function ValidateInput() As Boolean

        ' Whitespace-only input counts as empty; focus returns to the URL box so the user can
        ' correct it.
        If String.IsNullOrEmpty(Me.UrlTextBox.Text.Trim()) Then
            MessageBox.Show(ResourceStrings.diu(), AppHost.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.UrlTextBox.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Connects to the web at the URL and asks what object the URL points to. A list is used
    ''' directly, and a form result yields its list; anything else clears the list and warns.
    ''' Messages are owned by Notifier's status window because this runs inside the background
    ''' process.
    ''' </summary>
    Private Sub LoadListFields(ByVal webUrl As String)

        Me.AvailableFieldsListBox.Items.Clear()

        Try
            Dim response As RemoteResponse = Nothing
            Dim objectType As RemoteObjectType = Nothing
            Dim client As SiteClient = New SiteClient(Me.credentials, ContextFactory.zy())

            Me.sessionSource = client.ConnectToWeb(webUrl, "")
            response = CType(Me.sessionSource.GetObjectAtUrl(webUrl, objectType), RemoteResponse)

            Select Case objectType
                Case RemoteObjectType.List
                    Me.currentList = CType(response, ListDataResult)
                Case RemoteObjectType.Form
                    Me.currentListResult = CType(response, RemoteListResultWithFields)
                    Me.currentList = Me.currentListResult.GetList()
                Case Else
                    Me.currentList = Nothing
                    MessageBox.Show(CType(Me.Notifier.StatusWindow(), IWin32Window), ResourceStrings.cyl(), _
                                    AppHost.GetErrorLogWriter().ProductName, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Exclamation)
            End Select

            ' Recorded even when the URL resolved to an unsupported object, so Go will not refetch
            ' that URL until the text changes.
            Me.UrlTextBox.Tag = Me.UrlTextBox.Text
            If Me.currentList IsNot Nothing Then
                If Me.currentList.GetListFields() IsNot Nothing Then
                    Dim field As ReferenceItem
                    For Each field In Me.currentList.GetListFields()
                        Me.AvailableFieldsListBox.Items.Add(field.GetDisplayName())
                    Next
                    ' The first field is preselected so SetReferenceButton works without a manual
                    ' pick.
                    If Me.AvailableFieldsListBox.Items.Count > 0 Then Me.AvailableFieldsListBox.SelectedIndex = 0
                End If
            End If
        Catch ex As RemoteException
            ' A failed load clears Tag so the same URL can be retried with Go.
            Me.UrlTextBox.Tag = ""
            MessageBox.Show(CType(Me.Notifier.StatusWindow(), IWin32Window), ex.Message, AppHost.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dit(), ResourceStrings.cyn(), ex.Message)
        Catch ex As System.Exception
            Me.UrlTextBox.Tag = ""
            MessageBox.Show(CType(Me.Notifier.StatusWindow(), IWin32Window), ex.Message, AppHost.GetErrorLogWriter().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            AppHost.GetErrorLogWriter().WriteToLog(ResourceStrings.dit(), ResourceStrings.cyn(), ex.Message)
        End Try

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Lets the caller supply a session source; each LoadListFields call replaces it with its own
    ''' connection.
    ''' </summary>
    Public WriteOnly Property ResultSource() As IRemoteSessionSource
        Set(ByVal value As IRemoteSessionSource)
            Me.sessionSource = value
        End Set
    End Property

#End Region

End Class
End Namespace
