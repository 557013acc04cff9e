' Collects settings for a column in a modal dialog. The user picks one of three creation choices
' from a combo box, and the form shows the matching panel and resizes itself. On OK, the chosen
' type is stored first so Validate knows which text boxes are required. The trimmed entries are
' then copied into private fields and DialogResult is set to OK. A caller reads the results
' through the read-only properties after the dialog closes; fields the chosen option does not use
' hold empty strings, and all of them are Nothing until OK succeeds.
Namespace Pelvera.XPlica.UIManagement
Public Class ColumnOptionsDialog

    Private _sourceListUrl As String
    Private _SourceColumnName As String
    Private _SourceColumnType As String
    Private _targetValue As String
    Private _targetListUrl As String
    Private _targetTermSotreName As String
    Private _targetTaxonomyGroup As String
    Private _targetContentType As String

    ''' <summary>
    ''' Switches the layout by comparing the selected text with three values from ba. The first and
    ''' third show the lookup panel at height 225 and differ only in which label is visible, so the
    ''' same two text boxes serve both. The second shows the taxonomy panel at height 247, and the
    ''' width stays 318 throughout.
    ''' </summary>
    Private Sub cmbCreationType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbCreationType.SelectedIndexChanged
        If (cmbCreationType.SelectedItem.ToString = ba.th()) Then
            taxPanel.Visible = False
            lookpanel.Visible = True
            Me.Size = New System.Drawing.Size(318, 225)
            labelLookupList.Visible = True
            labelContentType.Visible = False
        ElseIf (cmbCreationType.SelectedItem.ToString = ba.chu()) Then
            lookpanel.Visible = False
            Me.Size = New System.Drawing.Size(318, 247)
            taxPanel.Visible = True
        ElseIf (cmbCreationType.SelectedItem.ToString = ba.chv()) Then
            taxPanel.Visible = False
            lookpanel.Visible = True
            Me.Size = New System.Drawing.Size(318, 225)
            labelLookupList.Visible = False
            labelContentType.Visible = True
        End If
    End Sub

    Private Sub ColumnCreationOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts compact at 318 by 173 with both panels hidden. Setting SelectedIndex to 0 then
        ' raises SelectedIndexChanged when the index changes, which applies the panel and size for
        ' the first item.
        Me.Size = New System.Drawing.Size(318, 173)
        taxPanel.Visible = False
        lookpanel.Visible = False
        cmbCreationType.SelectedIndex = 0
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Must be set before Validate, which reads _SourceColumnType to decide which text boxes
        ' are required for the chosen option.
        _SourceColumnType = cmbCreationType.SelectedItem.ToString
        If (Validate()) Then
            _SourceColumnName = txtCreationSourceColumnName.Text.Trim()
            ' Clears every target field so that values from an earlier OK or from another option
            ' never show up in properties the chosen option does not fill.
            _targetListUrl = ""
            _targetValue = ""
            _targetTaxonomyGroup = ""
            _targetTermSotreName = ""
            _targetContentType = ""

            If (cmbCreationType.SelectedItem.ToString() = ba.th()) Then

                _SourceColumnType = ba.th()
                _targetListUrl = txtCreationTargetList.Text.Trim()
                _targetValue = txtCreationTargetShowField.Text.Trim()

            ElseIf (cmbCreationType.SelectedItem.ToString() = ba.chu()) Then

                ' For the second option the stored type is ba.cht() rather than the compared
                ' value, so callers testing SourceColumnType must compare against ba.cht().
                _SourceColumnType = ba.cht()
                _targetTaxonomyGroup = txtCreationGroupName.Text.Trim()
                _targetValue = txtCreationTargetTermSet.Text.Trim()
                _targetTermSotreName = txtCreationTermstoreName.Text.Trim()

            Else
                _SourceColumnType = ba.chv()
                ' The content type is read from the same text box the first option uses for its
                ' list, matching the label swap in the selection handler.
                _targetContentType = txtCreationTargetList.Text.Trim()
                _targetValue = txtCreationTargetShowField.Text.Trim()
            End If
            ' Setting DialogResult closes a dialog shown with ShowDialog; when validation fails,
            ' the dialog stays open with focus on the offending box.
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Checks the boxes in a fixed order and stops at the first one that is empty or whitespace
    ''' only, showing its message and focusing it. The column name is always required; the other
    ''' boxes are required only for the option whose value equals _SourceColumnType, compared
    ''' ignoring case. For example, with the second option, a filled term store name and a blank
    ''' group name, the term store check passes and the group check fails.
    ''' </summary>
    Private Function Validate() As Boolean
        If String.IsNullOrWhiteSpace(txtCreationSourceColumnName.Text) Then
            MessageBox.Show(ba.dhb(), ba.cjj(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCreationSourceColumnName.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtCreationTargetList.Text) AndAlso String.Equals(_SourceColumnType, ba.th(), StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(ba.dhc(), ba.cjj(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCreationTargetList.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtCreationTargetShowField.Text) AndAlso String.Equals(_SourceColumnType, ba.th(), StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(ba.dhd(), ba.cjj(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCreationTargetShowField.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtCreationTermstoreName.Text) AndAlso String.Equals(_SourceColumnType, ba.chu(), StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(ba.dhe(), ba.cjj(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCreationTermstoreName.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtCreationGroupName.Text) AndAlso String.Equals(_SourceColumnType, ba.chu(), StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(ba.dhf(), ba.cjj(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCreationGroupName.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtCreationTargetTermSet.Text) AndAlso String.Equals(_SourceColumnType, ba.chu(), StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(ba.dhg(), ba.cjj(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCreationTargetTermSet.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtCreationTargetList.Text) AndAlso String.Equals(_SourceColumnType, ba.chv(), StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(ba.dhh(), ba.cjj(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCreationTargetList.Focus()
            Return False
        ElseIf String.IsNullOrWhiteSpace(txtCreationTargetShowField.Text) AndAlso String.Equals(_SourceColumnType, ba.chv(), StringComparison.InvariantCultureIgnoreCase) Then
            MessageBox.Show(ba.dhd(), ba.cjj(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCreationTargetShowField.Focus()
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes the dialog without touching the fields, so the properties keep whatever they held
        ' before.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Public ReadOnly Property SourceListUrl() As String
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Holds the trimmed name from the last successful OK, and Nothing before that.
    ''' </summary>
    Public ReadOnly Property SourceColumnName() As String
        Get
            Return _SourceColumnName
        End Get
    End Property

    Public ReadOnly Property SourceColumnType() As String
        Get
            Return _SourceColumnType
        End Get
    End Property

    ''' <summary>
    ''' Holds the show field for the first and third options and the term set for the second.
    ''' </summary>
    Public ReadOnly Property TargetValue() As String
        Get
            Return _targetValue
        End Get
    End Property

    ''' <summary>
    ''' Filled only for the first option; after an OK with any other option it is an empty string.
    ''' </summary>
    Public ReadOnly Property TargetLookupList() As String
        Get
            Return _targetListUrl
        End Get
    End Property

    Public ReadOnly Property TargetTermStoreName() As String
        Get
            Return _targetTermSotreName
        End Get
    End Property

    Public ReadOnly Property TargetTaxonomyGroupName() As String
        Get
            Return _targetTaxonomyGroup
        End Get
    End Property

    ''' <summary>
    ''' Filled only for the third option, from the list text box.
    ''' </summary>
    Public ReadOnly Property TargetContentType() As String
        Get
            Return _targetContentType
        End Get
    End Property
End Class
End Namespace
