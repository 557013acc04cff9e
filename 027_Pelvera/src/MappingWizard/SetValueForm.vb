' Edits one column mapping in a wizard: the user picks a source value from a grouped combo box or
' types one, then gives a destination name and a default value. The host passed to the constructor
' supplies the current mapping, moves between mappings and receives each saved change through
' ModifyListView. Form_Load loads the ColumnManagerSettings, and InitializeData and
' SetValueButton_Click both copy its column lists, rebuild _measureCollection and rebind the combo
' box, so the settings must be loaded before either runs. Choosing an entry in the ejs group opens
' a FormulaDialog, whose formula reuses an existing entry, renames the chosen one or adds a new
' one.
Imports System.Collections.ObjectModel
Imports TaskWizard
Imports Pelvera.DocKIT.Controls


Namespace MappingWizard
Partial Public Class SetValueForm
    ''' <summary>
    ''' Filled in the constructor with the single resource string dug.
    ''' </summary>
    Private configData As List(Of String) = New List(Of String)()
    ''' <summary>
    ''' Filled in the constructor with nine resource strings, eko through ekw.
    ''' </summary>
    Private sourceLocations As List(Of String) = New List(Of String)()
    Private _currentIndex As Integer = 0

    Private wc As System.Net.ICredentials
    Private cltColumnManagerSettings As ColumnManagerSettings
    Private viewConfig As MetadataMappingContracts.IApprovalMappingView

    Private Const NoDataValue As String = "None"
    Private Const MetadataFileText As String = "Metadata File"
    Private Const FilePropertiesText As String = "File Properties"
    Private Const CustomPropertiesText As String = "Custom Properties"
    Private Const UseFunctionText As String = "Use Function"

    ''' <summary>
    ''' Source name of the mapping being edited; it is the Display text that is matched against
    ''' combo entries when a selection is restored.
    ''' </summary>
    Private _fileMetaData As String = String.Empty
    Private _dictionaryColumnName As String = String.Empty
    Private _metadataColName As String = String.Empty
    ''' <summary>
    ''' Source type of the mapping; it holds ekh where the combo box shows the ejs group, because
    ''' the two names are mapped to each other on load and on save.
    ''' </summary>
    Private _colSourceType As String = String.Empty
    Private _defaultValue As String = String.Empty
    Private _fileCopyPath As String = String.Empty
    Private _status As String = String.Empty

    Private _isNewColumn As Boolean
    Private _changedFromDefault As Boolean
    Private _isApprovalEnabled As Boolean
    Private _editMode As Boolean = False
    Private _primarySource As DataTable

    Dim _viewChangedOccurring As String

    ''' <summary>
    ''' A fixed list set in the constructor and shown under group ekm; unlike the three lists below,
    ''' it is never reloaded from the settings.
    ''' </summary>
    Private listOfMetadataColumn As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Copies of the settings' MetadataColumns, FilePropertyColumns and FunctionColumns, refreshed
    ''' before every rebuild of _measureCollection.
    ''' </summary>
    Private listOfUserDefined As List(Of String) = New List(Of String)
    Private listofFileProperties As List(Of String) = New List(Of String)
    Private ListOfFunctionColumns As List(Of String) = New List(Of String)

#Region "Model"
    ''' <summary>
    ''' Items bound to GCBSource, with each item's Value equal to its position in this collection at
    ''' the time it was added.
    ''' </summary>
    Private _measureCollection As ObservableCollection(Of ItemDescriptor) = New ObservableCollection(Of ItemDescriptor)()
    Private Const AddFunction As String = "Function Builder"
    Private Const AddMetadataText As String = "<new function>"
    Private Const CustomPropertiesGroup As String = "Custom Properties"
