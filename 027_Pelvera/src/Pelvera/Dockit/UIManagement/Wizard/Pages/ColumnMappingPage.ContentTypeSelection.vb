' Handles selection changes in the column-mapping page's grouping combo boxes and content type
' combo boxes. When the chosen entry belongs to the constant group, a FunctionBuilder dialog
' collects a formula. On OK, the code does one of three things: it reuses a column whose display
' text already equals the formula, renames the chosen entry in place, or adds a new constant
' column to the shared _columnCollection. Every grouping combo is then rebound to that collection
' by LoadAllComboColumns, and both content type combos are reloaded. Each handler is detached
' while the selection is set in code, so the dialog does not reopen recursively.
Imports SortOrder = Pelvera.Dockit.AllList.Updating.SortOrder
Imports System.ServiceModel
Imports Pelvera.Dockit.Importing
Imports Pelvera.Windows.Application
Imports System.Collections.ObjectModel
Imports System.Dynamic
Imports Pelvera.Dockit.AllList.Updating
Imports Microsoft.SharePoint
Imports Pelvera.DMS
Imports Pelvera.DMS.Setting
Imports Pelvera.Windows.Application.Logging


Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    Partial Public Class ColumnMappingPage
        Inherits Pelvera.Windows.Application.UI.FormView
        Implements Pelvera.Windows.Application.UI.IWizardViewTransition

        ''' <summary>
        ''' Runs only when _OffWindowUpdate is True and no template is being applied. The sender's
        ''' position in ControlPanel.Controls is used both to re-fetch the combo after rebinding and
        ''' to exclude it from LoadAllComboColumns.
        ''' </summary>
        Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                If (_OffWindowUpdate = True) And (_isTemplatSelection = False) Then
                    Dim selectedColumn As New GroupingColumns
                    Dim combo = CType(sender, Pelvera.DocKIT.Controls.GroupingCombobox)
                    ' Stored as Object but used as an integer control index. After the rebind it
                    ' is the only handle used to reach the sender again.
                    Dim index As Object = ControlPanel.Controls.IndexOf(combo)
                    If (Not combo Is Nothing) AndAlso (Not CType(combo, ComboBox).SelectedItem Is Nothing) Then
                        Dim currentColumn = CType(CType(combo, ComboBox).SelectedItem, GroupingColumns)
                        ' Only entries in the constant group open the formula builder. Any other
                        ' entry skips straight to setting the edited flags.
                        If (Not currentColumn Is Nothing) And (String.Equals(currentColumn.Group, Dialogs.Resources.ComboIndex.Constant, StringComparison.InvariantCultureIgnoreCase)) Then
                            Dim strText As String = CType(ControlPanel.Controls(index), ComboBox).Text
                            ' Seeds the dialog with the combo's current text, unless that text is
                            ' the FormulaItem placeholder. In that case the builder opens empty.
                            strText = IIf((Not strText Is Nothing) And (Not String.Equals(strText, Dialogs.Resources.ComboIndex.FormulaItem, StringComparison.InvariantCultureIgnoreCase)), strText, "")
                            Dim objFormulaBuilder As New FunctionBuilder(strText, "")
                            If objFormulaBuilder.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                                ' A real formula entry is edited in place or swapped for a match.
                                ' The placeholder entry instead creates a new constant column.
                                If Not String.Equals(currentColumn.Display, Dialogs.Resources.ComboIndex.FormulaItem, StringComparison.InvariantCultureIgnoreCase) Then
                                    ' TrimStart strips every leading '=' from the result, so
                                    ' "=A+B" and "==A+B" both look for a column displayed as
                                    ' "A+B".
                                    Dim objnewFormulaColumn = From newFormulaColumn In _columnCollection _
                                 Where newFormulaColumn.Display = objFormulaBuilder.Formula.TrimStart("=") _
                                 Select newFormulaColumn
                                    ' Picking the existing match keeps the collection free of two
                                    ' entries with the same formula text.
                                    If objnewFormulaColumn.Count > 0 Then
                                        selectedColumn = objnewFormulaColumn.FirstOrDefault()
                                    Else
                                        Dim obj = From z In _columnCollection Where z.Display = currentColumn.Display Select z
                                        ' Renames the first collection entry whose Display equals
                                        ' the selected one. All combos share this collection, so
                                        ' the new text appears in each of them after the rebind.
                                        obj.FirstOrDefault().Display = objFormulaBuilder.Formula.TrimStart("=")
                                        selectedColumn = currentColumn
                                    End If
                                Else
                                    Dim objnewFormulaColumn = From newFormulaColumn In _columnCollection _
                                  Where newFormulaColumn.Display = objFormulaBuilder.Formula.TrimStart("=") _
                                  Select newFormulaColumn
                                    If objnewFormulaColumn.Count > 0 Then
                                        selectedColumn = objnewFormulaColumn.FirstOrDefault()
                                    Else
                                        ' Appending to the shared collection makes the new formula
                                        ' selectable in every grouping combo once
                                        ' LoadAllComboColumns rebinds them.
                                        selectedColumn = SetGroupingColumns(Dialogs.Resources.ComboIndex.Constant, objFormulaBuilder.Formula.TrimStart("="))
                                        _columnCollection.Add(selectedColumn)
                                    End If
                                End If
                                ' Passing the sender's index stops LoadAllComboColumns from
                                ' restoring its old selection. The lines below set it to
                                ' selectedColumn instead.
                                LoadAllComboColumns(index)
                                LoadContentTypeComboBox(CboDocumentContentType, True)
                                LoadContentTypeComboBox(cboFolderContentType, True)
                                Try
                                    Try
                                        ' Without detaching, assigning SelectedItem would raise
                                        ' SelectedIndexChanged again and reopen the formula
                                        ' dialog. Errors in this block are swallowed.
                                        RemoveHandler CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).SelectedIndexChanged, AddressOf OnSelectionChanged
                                        CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).SelectedItem = selectedColumn
                                        ' HighlightIndex follows the item's position in the newly
                                        ' bound Items list. It is -1 if selectedColumn is not
                                        ' found there.
                                        CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).HighlightIndex = CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).Items.IndexOf(selectedColumn)
                                    Catch ex As Exception
                                    End Try
                                Finally
                                    ' Re-attaching in Finally keeps the combo wired even when the
                                    ' inner block failed.
                                    AddHandler CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).SelectedIndexChanged, AddressOf OnSelectionChanged
                                End Try
                            Else
                                ' Dialog cancelled: this branch restores a sensible selection
                                ' without changing the collection.
                                Try
                                    Try
                                        RemoveHandler CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).SelectedIndexChanged, AddressOf OnSelectionChanged
                                        ' A non-empty, non-placeholder formula stays selected.
                                        ' Otherwise the combo falls back to the blank entry, whose
                                        ' Display and Group are both empty.
                                        If Not String.IsNullOrEmpty(currentColumn.Display) And Not String.Equals(currentColumn.Display, Dialogs.Resources.ComboIndex.FormulaItem, StringComparison.InvariantCultureIgnoreCase) Then
                                            CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).SelectedItem = currentColumn
                                            CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).HighlightIndex = CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).Items.IndexOf(currentColumn)
                                        Else
                                            Dim cbo As Pelvera.DocKIT.Controls.GroupingCombobox = CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox)
                                            Dim itemIndex = From z In _columnCollection Where z.Display = "" And z.Group = "" Select z
                                            ' If no blank entry exists, FirstOrDefault yields
                                            ' Nothing, which clears the selection.
                                            cbo.SelectedItem = itemIndex.FirstOrDefault()
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Finally
                                    AddHandler CType(ControlPanel.Controls(index), Pelvera.DocKIT.Controls.GroupingCombobox).SelectedIndexChanged, AddressOf OnSelectionChanged
                                End Try
                            End If
                        End If
                    End If
                    ' Set whenever the guard passed, even if the dialog was cancelled or a
                    ' non-constant entry was chosen.
                    _isColumnMappingTemplateEdited = True
                    _isTemplateEditedAndDropDownSelected = True
                End If
            Catch ex As Exception
                ' Failures are logged and not rethrown, so the wizard stays usable.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Dialogs.Resources.Button.Wizard, Dialogs.Resources.ErrMsg.ComboSelectionChangeEventGroupingColumnMappingPage, ex.Message)
            Finally
                ' Runs in Finally, so the page is marked dirty even when the guard condition was
                ' false.
                IsDirty = True
            End Try
        End Sub
        ''' <summary>
        ''' Mirrors OnSelectionChanged for the content type combos, but works on the sender directly
        ''' rather than through a ControlPanel index. After a formula is accepted it rebinds all
        ''' grouping combos and reloads both content type combos, passing False only for the combo
        ''' that raised the event.
        ''' </summary>
        Private Sub OnContenttypeSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                If (_OffWindowUpdate = True) And (_isTemplatSelection = False) Then
                    Dim selectedColumn As New GroupingColumns
                    Dim combo = CType(sender, Pelvera.DocKIT.Controls.GroupingCombobox)
                    If (Not combo Is Nothing) AndAlso (Not CType(combo, ComboBox).SelectedItem Is Nothing) Then
                        Dim currentColumn = CType(CType(combo, ComboBox).SelectedItem, GroupingColumns)
                        If (Not currentColumn Is Nothing) And (String.Equals(currentColumn.Group, Dialogs.Resources.ComboIndex.Constant, StringComparison.InvariantCultureIgnoreCase)) Then
                            Dim strText As String = CType(combo, ComboBox).Text
                            strText = IIf((Not strText Is Nothing) And (Not String.Equals(strText, Dialogs.Resources.ComboIndex.FormulaItem, StringComparison.InvariantCultureIgnoreCase)), strText, "")
                            Dim objFormulaBuilder As New FunctionBuilder(strText, "")
                            If objFormulaBuilder.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                                If Not String.Equals(currentColumn.Display, Dialogs.Resources.ComboIndex.FormulaItem, StringComparison.InvariantCultureIgnoreCase) Then
                                    Dim objnewFormulaColumn = From newFormulaColumn In _columnCollection _
                                     Where newFormulaColumn.Display = objFormulaBuilder.Formula.TrimStart("=") _
                                     Select newFormulaColumn
                                    If objnewFormulaColumn.Count > 0 Then
                                        selectedColumn = objnewFormulaColumn.FirstOrDefault()
                                    Else
                                        Dim objviewFieldToShowItem = From z In _columnCollection Where z.Display = currentColumn.Display Select z
                                        objviewFieldToShowItem.FirstOrDefault().Display = objFormulaBuilder.Formula.TrimStart("=")
                                        selectedColumn = currentColumn
                                    End If
                                Else
                                    Dim objnewFormulaColumn = From newFormulaColumn In _columnCollection _
                                     Where newFormulaColumn.Display = objFormulaBuilder.Formula.TrimStart("=") _
                                     Select newFormulaColumn
                                    If objnewFormulaColumn.Count > 0 Then
                                        selectedColumn = objnewFormulaColumn.FirstOrDefault()
                                    Else
                                        selectedColumn = SetGroupingColumns(Dialogs.Resources.ComboIndex.Constant, objFormulaBuilder.Formula.TrimStart("="))
                                        _columnCollection.Add(selectedColumn)
                                    End If
                                End If
                                ' -1 matches no control index, so every grouping combo in
                                ' ControlPanel gets its previous selection restored.
                                LoadAllComboColumns(-1)
                                ' Both content type combos are reloaded because the shared
                                ' collection may have changed. The sender gets False, and its
                                ' selection is then set explicitly below.
                                LoadContentTypeComboBox(CboDocumentContentType, IIf(combo Is CboDocumentContentType, False, True))
                                LoadContentTypeComboBox(cboFolderContentType, IIf(combo Is cboFolderContentType, False, True))
                                Try
                                    Try
                                        ' This detaches OnContenttypeSelectionChanged, the handler
                                        ' these combos use, not OnSelectionChanged.
                                        RemoveHandler CType(combo, ComboBox).SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                                        CType(combo, ComboBox).SelectedItem = selectedColumn
                                        CType(combo, Pelvera.DocKIT.Controls.GroupingCombobox).HighlightIndex = CType(combo, ComboBox).Items.IndexOf(selectedColumn)
                                    Catch ex As Exception
                                    End Try
                                Finally
                                    AddHandler CType(combo, ComboBox).SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                                End Try
                            Else
                                ' Cancel path: a single Try block here swallows any error and
                                ' still re-attaches the handler in Finally.
                                Try
                                    RemoveHandler CType(combo, ComboBox).SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                                    If Not String.IsNullOrEmpty(currentColumn.Display) And Not String.Equals(currentColumn.Display, Dialogs.Resources.ComboIndex.FormulaItem, StringComparison.InvariantCultureIgnoreCase) Then
                                        CType(combo, ComboBox).SelectedItem = currentColumn
                                        CType(combo, Pelvera.DocKIT.Controls.GroupingCombobox).HighlightIndex = CType(combo, ComboBox).Items.IndexOf(currentColumn)
                                    Else
                                        Dim cbo As Pelvera.DocKIT.Controls.GroupingCombobox = combo
                                        Dim itemIndex = From z In _columnCollection Where z.Display = "" And z.Group = "" Select z
                                        ' As in the grouping case, a missing blank entry leaves
                                        ' SelectedItem as Nothing.
                                        CType(cbo, ComboBox).SelectedItem = itemIndex.FirstOrDefault()
                                    End If
                                Catch ex As Exception
                                Finally
                                    AddHandler CType(combo, ComboBox).SelectedIndexChanged, AddressOf OnContenttypeSelectionChanged
                                End Try
                            End If
                        End If
                    End If
                    ' Marks the template as edited, whether or not a formula was accepted.
                    _isColumnMappingTemplateEdited = True
                    _isTemplateEditedAndDropDownSelected = True
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Dialogs.Resources.Button.Wizard, Dialogs.Resources.ErrMsg.SelectionChangeEventGroupingColumnMappingPage, ex.Message)
            Finally
                ' Set in Finally, so this also happens when the guard rejected the event.
                IsDirty = True
            End Try
        End Sub
        ''' <summary>
        ''' Rebinds every GroupingCombobox in ControlPanel to _columnCollection and restores each
        ''' combo's previous selection and text. The combo at selectedindex is skipped because its
        ''' caller sets its selection itself. Pass -1 to restore all of them.
        ''' </summary>
        Private Sub LoadAllComboColumns(ByVal selectedindex As Integer)
            For Each itm As Control In ControlPanel.Controls
                Dim objcolumn As String = String.Empty
                If TypeOf itm Is Pelvera.DocKIT.Controls.GroupingCombobox Then
                    Dim cbo = CType(itm, Pelvera.DocKIT.Controls.GroupingCombobox)
                    Try
                        ' The selected item and text are captured before DataSource is replaced,
                        ' because rebinding resets the selection.
                        Dim selectedIndexColumn As GroupingColumns = CType(CType(cbo, ComboBox).SelectedItem, GroupingColumns)
                        objcolumn = CType(cbo, ComboBox).Text
                        CType(cbo, ComboBox).ValueMember = Dialogs.Resources.ComboIndex.Display
                        CType(cbo, ComboBox).DisplayMember = Dialogs.Resources.ComboIndex.Value
                        cbo.GroupMember = Dialogs.Resources.ComboIndex.Group
                        ' Each combo gets its own BindingSource. Combos sharing one source would
                        ' share a current position, so selecting in one would move the others.
                        cbo.DataSource = New BindingSource(_columnCollection, String.Empty)
                        If Not ControlPanel.Controls.IndexOf(itm) = selectedindex Then
                            Try
                                ' Detached so that restoring the old selection does not fire
                                ' OnSelectionChanged and open the formula dialog.
                                RemoveHandler CType(cbo, ComboBox).SelectedIndexChanged, AddressOf OnSelectionChanged
                                CType(cbo, ComboBox).SelectedItem = selectedIndexColumn
                                cbo.HighlightIndex = CType(cbo, ComboBox).Items.IndexOf(selectedIndexColumn)
                            Catch ex As Exception
                            Finally
                                AddHandler CType(cbo, ComboBox).SelectedIndexChanged, AddressOf OnSelectionChanged
                                ' If the old item is no longer in the list (for example, it was
                                ' never selected) and the text is now empty, the captured text is
                                ' put back so typed content is not lost.
                                If CType(cbo, ComboBox).SelectedItem Is Nothing AndAlso String.IsNullOrEmpty(CType(cbo, ComboBox).Text) Then
                                    CType(cbo, ComboBox).Text = objcolumn
                                End If
                            End Try
                        End If
                    Catch ex As Exception
                        ' On failure the error is logged and the text captured before the failure
                        ' is restored. The loop then continues with the next control.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Dialogs.Resources.Button.Wizard, Dialogs.Resources.ErrMsg.LoadComboColumnsGroupingColumnMappingPage, ex.Message)
                        If Not cbo Is Nothing AndAlso TypeOf cbo Is Pelvera.DocKIT.Controls.GroupingCombobox Then
                            CType(cbo, ComboBox).Text = objcolumn
                        End If
                    End Try
                End If
            Next
        End Sub

    End Class

End Namespace
