' A dialog that records how one source column is to be mapped, as a lookup, a taxonomy term set or
' a list field. Picking a kind in ContentTypeBox shows the matching panel and resizes the form.
' Load starts the form collapsed and selects the first kind, which shows that kind's panel. OK
' validates only the fields the chosen kind needs, copies the trimmed values into private fields
' and closes the dialog. Callers read the read-only properties after the dialog returns OK.
Namespace ActivityLogExport
Public Class TermCreationDialog

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub ContentTypeBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ContentTypeBox.SelectedIndexChanged
        ' Lookup and list share LookupPanel at height 225 and differ only in which label is
        ' visible, while taxonomy uses TaxPanel at the taller 247; a selection matching none of
        ' the three leaves the layout unchanged.
        If ContentTypeBox.SelectedItem.ToString() = ExportWizard.Strings2.GetLookupItem() Then
            TaxPanel.Visible = False
            LookupPanel.Visible = True
            Me.Size = New Size(318, 225)
            LookupListLabel.Visible = True
            ListHintLabel.Visible = False
        ElseIf ContentTypeBox.SelectedItem.ToString() = ExportWizard.Strings2.GetTaxonomyItem() Then
            LookupPanel.Visible = False
            Me.Size = New Size(318, 247)
            TaxPanel.Visible = True
        ElseIf ContentTypeBox.SelectedItem.ToString() = ExportWizard.Strings2.GetListItem() Then
            TaxPanel.Visible = False
            LookupPanel.Visible = True
            Me.Size = New Size(318, 225)
            LookupListLabel.Visible = False
            ListHintLabel.Visible = True
        End If
    End Sub

    Private Sub TermCreationDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Height 173 is the collapsed form with neither panel showing; selecting index 0 then
        ' expands it for the first kind.
        Me.Size = New Size(318, 173)
        TaxPanel.Visible = False
        LookupPanel.Visible = False
        ContentTypeBox.SelectedIndex = 0
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        ' _contentType must hold the displayed text before ValidateInput runs, because every
        ' kind-specific check compares against it; the branches below may replace it.
        _contentType = ContentTypeBox.SelectedItem.ToString()
        If ValidateInput() = True Then

            Me._sourceColumnName = SourceColumnBox.Text.Trim()

            ' Every optional field is reset first, so the fields of kinds that were not chosen
            ' read as empty strings rather than keeping values from an earlier OK.
            Me._targetListName = ""
            Me._showFieldName = ""
            Me._groupName = ""
            Me._termStoreName = ""
            Me._lookupListName = ""
            If ContentTypeBox.SelectedItem.ToString() = ExportWizard.Strings2.GetLookupItem() Then
                Me._contentType = ExportWizard.Strings2.GetLookupItem()
                Me._targetListName = TargetListBox.Text.Trim()
                Me._showFieldName = ShowFieldBox.Text.Trim()
            ElseIf ContentTypeBox.SelectedItem.ToString() = ExportWizard.Strings2.GetTaxonomyItem() Then
                ' Taxonomy stores GetTaxonomyValue rather than the item text, so ContentType can
                ' differ from the entry shown in the box.
                Me._contentType = ExportWizard.Strings2.GetTaxonomyValue()
                Me._groupName = GroupNameBox.Text.Trim()
                ' For taxonomy the term set name travels through ShowFieldName, not through a
                ' field of its own.
                Me._showFieldName = TargetTermSetBox.Text.Trim()
                _termStoreName = TermStoreNameBox.Text.Trim()
            Else
                Me._contentType = ExportWizard.Strings2.GetListItem()
                Me._lookupListName = TargetListBox.Text.Trim()
                Me._showFieldName = ShowFieldBox.Text.Trim()
            End If
            ' Setting DialogResult closes the form; when validation fails it is left unset, so the
            ' dialog stays open with focus on the empty box.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order, and the first failure shows its message, focuses its box and
    ''' returns False. The source column is always required; each other check applies only when
    ''' _contentType equals its kind, ignoring case. Example: taxonomy with an empty term store and
    ''' an empty group reports only the term store.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        If String.IsNullOrWhiteSpace(SourceColumnBox.Text) Then
            MessageBox.Show(ExportWizard.Strings2.GetSourceColumnRequiredMessage(), ExportWizard.Strings2.GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            SourceColumnBox.Focus()
            Return False
        End If
        ' A blank-only entry fails here, while text with padding passes and is trimmed when
        ' stored, so "  Tasks " is saved as "Tasks".
        If String.IsNullOrWhiteSpace(TargetListBox.Text) AndAlso String.Equals(_contentType, ExportWizard.Strings2.GetLookupItem(), StringComparison.InvariantCultureIgnoreCase) = True Then
            MessageBox.Show(ExportWizard.Strings2.GetTargetListRequiredMessage(), ExportWizard.Strings2.GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TargetListBox.Focus()
            Return False
        End If

        If String.IsNullOrWhiteSpace(ShowFieldBox.Text) AndAlso String.Equals(_contentType, ExportWizard.Strings2.GetLookupItem(), StringComparison.InvariantCultureIgnoreCase) = True Then
            MessageBox.Show(ExportWizard.Strings2.GetShowFieldRequiredMessage(), ExportWizard.Strings2.GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ShowFieldBox.Focus()
            Return False
        End If

        If String.IsNullOrWhiteSpace(TermStoreNameBox.Text) AndAlso String.Equals(_contentType, ExportWizard.Strings2.GetTaxonomyItem(), StringComparison.InvariantCultureIgnoreCase) = True Then
            MessageBox.Show(ExportWizard.Strings2.GetTermStoreRequiredMessage(), ExportWizard.Strings2.GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TermStoreNameBox.Focus()
            Return False
        End If

        If String.IsNullOrWhiteSpace(GroupNameBox.Text) AndAlso String.Equals(_contentType, ExportWizard.Strings2.GetTaxonomyItem(), StringComparison.InvariantCultureIgnoreCase) = True Then
            MessageBox.Show(ExportWizard.Strings2.GetGroupRequiredMessage(), ExportWizard.Strings2.GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            GroupNameBox.Focus()
            Return False
        End If

        If String.IsNullOrWhiteSpace(TargetTermSetBox.Text) AndAlso String.Equals(_contentType, ExportWizard.Strings2.GetTaxonomyItem(), StringComparison.InvariantCultureIgnoreCase) = True Then
            MessageBox.Show(ExportWizard.Strings2.GetTermSetRequiredMessage(), ExportWizard.Strings2.GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TargetTermSetBox.Focus()
            Return False
        End If

        ' Lookup and list both validate TargetListBox and ShowFieldBox but show different messages
        ' for the list box.
        If String.IsNullOrWhiteSpace(TargetListBox.Text) AndAlso String.Equals(_contentType, ExportWizard.Strings2.GetListItem(), StringComparison.InvariantCultureIgnoreCase) = True Then
            MessageBox.Show(ExportWizard.Strings2.GetLookupListRequiredMessage(), ExportWizard.Strings2.GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            TargetListBox.Focus()
            Return False
        End If

        If String.IsNullOrWhiteSpace(ShowFieldBox.Text) AndAlso String.Equals(_contentType, ExportWizard.Strings2.GetListItem(), StringComparison.InvariantCultureIgnoreCase) = True Then
            MessageBox.Show(ExportWizard.Strings2.GetShowFieldRequiredMessage(), ExportWizard.Strings2.GetMessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ShowFieldBox.Focus()
            Return False
        End If

        Return True
    End Function

    Private Sub CancelCommand_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelCommand.Click
        ' Cancel leaves the result fields untouched, so they stay Nothing unless an earlier OK
        ' filled them.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub


    Private _sourceColumnName As String
    Private _contentType As String

    Private _showFieldName As String
    Private _targetListName As String
    Private _termStoreName As String
    Private _groupName As String
    Private _lookupListName As String


    ''' <summary>
    ''' Always returns String.Empty and reads no dialog state.
    ''' </summary>
    Public ReadOnly Property EmptyString() As String
        Get
            Return String.Empty
        End Get

    End Property


    Public ReadOnly Property SourceColumnName() As String
        Get
            Return Me._sourceColumnName
        End Get
    End Property


    ''' <summary>
    ''' Reflects the last successful OK, or the raw item text if the last OK failed validation.
    ''' </summary>
    Public ReadOnly Property ContentType() As String

        Get
            Return Me._contentType
        End Get
    End Property

    ''' <summary>
    ''' Carries the display field for lookups and lists, and the term set name for taxonomy.
    ''' </summary>
    Public ReadOnly Property ShowFieldName() As String

        Get
            Return Me._showFieldName
        End Get
    End Property

    Public ReadOnly Property TargetListName() As String

        Get
            Return Me._targetListName
        End Get
    End Property

    Public ReadOnly Property TermStoreName() As String

        Get
            Return Me._termStoreName
        End Get
    End Property

    Public ReadOnly Property GroupName() As String

        Get
            Return Me._groupName
        End Get
    End Property

    Public ReadOnly Property LookupListName() As String

        Get
            Return Me._lookupListName
        End Get
    End Property
End Class
End Namespace
