' Drives a dialog for adding one column mapping: the user picks a destination column, a source
' type (metadata file, fixed value or source SharePoint column) and a fallback value, and the
' dialog passes the result to an IMappingController. Changing the source type or the destination
' text swaps which source control is visible, and validation checks only the visible controls. The
' m_ fields carry a mapping between handlers: Cbodestination_Leave fills them from an existing
' mapping, and SetValueButton_Click rebuilds them from the controls before calling ModifyListView.
' Favourite column names are kept in a ColumnStoreManager, saved after each add and reloaded into
' the combos.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DMS.AllList
Imports System.Globalization
Imports Pelvera
Imports System.Net

Namespace Pelvera.XPlica.UIManagement
Public Class NewColumnDialog
    ''' <summary>
    ''' Each value is compared case-insensitively against the trimmed destination text in
    ''' Cbodestination_Leave, and a match blocks the Set button unless a mapping for that name
    ''' already exists.
    ''' </summary>
    Private SystemFieldsList As New List(Of String)
    ''' <summary>
    ''' Index passed to and read back from the SharePoint browse dialog as its ListName, so the next
    ''' browse reopens the same list.
    ''' </summary>
    Private _listindex As Integer = 0
    Private m_credentials As ICredentials
    Private _hasFunctionChanged As Boolean
    Private _functiondataset As System.Data.DataSet = New DataSet

    ''' <summary>
    ''' These four texts are matched against the source-type combo's items and against stored
    ''' mapping values, so they must stay identical to those strings.
    ''' </summary>
    Private Const SHAREPOINT_DEFAULT As String = "Destination Default"
    Private Const METADATA_FILE As String = "Metadata File"
    Private Const SPECIFIC_VALUE As String = "Specific Value"
    Private Const FROM_SOURCE As String = "From source SharePoint"

    ''' <summary>
    ''' Pending mapping values: source, destination, source type and fallback value. They are filled
    ''' either from an existing mapping or from the controls, and then sent to the controller.
    ''' </summary>
    Private m_source As String = String.Empty
    Private m_destination As String = String.Empty
    ''' <summary>
    ''' Connection state returned by the browse dialog and passed back to it on the next browse, so
    ''' the user does not reconnect each time.
    ''' </summary>
    Private _url As String = String.Empty
    Private m_type As String = String.Empty
    Private m_default As String = String.Empty
    Private _isfile As Boolean
    Private _hasAllowOverwrite As Boolean
    Private _isdefault As Boolean
    Private _mappingController As IMappingController
    Private _columnmanager As ColumnStoreManager
    Private _username As String = String.Empty
    Private _isFederatedSite As Boolean = False
    Private _Approvalstatus As String = String.Empty
    ''' <summary>
    ''' Columns picked through the browse dialog in this session. LoadFavoriteColumns appends them
    ''' after the saved favourites, so they survive each rebuild of the combos.
    ''' </summary>
    Private sourceColumns As List(Of String) = New List(Of String)()
    Private destinaitonColumn As List(Of String) = New List(Of String)()
    Private _propertyTable As DataTable
    Private _templateName As String

    Private _systemFieldsList As List(Of String) = New List(Of String)

    ''' <summary>
    ''' The template name is only stored. The system field names are fixed here, before the form
    ''' loads and any destination is checked.
    ''' </summary>
    Public Sub New(mappingController As IMappingController, templatename As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _templateName = templatename

        ' Add any initialization after the InitializeComponent() call.
        _systemFieldsList.AddRange(New String() {"Created By", "Created", "Modified", "Modified By", "Site Modified", "Title", "Destination Label", "Destination File Name", "File Size"})
        _mappingController = mappingController
    End Sub

    Private Sub CbosourceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CbosourceType.SelectedIndexChanged
        Try

            ' SelectedItem is read without a null check, so a cleared selection throws and is
            ' logged by the Catch below.
            Dim sourceType As String = CbosourceType.SelectedItem.ToString
            Dim destinationName As String = Cbodestination.Text.Trim
            Select Case sourceType
                Case METADATA_FILE
                    ' LoadSource reads m_source before the Finally block clears it, so a value
                    ' prefilled by Cbodestination_Leave is used once, on this index change only.
                    LoadSource()
                    CboSource.Visible = False
                    CboMetadataSource.Visible = True
                    txtSource.Visible = False
                    SpecifyDateTimePicker.Visible = False
                    browseSouceSharepointColumn.Visible = False
                Case FROM_SOURCE
                    LoadSource()
                    browseSouceSharepointColumn.Visible = True
                    CboMetadataSource.Visible = False
                    CboSource.Visible = True
                    txtSource.Visible = False
                    SpecifyDateTimePicker.Visible = False
                    ' Shows a hint tooltip for 2000 ms, positioned 45 pixels above the browse
                    ' icon.
                    sourceColumn.Show("Dropdown arrow shows list of most commonly used Source SharePoint Columns. Click the " + vbCrLf + "browse icon to add more source columns that are not displayed in the dropdown list.", Me, browseSouceSharepointColumn.Location.X, browseSouceSharepointColumn.Location.Y - 45, 2000)
                Case SPECIFIC_VALUE
                    txtSource.ReadOnly = False
                    CboMetadataSource.Visible = False
                    browseSouceSharepointColumn.Visible = False
                    ' For a fixed value, the destination chooses the input control: a status list,
                    ' a sample name or path, a date picker, or free text with a placeholder.
                    If String.Equals(Cbodestination.Text.Trim(), "Destination Label", StringComparison.InvariantCultureIgnoreCase) Then
                        CboSource.Visible = True : txtSource.Visible = False
                        CboSource.Items.Clear()
                        CboSource.Items.AddRange(New String() {"Draft", "Approved", "Verified", "Unverified", "Pending"})
                        ' FindString does a case-insensitive prefix match. A prefilled "Approved"
                        ' selects index 1; any value that matches nothing falls back to "Draft" at
                        ' index 0.
                        If CboSource.FindString(m_source) <> -1 Then
                            CboSource.SelectedIndex = CboSource.FindString(m_source)
                        Else
                            CboSource.SelectedIndex = 0
                        End If
                    ElseIf String.Equals(Cbodestination.Text.Trim(), "Destination File Name", StringComparison.InvariantCultureIgnoreCase) Then
                        CboSource.Visible = False : txtSource.Text = "File 1.docx"
                    ElseIf String.Equals(Cbodestination.Text.Trim(), "Destination Path", StringComparison.InvariantCultureIgnoreCase) Then
                        CboSource.Visible = False : txtSource.Text = "Folder 1/SubFolder 1"
                    ElseIf (String.Equals(Cbodestination.Text.Trim(), "Created", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Cbodestination.Text.Trim(), "Modified", StringComparison.InvariantCultureIgnoreCase)) Then
                        CboSource.Visible = False : txtSource.Visible = False
                        ' Combines the current culture's short date and time patterns. Under
                        ' en-US, for example, this gives "M/d/yyyy h:mm tt".
                        SpecifyDateTimePicker.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + " " + CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
                    Else
                        LoadSourceForSpecificValue()
                        CboSource.Visible = False
                    End If

                Case SHAREPOINT_DEFAULT
                    CboSource.Items.Clear()
                    CboSource.Visible = True
                    CboMetadataSource.Visible = False
                    CboSource.SelectedIndex = 0
            End Select
            ' A fixed value needs no fallback, so the default panel is enabled only when the
            ' source is a SharePoint column.
            If String.Equals(sourceType, "Specific Value", StringComparison.InvariantCultureIgnoreCase) Then
                pnlDefault.Enabled = False
                SpecifyDateTimePicker.Visible = (String.Equals(destinationName, "Created", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(destinationName, "Modified", StringComparison.InvariantCultureIgnoreCase))
            Else
                pnlDefault.Enabled = String.Equals(sourceType, "From source SharePoint", StringComparison.InvariantCultureIgnoreCase)
                SpecifyDateTimePicker.Visible = False
            End If
            ' Final visibility rules: the date picker hides CboSource, and txtSource shows only
            ' when no combo and no picker is visible. In VB, the "=" comparisons bind tighter than
            ' And.
            CboSource.Visible = CboSource.Visible And (SpecifyDateTimePicker.Visible = False)
            txtSource.Visible = CboSource.Visible = False And SpecifyDateTimePicker.Visible = False And CboMetadataSource.Visible = False
            ' The favourite checkbox only makes sense when the value comes from a combo, so it
            ' follows their visibility.
            metadatafavorite.Visible = CboMetadataSource.Visible Or CboSource.Visible
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "CbosourceType_SelectedIndexChanged", ex.Message)
        Finally
            ' Runs even after an error, so a prefilled source value never leaks into a later type
            ' change.
            m_source = ""
            _propertyTable = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' _isdefault is read by SetValueButton_Click to choose between the marker text and txtDefault.
    ''' </summary>
    Private Sub optuseSharepointDefault_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optuseSharepointDefault.CheckedChanged
        If optuseSharepointDefault.Checked Then
            txtDefault.Enabled = False
            _isdefault = True
        End If
    End Sub

    Private Sub optUsethisValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optUsethisValue.CheckedChanged
        If optUsethisValue.Checked Then
            txtDefault.Enabled = True
            _isdefault = False
        End If
    End Sub

    ''' <summary>
    ''' Although named after the combo, this handler is wired to txtSource.Enter. It clears the grey
    ''' "E.g (...)" placeholder when the user enters the box.
    ''' </summary>
    Private Sub cboSource_Enter(sender As System.Object, e As System.EventArgs) Handles txtSource.Enter
        If txtSource.Text.Trim.EndsWith(")") And txtSource.Text.Trim.StartsWith("E.g ") Then
            txtSource.Text = ""
            txtSource.ForeColor = Color.Black
        End If

    End Sub

    ''' <summary>
    ''' Same placeholder test as cboSource_Enter: text that starts with "E.g " and ends with ")".
    ''' </summary>
    Private Sub txtSource_Enter(sender As Object, e As EventArgs)
        If txtSource.Text.Trim.EndsWith(")") And txtSource.Text.Trim.StartsWith("E.g ") Then
            txtSource.Text = ""
            txtSource.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Shows the control for the selected source type and restores the pending m_source into it.
    ''' Callers must run it before m_source is cleared.
    ''' </summary>
    Private Sub LoadSource()
        Try
            If String.Equals(CbosourceType.SelectedItem.ToString(), METADATA_FILE, StringComparison.InvariantCultureIgnoreCase) Then
                CboSource.Visible = False : txtSource.Visible = False : CboMetadataSource.Visible = True
                If String.Equals(CbosourceType.SelectedItem.ToString, METADATA_FILE, StringComparison.InvariantCultureIgnoreCase) Then
                    CboMetadataSource.Text = m_source
                End If
            ElseIf String.Equals(CbosourceType.SelectedItem.ToString(), FROM_SOURCE, StringComparison.InvariantCultureIgnoreCase) Then
                CboSource.Visible = True : txtSource.Visible = False : CboMetadataSource.Visible = False
                ' The saved source is restored into CboSource only when the pending mapping was
                ' itself of the "From source SharePoint" type, so a metadata or fixed value is not
                ' put in that combo.
                If String.Equals(m_type, FROM_SOURCE, StringComparison.InvariantCultureIgnoreCase) Then
                    CboSource.Text = m_source
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "LoadSource", ex.Message)
        End Try
    End Sub


    Private Sub LoadSourceForSpecificValue()
        Try
            ' This placeholder is the text that validateMappingControls and the Enter handler
            ' recognise as empty.
            txtSource.Text = "E.g (label 1, label 2)"
            txtSource.ForeColor = Color.Gray
            txtSource.ReadOnly = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "LoadSourceForSpecificValue", New Object() {ex.Message, ex.StackTrace})
        End Try
    End Sub

    ''' <summary>
    ''' Checks the controls in a fixed order, stops at the first problem, focuses that control and
    ''' returns False. Hidden controls are skipped. After an exception the function ends without a
    ''' Return, so VB returns False.
    ''' </summary>
    Private Function validateMappingControls() As Boolean
        Try


            If String.IsNullOrEmpty(Cbodestination.Text.Trim) Then
                MessageBox.Show("Please type a destination column name.", "Add Column", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Cbodestination.Focus()
                Return False
            End If

            ' Text still showing the "E.g (...)" placeholder counts as empty.
            If txtSource.Visible = True And (String.IsNullOrEmpty(txtSource.Text) Or (txtSource.Text.Trim.StartsWith("E.g ") And txtSource.Text.Trim.EndsWith(")"))) Then
                MessageBox.Show("Please configure settings as per source requirement improperly.", "Add Column", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtSource.Focus()
                Return False
            End If
            If CboMetadataSource.Visible = True And String.IsNullOrEmpty(CboMetadataSource.Text.Trim) Then
                MessageBox.Show("Please select a metadata source.", "Add Column", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CboMetadataSource.Focus()
                Return False
            End If

            If CboSource.Visible = True And String.IsNullOrEmpty(CboSource.Text.Trim) Then
                MessageBox.Show("Please select a SharePoint source.", "Add Column", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                CboSource.Focus()
                Return False
            End If


            Return True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "validateMappingControls", ex.Message)
        End Try
    End Function


    Private Sub SetValueButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetValueButton.Click
        Try


            ' Nothing is saved or changed unless validation passes.
            If validateMappingControls() Then
                m_destination = Cbodestination.Text.Trim
                m_type = CbosourceType.SelectedItem.ToString

                If String.Equals(CbosourceType.SelectedItem.ToString, SPECIFIC_VALUE, StringComparison.InvariantCultureIgnoreCase) Then
                    If String.Equals(Cbodestination.Text.Trim(), "Destination Label", StringComparison.InvariantCultureIgnoreCase) Then
                        ' For "Destination Label" the value is the chosen status item, not free
                        ' text.
                        m_source = CboSource.SelectedItem.ToString
                    ElseIf String.Equals(Cbodestination.Text.Trim(), "Created", StringComparison.InvariantCultureIgnoreCase) Or String.Equals(Cbodestination.Text.Trim(), "Modified", StringComparison.InvariantCultureIgnoreCase) Then
                        If String.Equals(CbosourceType.SelectedItem.ToString(), SPECIFIC_VALUE, StringComparison.InvariantCultureIgnoreCase) Then
                            ' The picker value is stored as text in the current culture's default
                            ' date-time format.
                            m_source = SpecifyDateTimePicker.Value.ToString()
                        Else
                            m_source = txtSource.Text
                        End If
                    Else
                        m_source = txtSource.Text
                    End If

                ElseIf String.Equals(CbosourceType.SelectedItem.ToString, METADATA_FILE, StringComparison.InvariantCultureIgnoreCase) Then
                    m_source = CboMetadataSource.Text
                Else
                    m_source = CboSource.Text
                End If


                ' The constant text is stored as a marker. Cbodestination_Leave compares against
                ' it to choose which default option to restore.
                If _isdefault Then
                    m_default = SHAREPOINT_DEFAULT
                Else
                    m_default = txtDefault.Text
                End If

                AddNewItem()


                ' A metadata source becomes a favourite only if its combo is visible, the box is
                ' checked, and the name is non-empty and not yet stored.
                If String.Equals(m_type, "Metadata File", StringComparison.InvariantCultureIgnoreCase) Then
                    If CboMetadataSource.Visible And metadatafavorite.Checked And Not _columnmanager.ColumnManager.MetadataColumns.Contains(m_source) And Not String.IsNullOrEmpty(m_source) Then
                        _columnmanager.ColumnManager.MetadataColumns.Add(m_source)
                    End If
                ElseIf String.Equals(m_type, "From source SharePoint", StringComparison.InvariantCultureIgnoreCase) Then
                    If metadatafavorite.Checked And Not _columnmanager.ColumnManager.SourceSharePointColumns.Contains(m_source) And Not String.IsNullOrEmpty(m_source) Then
                        _columnmanager.ColumnManager.SourceSharePointColumns.Add(m_source)
                    End If

                End If


                ' Destination favourites go into the same SourceSharePointColumns list, because
                ' LoadFavoriteColumns fills both the destination and source combos from it.
                If sharePointaddtoFavorites.Checked And Not _columnmanager.ColumnManager.SourceSharePointColumns.Contains(m_destination) And Not String.IsNullOrEmpty(m_destination) Then
                    _columnmanager.ColumnManager.SourceSharePointColumns.Add(m_destination)
                End If
                ' Saves first, then reloads the combos so new favourites appear.
                ' invalidateControls clears the destination text, which raises TextChanged and
                ' resets the source type.
                _columnmanager.Save()
                LoadFavoriteColumns()
                invalidateControls()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "SetValueButton_Click", ex.Message)
        Finally
            ' Cleared whether or not the add succeeded.
            _hasFunctionChanged = False
            _propertyTable = Nothing
        End Try
    End Sub

    Private Sub NewModeDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' Expects the dialog to be shown with an owner. If Owner is Nothing, the exception is
            ' logged and the rest of the setup is skipped. FormClosing restores the cursor.
            Owner.Cursor = Cursors.WaitCursor
            CenterMe()
            CbosourceType.Items.Clear()
            ' These three items must match the METADATA_FILE, SPECIFIC_VALUE and FROM_SOURCE
            ' constants. Index 0, "Metadata File", is the default type.
            CbosourceType.Items.AddRange(New String() {"Metadata File", "Specific Value", "From source SharePoint"})
            ' Setting the index raises SelectedIndexChanged before _columnmanager exists. That
            ' handler path does not touch the store.
            CbosourceType.SelectedIndex = 0
            ' Set again after the handler runs, so the dialog opens with the default panel
            ' disabled.
            pnlDefault.Enabled = False
            _columnmanager = ColumnStoreManager.CreateInstance()
            If _columnmanager IsNot Nothing Then
                LoadFavoriteColumns()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "NewModeDialog_Load", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds all three combos from scratch, skipping empty and duplicate names. Saved favourites
    ''' come first, then columns browsed this session.
    ''' </summary>
    Private Sub LoadFavoriteColumns()
        Try

            CboMetadataSource.Items.Clear()
            For Each strColumn As String In _columnmanager.ColumnManager.MetadataColumns
                If Not String.IsNullOrEmpty(strColumn) And Not CboMetadataSource.Items.Contains(strColumn) Then
                    CboMetadataSource.Items.Add(strColumn)
                End If
            Next
            Cbodestination.Items.Clear()
            ' Loading source SharePoint column to destination SharePoint column;
            For Each strColumn As String In _columnmanager.ColumnManager.SourceSharePointColumns
                If Not String.IsNullOrEmpty(strColumn) And Not Me.Cbodestination.Items.Contains(strColumn) Then
                    Me.Cbodestination.Items.Add(strColumn)
                End If
            Next

            For Each dest As String In destinaitonColumn
                If Not String.IsNullOrEmpty(dest) AndAlso Not Me.Cbodestination.Items.Contains(dest) Then
                    Me.Cbodestination.Items.Add(dest)
                End If
            Next

            CboSource.Items.Clear()
            For Each strColumn As String In _columnmanager.ColumnManager.SourceSharePointColumns
                If Not String.IsNullOrEmpty(strColumn) And Not CboSource.Items.Contains(strColumn) Then
                    CboSource.Items.Add(strColumn)
                End If
            Next

            For Each dest As String In sourceColumns
                If Not String.IsNullOrEmpty(dest) AndAlso Not CboSource.Items.Contains(dest) Then
                    CboSource.Items.Add(dest)
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "LoadFavoriteColumns", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Centers the form on the primary screen. For a 1921×1080 screen and a 600×400 form, the
    ''' position is (660, 340), because CInt rounds 660.5 to the even 660.
    ''' </summary>
    Private Sub CenterMe()
        Dim intScreenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim intScreenHeight As Integer = Screen.PrimaryScreen.Bounds.Height
        Dim intFormWidth As Integer = intScreenWidth - Me.Width
        Dim intFormHeight As Integer = intScreenHeight - Me.Height
        Me.Location = New Point(CInt(intFormWidth / 2), CInt(intFormHeight / 2))
    End Sub

    Private Sub AddNewItem()
        Try
            ' Sends the pending m_ values to the controller as one mapping.
            _mappingController.ModifyListView(m_destination, m_type, m_source, m_default, False)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "AddNewItem", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing Cbodestination.Text raises Cbodestination_TextChanged, which clears errors,
    ''' re-enables the Set button and resets the source type to index 0.
    ''' </summary>
    Private Sub invalidateControls()
        Cbodestination.Text = "" : txtSource.Text = ""
        optuseSharepointDefault.Checked = True
        sharePointaddtoFavorites.Checked = False : metadatafavorite.Checked = False
    End Sub

    Private Sub Cbodestination_Leave(sender As Object, e As EventArgs) Handles Cbodestination.Leave
        Try
            ' DoSelect reports whether a mapping already exists for the trimmed name. Only then
            ' are the controller's Source, AlternateValue and SourceType read to show it.
            Dim isExists As Boolean = _mappingController.DoSelect(Cbodestination.Text.Trim())
            If (isExists) Then
                m_source = _mappingController.Source
                m_default = _mappingController.AlternateValue
                ' m_type is set before the index change below, so LoadSource can test it during
                ' the SelectedIndexChanged event that the change raises.
                m_type = _mappingController.SourceType
                CbosourceType.SelectedIndex = CbosourceType.FindStringExact(_mappingController.SourceType)
                If (CbosourceType.SelectedIndex = 0) Then
                    CboMetadataSource.Text = m_source
                End If
                If String.Equals(m_default, SHAREPOINT_DEFAULT, StringComparison.InvariantCultureIgnoreCase) Then
                    optuseSharepointDefault.Checked = True
                Else
                    optUsethisValue.Checked = True
                    txtDefault.Text = m_default
                End If
                ' An existing mapping is shown but cannot be added again. Editing the text
                ' re-enables the button through TextChanged.
                ErrorProvider1.SetError(Cbodestination, "This destination column is already available in the mapping list.")
                SetValueButton.Enabled = False


            End If
            ' A system field is rejected only when no mapping exists for it. The comparison
            ' ignores case.
            If Not isExists AndAlso _systemFieldsList.Contains(Cbodestination.Text.Trim(), StringComparer.InvariantCultureIgnoreCase) Then
                ErrorProvider1.SetError(Cbodestination, "You cannot select system fields as destination column for column mapping scenario.")
                SetValueButton.Enabled = False
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "Cbodestination_Leave", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every keystroke: each edit drops earlier errors and returns the source type to
    ''' "Metadata File".
    ''' </summary>
    Private Sub Cbodestination_TextChanged(sender As Object, e As EventArgs) Handles Cbodestination.TextChanged
        ErrorProvider1.Clear()
        SetValueButton.Enabled = True
        CbosourceType.SelectedIndex = 0
        If Me.browseSouceSharepointColumn.Visible Then
            Me.browseSouceSharepointColumn.Visible = False
        End If
    End Sub

    Private Sub NewModeDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Owner.Cursor = Cursors.Default
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        LoadFieldsFromSharepoint(Cbodestination, True)
    End Sub

    Private Sub browseSouceSharepointColumn_Click(sender As System.Object, e As System.EventArgs) Handles browseSouceSharepointColumn.Click
        LoadFieldsFromSharepoint(CboSource, False)
    End Sub

    ''' <summary>
    ''' The browse dialog receives the stored connection state and hands back any changes on OK.
    ''' Only the keys of SelectedColumns are used. Each name is added to the combo and to the
    ''' matching session list, so the last selected name ends up selected.
    ''' </summary>
    Private Sub LoadFieldsFromSharepoint(targetCombo As System.Windows.Forms.ComboBox, loadDestinationField As Boolean)
        Try
            Dim dlg As SharePointLibraryLists = New SharePointLibraryLists(_isFederatedSite, _url, _username, loadDestinationField)
            dlg.UserName = _username
            dlg.ListName = _listindex
            If (dlg.ShowDialog(Me) = DialogResult.OK) Then
                Dim selectedNodes As Dictionary(Of String, String) = dlg.SelectedColumns

                m_credentials = dlg.credentials
                _url = dlg.URL
                _isFederatedSite = dlg.IsFederatedAuthenticatedSite

                _username = dlg.UserName
                _listindex = dlg.ListName
                If selectedNodes IsNot Nothing Then

                    For Each n As String In selectedNodes.Keys
                        If Not targetCombo.Items.Contains(n) Then
                            targetCombo.Items.Add(n)
                        End If
                        If loadDestinationField AndAlso Not destinaitonColumn.Contains(n) Then
                            destinaitonColumn.Add(n)
                        ElseIf Not loadDestinationField AndAlso Not sourceColumns.Contains(n) Then
                            sourceColumns.Add(n)
                        End If
                        ' This selects the name just added. The combo holds that name here, so
                        ' its index is found.
                        targetCombo.SelectedIndex = targetCombo.Items.IndexOf(n)
                    Next
                End If
            End If
        Catch ex As Exception
            ' Both browse buttons log under this name.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("XPlica", "BrowseButton_Click", ex.Message)
        End Try
    End Sub

    Private Sub Cbodestination_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Cbodestination.KeyDown
        ' Any key closes the drop-down list, so typing is not hidden behind it.
        Cbodestination.DroppedDown = False
    End Sub

    Private Sub CboMetadataSource_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CboMetadataSource.KeyDown
        CboMetadataSource.DroppedDown = False
    End Sub
End Class
End Namespace
