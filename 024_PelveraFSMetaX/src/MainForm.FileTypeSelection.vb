' Fills the export list view with the candidate items for whichever file type is chosen in the
' combo box, and moves selected items out of that list when the move-right button is clicked.
' Choosing a type clears the list, matches the combo text against the StringTable labels, adds the
' matching prebuilt FileTypeItems array and re-sorts. Moving items records the current type once
' in _allFiles and _allFileTypes, hands the selection to MoveSelectedItems, then regroups what
' remains or calls ClearItemsForFileType when nothing is left. The selection handler reports
' errors in a message box, while the move handler writes them to the error log.
Imports Pelvera.Windows.FileSystem
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports App

Imports System.IO

Partial Public Class MainForm
	Inherits System.Windows.Forms.Form

#Region " File type selected "
	''' <summary>
	''' Runs on every index change of the combo box, so each pick rebuilds the list from scratch.
	''' The StringTable label methods are called when the event fires, and the first case whose
	''' label equals the combo text runs. A text that matches no label leaves the list empty.
	''' </summary>
	Private Sub OnFileTypeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileTypeComboBox.SelectedIndexChanged
		' Clearing first makes a new selection replace the previous type's items instead of
		' appending to them. It also leaves the list empty when the Select Case finds no match.
		ExportListView.Items.Clear()
		Try
			Select Case FileTypeComboBox.Text
				Case StringTable.FileType03Text()
					ExportListView.Items.AddRange(FileTypeItems03)
					SortExportList()
				Case StringTable.FileType04Text()
					ExportListView.Items.AddRange(FileTypeItems04)
					SortExportList()
				Case StringTable.FileType13Text()
					ExportListView.Items.AddRange(FileTypeItems13)
					SortExportList()
				Case StringTable.FileType15Text()
					ExportListView.Items.AddRange(FileTypeItems15)
					SortExportList()
				Case StringTable.FileType16Text()
					ExportListView.Items.AddRange(FileTypeItems16)
					SortExportList()
				Case StringTable.FileType17Text()
					ExportListView.Items.AddRange(FileTypeItems17)
					SortExportList()
				Case StringTable.FileType20Text()
					ExportListView.Items.AddRange(FileTypeItems20)
					SortExportList()
				Case StringTable.FileType21Text()
					ExportListView.Items.AddRange(FileTypeItems21)
					SortExportList()
				Case StringTable.FileType22Text()
					ExportListView.Items.AddRange(FileTypeItems22)
					SortExportList()
				Case StringTable.FileType23Text()
					ExportListView.Items.AddRange(FileTypeItems23)
					SortExportList()
				Case StringTable.FileType24Text()
					ExportListView.Items.AddRange(FileTypeItems24)
					SortExportList()
				Case StringTable.FileType31Text()
					ExportListView.Items.AddRange(FileTypeItems31)
					SortExportList()
				Case StringTable.FileType02Text()
					ExportListView.Items.AddRange(FileTypeItems02)
					SortExportList()
				Case StringTable.FileType25Text()
					ExportListView.Items.AddRange(FileTypeItems25)
					SortExportList()
				Case StringTable.FileType27Text()
					ExportListView.Items.AddRange(FileTypeItems27)
					SortExportList()
				Case StringTable.FileType26Text()
					ExportListView.Items.AddRange(FileTypeItems26)
					SortExportList()
				Case StringTable.FileType28Text()
					ExportListView.Items.AddRange(FileTypeItems28)
					SortExportList()
				Case StringTable.FileType29Text()
					ExportListView.Items.AddRange(FileTypeItems29)
					SortExportList()
				Case StringTable.FileType30Text()
					ExportListView.Items.AddRange(FileTypeItems30)
					SortExportList()
				Case StringTable.FileType33Text()
					ExportListView.Items.AddRange(FileTypeItems33)
					SortExportList()
				Case StringTable.FileType01Text()
					' FileTypeItems01 is the only array checked for Nothing. When it is unset, the
					' items come from PropertyItemProvider instead. That branch does not call
					' SortExportList, so the list keeps the order GetGeneralPropertyItems returns.
					If FileTypeItems01 IsNot Nothing Then
						ExportListView.Items.AddRange(FileTypeItems01)
						SortExportList()
					Else
						' A new provider is created on each such selection. Its result is not
						' stored in FileTypeItems01, so picking this type again rebuilds the
						' items.
						Dim atopopupmenu As New PropertyItemProvider()
						ExportListView.Items.AddRange(atopopupmenu.GetGeneralPropertyItems())
					End If
				Case StringTable.FileType32Text()
					ExportListView.Items.AddRange(FileTypeItems32)
					SortExportList()
				Case StringTable.FileType34Text()
					ExportListView.Items.AddRange(FileTypeItems34)
					SortExportList()
				Case StringTable.FileType35Text()
					ExportListView.Items.AddRange(FileTypeItems35)
					SortExportList()
				Case StringTable.FileType36Text()
					ExportListView.Items.AddRange(FileTypeItems36)
					SortExportList()
				Case StringTable.FileType18Text()
					ExportListView.Items.AddRange(FileTypeItems18)
					SortExportList()
				Case StringTable.FileType09Text()
					ExportListView.Items.AddRange(FileTypeItems09)
					SortExportList()
				Case StringTable.FileType11Text()
					ExportListView.Items.AddRange(FileTypeItems11)
					SortExportList()
				Case StringTable.FileType14Text()
					ExportListView.Items.AddRange(FileTypeItems14)
					SortExportList()
				Case StringTable.FileType19Text()
					ExportListView.Items.AddRange(FileTypeItems19)
					SortExportList()
				Case StringTable.FileType10Text()
					ExportListView.Items.AddRange(FileTypeItems10)
					SortExportList()
				Case StringTable.FileType06Text()
					ExportListView.Items.AddRange(FileTypeItems06)
					SortExportList()
				Case StringTable.FileType05Text()
					ExportListView.Items.AddRange(FileTypeItems05)
					SortExportList()
				Case StringTable.FileType08Text()
					ExportListView.Items.AddRange(FileTypeItems08)
					SortExportList()
				Case StringTable.FileType07Text()
					ExportListView.Items.AddRange(FileTypeItems07)
					SortExportList()
				Case StringTable.FileType12Text()
					ExportListView.Items.AddRange(FileTypeItems12)
					SortExportList()
				Case StringTable.FileType37Text()
					ExportListView.Items.AddRange(FileTypeItems37)
					SortExportList()
				Case StringTable.FileType38Text()
					ExportListView.Items.AddRange(FileTypeItems38)
					SortExportList()
				Case StringTable.FileType39Text()
					ExportListView.Items.AddRange(FileTypeItems39)
					SortExportList()
				Case StringTable.FileType40Text()
					ExportListView.Items.AddRange(FileTypeItems40)
					SortExportList()
				Case StringTable.FileType41Text()
					ExportListView.Items.AddRange(FileTypeItems41)
					SortExportList()
				Case StringTable.FileType42Text()
					ExportListView.Items.AddRange(FileTypeItems42)
					SortExportList()
				Case StringTable.FileType43Text()
					ExportListView.Items.AddRange(FileTypeItems43)
					SortExportList()
				Case StringTable.FileType44Text()
					ExportListView.Items.AddRange(FileTypeItems44)
					SortExportList()
				Case StringTable.FileType45Text()
					ExportListView.Items.AddRange(FileTypeItems45)
					SortExportList()
				Case StringTable.FileType46Text()
					ExportListView.Items.AddRange(FileTypeItems46)
					SortExportList()
				Case StringTable.FileType47Text()
					ExportListView.Items.AddRange(FileTypeItems47)
					SortExportList()
			End Select
		Catch ex As Exception
			' Any exception raised while filling the list ends the handler here and is shown to
			' the user. It is captioned with the product name.
			MessageBox.Show(ex.Message, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub
#End Region

#Region " Move Right Button "
	''' <summary>
	''' Does nothing to the lists unless at least one export item is selected, but SortExportList
	''' still runs afterwards in every case that does not throw.
	''' </summary>
	Private Sub OnExportRequested(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveRightButton.Click
		Try
			If ExportListView.SelectedItems.Count > 0 Then
				' The trimmed combo text is the key, so moving items of the same type twice adds
				' its label only once. Only _allFiles is checked, so _allFileTypes stays free of
				' duplicates only because both are added together here.
				Dim oas As Boolean = _allFiles.Contains(FileTypeComboBox.Text.Trim)
				If oas = False Then
					_allFiles.Add(FileTypeComboBox.Text.Trim())
					_allFileTypes.Add(FileTypeComboBox.Text.Trim())
				End If
				'------------------------------------------------------------
				Dim obox As ListView.SelectedListViewItemCollection = ExportListView.SelectedItems
				If obox.Count > 0 Then
					' Receives the live selected-items collection of the list view, so the
					' selection is read at this moment.
					MoveSelectedItems(obox)
				End If
				'------------------------------------------------------------
				Dim olis As ListView.ListViewItemCollection = ExportListView.Items
				' Counts the items left in the export list after the move, which decides between
				' regrouping them and clearing the type.
				If olis.Count > 0 Then
					BucketItemsByImageIndex(olis)
					' Index 0 exists because the count was checked above. Selecting it and
					' focusing the list leaves an item ready for the next move.
					ExportListView.Items(0).Selected = True
					ExportListView.Select()
				Else
					' Reached when the move emptied the export list for the current type.
					ClearItemsForFileType()
				End If
			End If
			' Sorting runs even when nothing was selected or moved.
			SortExportList()
		Catch ex As Exception
			' Unlike the combo handler, failures here are written to the active error log rather
			' than shown to the user. The entry uses three StringTable texts plus the exception
			' message.
			ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.ExportErrorText1(), StringTable.ExportErrorText2(), StringTable.ExportErrorText3(), ex.Message)
		End Try
	End Sub
#End Region

#Region " Max File Extensions "
	''' <summary>
	''' Each checkbox here is created when the form instance is constructed. Declaring them
	''' WithEvents lets handler methods attach through Handles clauses.
	''' </summary>
	Private WithEvents docCheckBox As New CheckBox()
	Private WithEvents xlsCheckBox As New CheckBox()
	Private WithEvents pptCheckBox As New CheckBox()
	Private WithEvents ppsCheckBox As New CheckBox()
	Private WithEvents docxCheckBox As New CheckBox()
	Private WithEvents xlsxCheckBox As New CheckBox()
	Private WithEvents pptxCheckBox As New CheckBox()
	Private WithEvents ppsxCheckBox As New CheckBox()
	Private WithEvents aiCheckBox As New CheckBox()
	Private WithEvents jpgCheckBox As New CheckBox()
	Private WithEvents tifCheckBox As New CheckBox()
	Private WithEvents bmpCheckBox As New CheckBox()
	Private WithEvents pngCheckBox As New CheckBox()
	Private WithEvents icoCheckBox As New CheckBox()
	Private WithEvents dotCheckBox As New CheckBox()
	Private WithEvents potCheckBox As New CheckBox()
	Private WithEvents dotxCheckBox As New CheckBox()
	Private WithEvents potxCheckBox As New CheckBox()
	Private WithEvents docmCheckBox As New CheckBox()
	Private WithEvents dotmCheckBox As New CheckBox()
	Private WithEvents emfCheckBox As New CheckBox()
	Private WithEvents wmfCheckBox As New CheckBox()
	Private WithEvents msgCheckBox As New CheckBox()
	Private WithEvents emlCheckBox As New CheckBox()
	Private WithEvents gifCheckBox As New CheckBox()
	Private WithEvents odtCheckBox As New CheckBox()
	Private WithEvents odpCheckBox As New CheckBox()
	Private WithEvents odsCheckBox As New CheckBox()
	Private WithEvents vsdCheckBox As New CheckBox()
	Private WithEvents fennodexCheckBox As New CheckBox()
	Private WithEvents wmaCheckBox As New CheckBox()
	Private WithEvents wmvCheckBox As New CheckBox()
	Private WithEvents mp3CheckBox As New CheckBox()
	Private WithEvents urlCheckBox As New CheckBox()
	Private WithEvents zipCheckBox As New CheckBox()
	Private WithEvents xpsCheckBox As New CheckBox()
	Private WithEvents xlsmCheckBox As New CheckBox()
	Private WithEvents xlsbCheckBox As New CheckBox()
	Private WithEvents ottCheckBox As New CheckBox()
	Private WithEvents odgCheckBox As New CheckBox()
	Private WithEvents pdfCheckBox As New CheckBox()
	Private WithEvents xltxCheckBox As New CheckBox()
	Private WithEvents xltmCheckBox As New CheckBox()
	Private WithEvents oftCheckBox As New CheckBox()
	Private WithEvents mhtCheckBox As New CheckBox()
	Private WithEvents psdCheckBox As New CheckBox()
	Private WithEvents GeneralCheckBox As New CheckBox()
	''' <summary>
	''' The vertical scroll bar is created with the form in the same way and is also declared
	''' WithEvents.
	''' </summary>
	Private WithEvents vScrollBar1 As New VScrollBar()
#End Region

End Class