#End Region

    ''' <summary>
    ''' The callback is the wizard host. Later code casts it to IColumnMappingHost as well, so it
    ''' must implement both interfaces.
    ''' </summary>
    Public Sub New(ByVal callback As MetadataMappingContracts.IApprovalMappingView)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.viewConfig = callback
        Me.configData.AddRange(New String() {ResourceStrings.dug()})
        Me.sourceLocations.AddRange(New String() {ResourceStrings.eko(),
                                    ResourceStrings.ekp(),
                                    ResourceStrings.ekq(),
                                    ResourceStrings.ekr(),
                                    ResourceStrings.eks(),
                                    ResourceStrings.ekt(),
                                    ResourceStrings.eku(),
                                    ResourceStrings.ekv(),
                                    ResourceStrings.ekw()})

        Me.listOfMetadataColumn.AddRange(New String() {
                                      ResourceStrings.ekx(),
                                      ResourceStrings.dug(),
                                      ResourceStrings.eky(),
                                      ResourceStrings.ekz(),
                                      ResourceStrings.ijy(),
                                      ResourceStrings.ela(),
                                      ResourceStrings.elb(),
                                      ResourceStrings.elc(),
                                      ResourceStrings.eld(),
                                      ResourceStrings.ele(),
                                      ResourceStrings.elf(),
                                      ResourceStrings.elg(),
                                      ResourceStrings.elh(),
                                      ResourceStrings.eli(),
                                      ResourceStrings.elj(),
                                      ResourceStrings.elk(),
                                      ResourceStrings.ell(),
                                      ResourceStrings.elm(),
                                      ResourceStrings.eln(),
                                      ResourceStrings.elo(),
                                      ResourceStrings.elp(),
                                      ResourceStrings.elq(),
                                      ResourceStrings.elr(),
                                      ResourceStrings.els(),
                                      ResourceStrings.elt(),
                                      ResourceStrings.elu(),
                                      ResourceStrings.elv(),
                                      ResourceStrings.elw(),
                                      ResourceStrings.elx(),
                                      ResourceStrings.ely(),
                                      ResourceStrings.elz(),
                                      ResourceStrings.ema(),
                                      ResourceStrings.ebw(),
                                      ResourceStrings.emb()})

    End Sub

    ''' <summary>
    ''' Value takes the collection's current Count, which is the index the item will get if it is
    ''' appended right away. After a Clear, the blank item gets 0 and two file properties then get 1
    ''' and 2.
    ''' </summary>
    Private Function CreateModel(ByVal group As String, ByVal display As String) As ItemDescriptor
        Return New ItemDescriptor With {.Display = display, .Group = group, .Value = _measureCollection.Count}
    End Function

    ''' <summary>
    ''' Builds the combo list in a fixed order: a blank item with an empty group, the file
    ''' properties (ekg), the fixed metadata columns (ekm), the ejt entry in group ejs, the function
    ''' columns (ejs), then the user-defined columns (ekn).
    ''' </summary>
    Private Function InitializeMeasureCollection() As Object
        _measureCollection.Clear()
        ' The blank entry is the fallback selection when a formula dialog is cancelled on the ejt
        ' entry.
        _measureCollection.Add(CreateModel("", ""))

        For Each fileProperty As String In listofFileProperties
            _measureCollection.Add(CreateModel(ResourceStrings.ekg(), fileProperty))
        Next

        For Each metadataColumn As String In listOfMetadataColumn
            _measureCollection.Add(CreateModel(ResourceStrings.ekm(), metadataColumn))
        Next

        ' This ejt entry opens an empty FormulaDialog when picked, and a new function created from
        ' it is appended to the collection.
        _measureCollection.Add(CreateModel(ResourceStrings.ejs(), ResourceStrings.ejt()))

        For Each functionColumn As String In ListOfFunctionColumns
            _measureCollection.Add(CreateModel(ResourceStrings.ejs(), functionColumn))
        Next

        For Each userDefined As String In listOfUserDefined
            _measureCollection.Add(CreateModel(ResourceStrings.ekn(), userDefined))
        Next
    End Function

    ''' <summary>
    ''' Returns a new list, which is empty when the settings have not been loaded yet.
    ''' </summary>
    Private Function GetFilePropertyColumns() As List(Of String)
        Dim columns As List(Of String) = New List(Of String)()
        If cltColumnManagerSettings IsNot Nothing Then
            columns.AddRange(CType(cltColumnManagerSettings.ColumnManager.FilePropertyColumns, IEnumerable(Of String)))
        End If
        Return columns
    End Function

#Region "buttons Command"

    ''' <summary>
    ''' The host moves first, so InitializeData then reads the next mapping's Source, SourceType and
    ''' defaults.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNext.Click
        viewConfig.DoNext()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        InitializeData()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me._primarySource = Nothing
    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPrevious.Click
        viewConfig.DoPrevious()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        InitializeData()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Me._primarySource = Nothing
    End Sub


    ''' <summary>
    ''' Reloads the column lists, rebinds the combo box and shows the host's current mapping. Any
    ''' exception is logged and the form stays as it was.
    ''' </summary>
    Private Sub InitializeData()
        Try

            Me.listOfUserDefined.Clear()
            ' Throws if cltColumnManagerSettings is still Nothing, which is why Form_Load assigns
            ' it before this call.
            Me.listOfUserDefined.AddRange(CType(Me.cltColumnManagerSettings.ColumnManager.MetadataColumns, IEnumerable(Of String)))


            Me.listofFileProperties.Clear()

            Me.listofFileProperties.AddRange(CType(Me.cltColumnManagerSettings.ColumnManager.FilePropertyColumns, IEnumerable(Of String)))

            Me.ListOfFunctionColumns.Clear()

            Me.ListOfFunctionColumns.AddRange(CType(Me.cltColumnManagerSettings.ColumnManager.FunctionColumns, IEnumerable(Of String)))
            InitializeMeasureCollection()


            ' The member names are set before SetDataSource so the new binding uses them.
            GCBSource.ValueMember = ResourceStrings.eju()
            GCBSource.DisplayMember = ResourceStrings.ebj()
            GCBSource.SetGroupMember(ResourceStrings.ejv())
            GCBSource.SetDataSource(New BindingSource(Me._measureCollection, String.Empty))

            If viewConfig IsNot Nothing Then
                ' The cast to IColumnMappingHost requires the same host object to implement that
                ' interface too.
                Me._fileMetaData = DirectCast(Me.viewConfig, MetadataMappingContracts.IColumnMappingHost).Source
                Me._colSourceType = DirectCast(Me.viewConfig, MetadataMappingContracts.IColumnMappingHost).SourceType
                Me._defaultValue = DirectCast(Me.viewConfig, MetadataMappingContracts.IColumnMappingHost).AlternateValue

                ' A saved type of ekh is searched for in group ejs, and any other type must equal
                ' the group itself. For example, type ekh with source "X" matches the ejs item
                ' whose Display is "X".
                Dim ds As ItemDescriptor = Me._measureCollection.Where(Function(x) x.Group = If(Me._colSourceType = ResourceStrings.ekh(), ResourceStrings.ejs(), Me._colSourceType) And x.Display = Me._fileMetaData) _
                                                        .Select(Function(y) y).FirstOrDefault

                ' An unmatched source, such as free text, is shown as typed text instead of as a
                ' selected item.
                If ds Is Nothing Then
                    GCBSource.Text = Me._fileMetaData
                Else
                    ' The handler is detached while the selection is set from code, so a saved
                    ' function does not open its formula dialog.
                    RemoveHandler GCBSource.SelectedIndexChanged, AddressOf GCBSource_SelectedIndexChanged
                    GCBSource.SelectedItem = ds
                    AddHandler GCBSource.SelectedIndexChanged, AddressOf GCBSource_SelectedIndexChanged
                End If

                ' Setting this text raises TextChanged, which runs txtDestination_Click and may
                ' disable SetValueButton.
                txtDestination.Text = DirectCast(Me.viewConfig, MetadataMappingContracts.IColumnMappingHost).Destination
                txtDefault.Text = Me._defaultValue

                ' The navigation buttons follow the host's position after each move.
                cmdNext.Enabled = viewConfig.CanMoveNext()
                cmdPrevious.Enabled = viewConfig.CanMovePrevious()
            End If

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ekb(), ResourceStrings.enc(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only checks that the destination is not blank or whitespace. If an exception is caught, the
    ''' function ends without a Return and so yields False.
    ''' </summary>
    Private Function IsValid() As Boolean
        Try
            If String.IsNullOrEmpty(txtDestination.Text.Trim()) Then
                MessageBox.Show(ResourceStrings.ekj(), ResourceStrings.ekk(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If
            Return True
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ekb(), ResourceStrings.ekl(), ex.Message)
        End Try
    End Function

    Private Sub ModifyListView()
        ' Sends the fields that SetValueButton_Click has just stored; the host updates its mapping
        ' list from them.
        viewConfig.ModifyListView(Me.txtDestination.Text, Me._colSourceType, Me._fileMetaData, Me._defaultValue, True)
    End Sub

    ''' <summary>
    ''' Saves the mapping to the host, records a new source name in the settings, persists them,
    ''' then rebuilds the combo box and reselects the saved source.
    ''' </summary>
    Private Sub SetValueButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetValueButton.Click
        Try
            If IsValid() Then
                ' With no item selected, the typed text is treated as a file property (group ekg).
                Dim selectedGroup As String = If((GCBSource.SelectedItem IsNot Nothing), DirectCast(GCBSource.SelectedItem, ItemDescriptor).Group, ResourceStrings.ekg())
                Dim selectedDisplay As String = If((GCBSource.SelectedItem IsNot Nothing), DirectCast(GCBSource.SelectedItem, ItemDescriptor).Display, GCBSource.Text)
                ' Reverses the mapping used in InitializeData, so a function entry is saved with
                ' source type ekh.
                If selectedGroup = ResourceStrings.ejs() Then
                    selectedGroup = ResourceStrings.ekh()
                End If
                Me._colSourceType = selectedGroup

                Me._dictionaryColumnName = txtDestination.Text.Trim()
                Me._fileMetaData = selectedDisplay
                Me._defaultValue = txtDefault.Text

                ' The fields must be assigned before this call because ModifyListView reads them.
                ModifyListView()

                ' A source name not yet among the file property columns is recorded. An ekh source
                ' that is not yet a function column goes there, and a source of any other type is added to
                ' the file property columns.
                If Not cltColumnManagerSettings.ColumnManager.FilePropertyColumns.Contains(Me._fileMetaData) Then
                    ' For example, a new formula "Y" picked from group ejs arrives here as ekh and
                    ' is added to FunctionColumns. A typed name with no selection is added to
                    ' FilePropertyColumns instead, so on the rebuild it appears under ekg.
                    If selectedGroup = ResourceStrings.ekh() And Not cltColumnManagerSettings.ColumnManager.FunctionColumns.Contains(Me._fileMetaData) Then
                        cltColumnManagerSettings.ColumnManager.FunctionColumns.Add(Me._fileMetaData)
                    ElseIf selectedGroup <> ResourceStrings.ekh() Then
                        cltColumnManagerSettings.ColumnManager.FilePropertyColumns.Add(Me._fileMetaData)
                    End If
                End If


                ' Persists before the lists are reloaded, and the rebuild below reads from the
                ' same settings object.
                cltColumnManagerSettings.Persist()
                Me.listOfUserDefined.Clear()
                Me.listOfUserDefined.AddRange(CType(Me.cltColumnManagerSettings.ColumnManager.MetadataColumns, IEnumerable(Of String)))

                Me.listofFileProperties.Clear()
                Me.listofFileProperties.AddRange(CType(Me.cltColumnManagerSettings.ColumnManager.FilePropertyColumns, IEnumerable(Of String)))


                Me.ListOfFunctionColumns.Clear()
                Me.ListOfFunctionColumns.AddRange(CType(Me.cltColumnManagerSettings.ColumnManager.FunctionColumns, IEnumerable(Of String)))

                InitializeMeasureCollection()

                GCBSource.ValueMember = ResourceStrings.eju()
                GCBSource.DisplayMember = ResourceStrings.ebj()
                GCBSource.SetGroupMember(ResourceStrings.ejv())
                GCBSource.SetDataSource(New BindingSource(Me._measureCollection, String.Empty))

                ' Same group rule as in InitializeData, so a newly added name is now found and
                ' selected.
                Dim ds As ItemDescriptor = Me._measureCollection.Where(Function(x) x.Group = If(selectedGroup = ResourceStrings.ekh(), ResourceStrings.ejs(), selectedGroup) And x.Display = selectedDisplay) _
                                                        .Select(Function(y) y).FirstOrDefault

                If ds Is Nothing Then
                    GCBSource.Text = selectedDisplay
                Else
                    ' The handler is detached while the selection is set from code, so a saved
                    ' function does not open its formula dialog.
                    RemoveHandler GCBSource.SelectedIndexChanged, AddressOf GCBSource_SelectedIndexChanged
                    GCBSource.SelectedItem = ds
                    AddHandler GCBSource.SelectedIndexChanged, AddressOf GCBSource_SelectedIndexChanged
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ena(), ResourceStrings.enb(), ex.Message)
        Finally
            ' Reset whether or not the save succeeded.
            Me._isNewColumn = False
        End Try
    End Sub

    ''' <summary>
    ''' Centers the form, loads the settings and fills the form. The status label is then shown if
    ''' the set button ended up disabled.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            ' Center form to the screen.
            CenterFormToScreen()
            ' Must run before InitializeData, which reads every column list from this object.
            cltColumnManagerSettings = ColumnManagerSettings.__n7c6805c69d6f2747d1d935f8()
            Me.InitializeData()
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ekb(), ResourceStrings.efj(), ex.Message)
        Finally
            If Not SetValueButton.Enabled Then
                statusLabel.Visible = True
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Centers the form on the primary screen.
    ''' </summary>
    Private Sub CenterFormToScreen()
        ' Code to center the form.
        Dim screenWidth As Integer = Screen.PrimaryScreen.Bounds.Width
        Dim screenHeight As Integer = Screen.PrimaryScreen.Bounds.Height

        ' For example, a 1920 by 1080 screen and an 800 by 600 form give a location of (560, 240).
        ' Odd differences are halved to x.5 and rounded to the nearest even integer by CType.
        Dim formWidth As Integer = screenWidth - Me.Width
        Dim formHeight As Integer = screenHeight - Me.Height

        ' Places the form location into a Point object.
        Me.Location = New Point(CType((formWidth / 2), Integer), CType((formHeight / 2), Integer))
    End Sub

    ''' <summary>
    ''' Selects index 0, which is the blank item after InitializeMeasureCollection.
    ''' </summary>
    Private Sub ClearFields()
        GCBSource.SelectedIndex = 0
        txtDefault.Text = ""
    End Sub

    ''' <summary>
    ''' Clears any error shown for the destination and re-enables the set button.
    ''' </summary>
    Private Sub txtDestination_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ErrorProvider1.Clear()
        SetValueButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Expects the form to have an Owner; with none, the access throws.
    ''' </summary>
    Private Sub SetValueForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Owner.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens a FormulaDialog when an ejs entry is chosen by the user, then selects the matching,
    ''' renamed or new entry. Every selection made from code here detaches this handler first, so
    ''' the dialog does not open again.
    ''' </summary>
    Private Sub GCBSource_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles GCBSource.SelectedIndexChanged
        Try
            Dim sModel As New ItemDescriptor
            If GCBSource.SelectedItem IsNot Nothing Then
                Dim selectedItem = DirectCast(GCBSource.SelectedItem, ItemDescriptor)
                If selectedItem IsNot Nothing And
                    String.Equals(selectedItem.Group, ResourceStrings.ejs(), StringComparison.InvariantCultureIgnoreCase) Then

                    Dim selectedValueText As String = GCBSource.Text
                    Dim selectedValue As String = selectedValueText
                    ' The ejt entry starts the dialog with an empty formula, and any other
                    ' function entry starts it with its current text.
                    selectedValue = CStr(IIf(selectedValue IsNot Nothing And Not String.Equals(selectedValue, ResourceStrings.ejt(), StringComparison.InvariantCultureIgnoreCase), selectedValue, ""))
                    Dim formula As String = ""

                    Dim frm As New FormulaDialog(selectedValue, formula)
                    If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        ' Editing an existing function: if another ejs entry already has the new
                        ' formula text (leading "=" removed), that entry is selected instead.
                        If Not String.Equals(selectedItem.Display, ResourceStrings.ejt(), StringComparison.InvariantCultureIgnoreCase) Then
                            Dim fCol As IEnumerable(Of ItemDescriptor) = _measureCollection.Where(Function(x) x.Group = ResourceStrings.ejs() And
                                                                                                        String.Equals(x.Display, frm.Formula.TrimStart("="c))) _
                                                  .Select(Function(z) z)

                            If fCol.Count > 0 Then
                                sModel = fCol.FirstOrDefault
                            Else

                                ' Otherwise the entry with the same Value (its own index) is
                                ' renamed in place. For example, item 40 "A" becomes "B" when the
                                ' dialog returns "=B".
                                Dim ds As ItemDescriptor = _measureCollection.Where(Function(x) x.Group = ResourceStrings.ejs() And
                                                                                                            x.Value = selectedItem.Value) _
                                                                       .Select(Function(z) z).FirstOrDefault

                                ds.Display = frm.Formula.TrimStart("="c)

                                sModel = selectedItem
                            End If
                        Else
                            ' Starting from ejt: an existing entry with the same formula is
                            ' reused, and otherwise a new ejs entry is appended with Value equal
                            ' to its index.
                            Dim col As IEnumerable(Of ItemDescriptor) = _measureCollection.Where(Function(x) x.Group = ResourceStrings.ejs() And
                                                                                                        String.Equals(x.Display, frm.Formula.TrimStart("="c))) _
                                                   .Select(Function(z) z)

                            If col.Count > 0 Then
                                sModel = col.FirstOrDefault
                            Else
                                sModel = CreateModel(ResourceStrings.ejs(), frm.Formula.TrimStart("="c))
                                Me._measureCollection.Add(sModel)
                            End If
                        End If

                        Dim ddod As ItemDescriptor = DirectCast(GCBSource.SelectedItem, ItemDescriptor)

                        ' Rebinding makes a renamed or newly added entry visible in the list.
                        Me.GCBSource.ValueMember = ResourceStrings.eju()
                        Me.GCBSource.DisplayMember = ResourceStrings.ebj()
                        Me.GCBSource.SetGroupMember(ResourceStrings.ejv())
                        Me.GCBSource.SetDataSource(New BindingSource(Me._measureCollection, String.Empty))

                        RemoveHandler GCBSource.SelectedIndexChanged, AddressOf GCBSource_SelectedIndexChanged
                        GCBSource.SelectedItem = sModel
                        GCBSource.SetIndex(GCBSource.Items.IndexOf(sModel))
                        AddHandler GCBSource.SelectedIndexChanged, AddressOf GCBSource_SelectedIndexChanged
                    Else
                        ' When the dialog is cancelled, the chosen function stays selected.
                        ' Selecting ejt or an empty entry falls back to the blank item.
                        RemoveHandler GCBSource.SelectedIndexChanged, AddressOf GCBSource_SelectedIndexChanged
                        If Not String.IsNullOrEmpty(selectedItem.Display) And Not String.Equals(selectedItem.Display, ResourceStrings.ejt(), StringComparison.InvariantCultureIgnoreCase) Then
                            GCBSource.SelectedItem = selectedItem
                            GCBSource.SetIndex(GCBSource.Items.IndexOf(selectedItem))
                        Else
                            GCBSource.SelectedItem = _measureCollection.Where(Function(z) z.Display = "" And z.Group = "").Select(Function(z) z).FirstOrDefault
                        End If

                        AddHandler GCBSource.SelectedIndexChanged, AddressOf GCBSource_SelectedIndexChanged
                    End If
                End If
            End If

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ejw(), ResourceStrings.ejx(), ex.Message)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Passes the committed index to the combo box's SetIndex.
    ''' </summary>
    Private Sub GCBSource_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As EventArgs) Handles GCBSource.SelectionChangeCommitted
        Dim cltCombo As Controls2.MappingComboBox = DirectCast(sender, Controls2.MappingComboBox)
        cltCombo.SetIndex(cltCombo.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Any text change, whether typed or caused by a selection, calls SetIndex with 0.
    ''' </summary>
    Private Sub GCBSource_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles GCBSource.TextChanged
        Dim cltCombo As Controls2.MappingComboBox = DirectCast(sender, Controls2.MappingComboBox)
        cltCombo.SetIndex(0)
    End Sub

    ''' <summary>
    ''' Runs on destination text changes. The ekv destination may be set only when the host reports
    ''' file content approval as enabled, and otherwise the button is disabled with a three-second
    ''' tooltip.
    ''' </summary>
    Private Sub txtDestination_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtDestination.TextChanged
        If String.Equals(txtDestination.Text, ResourceStrings.ekv(), StringComparison.InvariantCultureIgnoreCase) Then
            SetValueButton.Enabled = viewConfig.IsFileContentApprovalEnabled()
        Else
            SetValueButton.Enabled = True
        End If

        If Not SetValueButton.Enabled Then
            ToolTip1.Show(ResourceStrings.emz(), Me, SetValueButton.Location, 3000)
            ToolTip1.Show(ResourceStrings.emz(), Me, SetValueButton.Location, 3000)
        End If
        ' The status label is visible exactly when the set button is disabled.
        statusLabel.Visible = Not SetValueButton.Enabled
    End Sub

    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles closeButton.Click

    End Sub

#End Region

End Class

End Namespace
