' Shows the category elements of an XML file in a grid, with each row's name in cell 1, a color
' swatch bitmap in cell 0 and the color text in the row's Tag. An owner-drawn color combo follows
' the selected row and recolors it. New rows come from NewColorDialog, and the last combo entry
' opens a ColorDialog for a custom color. Colors added either way are inserted before that last
' entry and recorded in preDefinedColors. Nothing is written until OK, which merges the grid back
' into the file and builds SelectedCategory from the selected row. The constructor must load the
' grid before filling the combo, because the combo adds the colors found in the row tags.
Imports System.Xml
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard

Namespace ActivityDialogs
Public Class CategoryColorForm
    ''' <summary>
    ''' Applied to btnDelete when the form loads and after a row is added or deleted. It is True
    ''' unless the constructor passes False.
    ''' </summary>
    Dim PreSelected As Boolean = True
    ''' <summary>
    ''' Set only in cmdOK_Click. It stays Nothing if the form closes another way or if building it
    ''' fails.
    ''' </summary>
    Dim SelectdCategory As RibbonLibrary.ColorInfo
    Public ReadOnly Property SelectedCategory As RibbonLibrary.ColorInfo
        Get
            Return SelectdCategory
        End Get
    End Property

    ''' <summary>
    ''' Names of every cbColor entry except the last one, kept in step with the combo so that each
    ''' color is listed once. LoadColorComboBox fills it, and the custom-color and new-category
    ''' paths add to it.
    ''' </summary>
    Dim preDefinedColors As New List(Of String)
    ''' <summary>
    ''' Names of category elements whose color could not be read. They are not shown in the grid
    ''' and are kept in the file when the grid is saved.
    ''' </summary>
    Dim skippedNames As New List(Of String)
    ''' <summary>
    ''' The grid is loaded first because LoadColorComboBox reads the row tags and selects the first
    ''' row's color.
    ''' </summary>
    Public Sub New(ByVal isPreSelectedRow As Boolean)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LoadDefaultCategories()
        ' Closes the BeginColumnFill call made at the start of LoadDefaultCategories.
        Contracts.GridHelper.EndColumnFill(CategoriesGrid)
        LoadColorComboBox()
        ' Stored after loading and applied in the Load handler, which overrides the delete-button
        ' state set while loading.
        PreSelected = isPreSelectedRow
    End Sub

#Region " Event Handlers "

    ''' <summary>
    ''' Adds default categories to the grid view
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDefaultCategories()

        Try
            Dim catFile As String = Contracts.AppPaths.GetCategoryFilePath()
            Contracts.GridHelper.BeginColumnFill(CategoriesGrid)
            ' Clears rows from any earlier load. Off the UI thread this goes through GridHelper
            ' rather than touching the grid directly.
            If CategoriesGrid.InvokeRequired Then
                Contracts.GridHelper.ClearRows(CategoriesGrid)
            Else
                CategoriesGrid.Rows.Clear()
            End If

            ' With no file, the grid stays empty and Delete is disabled. SaveDefaultCategories
            ' creates the file on OK.
            If File.Exists(catFile) Then
                Using reader As New XmlTextReader(catFile)
                    ' Keeps the reader from fetching external resources, such as a DTD, that the
                    ' file refers to.
                    reader.XmlResolver = Nothing
                    Dim doc As New XmlDocument()
                    doc.Load(reader)
                    Dim catNodes As XmlNodeList = Nothing

                    ' Matches elements with this tag at any depth, in document order, which
                    ' becomes the row order.
                    catNodes = doc.GetElementsByTagName(ResourceStrings.ela)

                    If catNodes IsNot Nothing Then
                        For Each node As XmlElement In catNodes
                            Dim dgvrow As New DataGridViewRow
                            ' The fill is clipped to the 20x15 bitmap, so it covers x 3..19 and y
                            ' 3..14. The 16x11 border drawn at (3,3) outlines exactly that area.
                            Dim DoucmentImage As Bitmap = New Bitmap(20, 15)
                            Using GraphicsImag As Graphics = Graphics.FromImage(DoucmentImage)
                                Try
                                    Dim DocumentColor As Color = New Color()
                                    Dim CC As ColorConverter = New ColorConverter()
                                    ' ConvertFromString fails on unknown text, and a missing
                                    ' attribute makes Attributes(...) Nothing. Both cases land in
                                    ' the catch below.
                                    DocumentColor = CType(CC.ConvertFromString(node.Attributes(ResourceStrings.fni).Value), System.Drawing.Color)
                                    Dim SB As SolidBrush = New SolidBrush(DocumentColor)
                                    GraphicsImag.FillRectangle(SB, 3, 3, 20, 15)
                                    GraphicsImag.DrawRectangle(System.Drawing.SystemPens.WindowText, 3, 3, 16, 11)
                                    dgvrow.CreateCells(CategoriesGrid, New Object() {DoucmentImage, node.Attributes(ResourceStrings.dug).Value})
                                    ' The tag keeps the attribute text exactly as written. Saving
                                    ' compares it with the file, and the combo matches it against
                                    ' entry names.
                                    dgvrow.Tag = node.Attributes(ResourceStrings.fni).Value
                                    CategoriesGrid.Rows.Add(dgvrow)
                                    SB.Dispose()
                                Catch loadEx As Exception
                                    ' A missing or unparsable color is logged, that element is
                                    ' skipped and its name kept in skippedNames, and loading goes on.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fne, ResourceStrings.fnk, loadEx.Message)
                                    skippedNames.Add(node.GetAttribute(ResourceStrings.dug))
                                End Try
                            End Using
                        Next
                    End If
                End Using
            End If
            ' This value lasts only until the Load handler sets Delete from PreSelected.
            If CategoriesGrid.Rows.Count > 0 Then
                btnDelete.Enabled = True
            Else
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            ' Any other failure, such as an unreadable file, is only logged. Rows added before the
            ' failure stay in the grid, and later nodes are skipped.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fne, ResourceStrings.fnk, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Merges the grid into the file instead of rewriting it. Matching elements get the row's
    ''' color, rows without a match become new elements, and unmatched elements are removed unless
    ''' their names are in skippedNames.
    ''' </summary>
    Private Sub SaveDefaultCategories()
        Try
            Dim catFile As String = Contracts.AppPaths.GetCategoryFilePath()
            If Not (File.Exists(catFile)) Then
                ' Gives the file an empty root element, so Load succeeds and DocumentElement
                ' exists for AppendChild.
                CreateDefaultCategoriesFile(catFile)
            End If
            Dim doc As New XmlDocument()
            ' As in loading, external resources referenced by the file are not fetched.
            doc.XmlResolver = Nothing
            doc.Load(catFile)
            ' The list from GetElementsByTagName is live, so elements appended below also appear
            ' in it during the later passes.
            Dim catNodes As XmlNodeList = doc.GetElementsByTagName(ResourceStrings.ela)
            Dim nodeExists As Boolean

            For Each row As DataGridViewRow In CategoriesGrid.Rows
                nodeExists = False
                For Each node As XmlElement In catNodes
                    ' Matches by exact name text. No loop exits early, so every element with that
                    ' name gets the row's color, duplicates included.
                    If node.Attributes(ResourceStrings.dug).Value = row.Cells(1).Value Then

                        If node.Attributes(ResourceStrings.fni).Value <> row.Tag Then
                            node.Attributes(ResourceStrings.fni).Value = row.Tag
                        End If
                        nodeExists = True
                    End If
                Next
                ' Because catNodes is live, the appended element is also visited by the delete
                ' pass, where it finds its row and is kept.
                If Not nodeExists Then
                    Dim newCategory As XmlElement = doc.CreateElement(ResourceStrings.ela)
                    newCategory.SetAttribute(ResourceStrings.dug, row.Cells(1).Value)
                    newCategory.SetAttribute(ResourceStrings.fni, row.Tag)
                    doc.DocumentElement.AppendChild(newCategory)
                End If
            Next
            'Remove the categories that has to be deleted
            Dim cateogoryToDelete As New List(Of XmlElement)
            ' Example: the file holds A, B and C, and C's color could not be read at load, so
            ' skippedNames is [C]. If the user deletes B, this pass removes B and keeps C.
            For Each node As XmlElement In catNodes
                Dim categoryExists As Boolean = False
                For Each categoryRow As DataGridViewRow In CategoriesGrid.Rows
                    If node.Attributes(ResourceStrings.dug).Value = categoryRow.Cells(1).Value Then
                        categoryExists = True
                        Exit For
                    End If
                Next
                If Not categoryExists AndAlso Not skippedNames.Contains(node.GetAttribute(ResourceStrings.dug)) Then
                    cateogoryToDelete.Add(node)
                End If
            Next
            ' Removal waits until the scan is done, because removing nodes while walking the live
            ' list would shift it and skip elements.
            For Each node As XmlElement In cateogoryToDelete
                doc.DocumentElement.RemoveChild(node)
            Next
            'Save the doc
            doc.Save(catFile)
        Catch ex As Exception
            ' Save is the last step, so an error anywhere earlier leaves the file as it was, apart
            ' from a newly created empty one.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fne, ResourceStrings.fnj, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes an XML declaration and one empty root element. A Nothing encoding makes XmlTextWriter
    ''' write UTF-8, and Close also closes the FileStream.
    ''' </summary>
    Private Sub CreateDefaultCategoriesFile(ByVal path As String)
        Dim fs As FileStream = File.Create(path)
        Dim tw As XmlTextWriter = New XmlTextWriter(fs, Nothing)
        tw.WriteStartDocument()
        tw.WriteStartElement(ResourceStrings.fnh)
        tw.WriteEndElement()
        tw.WriteEndDocument()
        tw.Flush()
        tw.Close()
    End Sub

    ''' <summary>
    ''' The combo ends up with 16 fixed colors, then any row colors not among them, and finally the
    ''' no-color entry.
    ''' </summary>
    Private Sub LoadColorComboBox()

        cbColor.Items.Clear()
        preDefinedColors.Clear()

        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Black, ResourceStrings.eoa))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Blue, ResourceStrings.eob))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Lime, ResourceStrings.eoc))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Cyan, ResourceStrings.eod))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Red, ResourceStrings.eoe))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Fuchsia, ResourceStrings.eof))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Yellow, ResourceStrings.eog))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.White, ResourceStrings.dpt))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Navy, ResourceStrings.eoh))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Teal, ResourceStrings.eoi))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Green, ResourceStrings.eoj))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Maroon, ResourceStrings.eok))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Purple, ResourceStrings.eol))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Olive, ResourceStrings.eom))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Gray, ResourceStrings.eon))
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Drawing.Color.Orange, ResourceStrings.eoo))

        ' These names must match the entry names above one for one, or the same color could be
        ' added twice.
        preDefinedColors.Add(ResourceStrings.eoa)
        preDefinedColors.Add(ResourceStrings.eob)
        preDefinedColors.Add(ResourceStrings.eoc)
        preDefinedColors.Add(ResourceStrings.eod)
        preDefinedColors.Add(ResourceStrings.eoe)
        preDefinedColors.Add(ResourceStrings.eof)
        preDefinedColors.Add(ResourceStrings.eog)
        preDefinedColors.Add(ResourceStrings.dpt)
        preDefinedColors.Add(ResourceStrings.eoh)
        preDefinedColors.Add(ResourceStrings.eoi)
        preDefinedColors.Add(ResourceStrings.eoj)
        preDefinedColors.Add(ResourceStrings.eok)
        preDefinedColors.Add(ResourceStrings.eol)
        preDefinedColors.Add(ResourceStrings.eom)
        preDefinedColors.Add(ResourceStrings.eon)
        preDefinedColors.Add(ResourceStrings.eoo)

        ' Every row that reached the grid had a tag that ColorConverter already parsed during
        ' loading, so this conversion uses known-good text.
        For Each row As DataGridViewRow In CategoriesGrid.Rows
            If Not preDefinedColors.Contains(CType(row.Tag, String)) Then
                cbColor.Items.Add(New RibbonLibrary.ColorInfo(CType(New ColorConverter().ConvertFromString(CType(row.Tag, String)), Color), CType(row.Tag, String)))
                preDefinedColors.Add(CType(row.Tag, String))
            End If
        Next

        ' This entry has no color and always stays last. Other code removes it, adds a color and
        ' re-adds it, and DrawItem gives it no swatch.
        cbColor.Items.Add(New RibbonLibrary.ColorInfo(Nothing, ResourceStrings.enp))
        ' Shows the first row's color. With no rows, index 0, the black entry, is selected.
        If CategoriesGrid.Rows.Count > 0 Then
            For Each item In cbColor.Items
                Dim itemInfo As RibbonLibrary.ColorInfo = item
                If itemInfo.Name = CategoriesGrid.Rows(0).Tag Then
                    cbColor.SelectedItem = item
                    Exit For
                End If
            Next
        Else
            cbColor.SelectedIndex = 0
        End If
    End Sub

    Private Sub cbColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbColor.DrawItem
        Try

            ' A negative index carries no item, so nothing is drawn.
            If e.Index >= 0 Then
                Dim itemInfo As RibbonLibrary.ColorInfo = CType(cbColor.Items(e.Index), RibbonLibrary.ColorInfo)

                'Draw Background
                e.DrawBackground()

                ' For an item 16 pixels high, the marker is 15 by 11 pixels at 2 pixels in from
                ' the item's top-left corner.
                Dim colorMarkerRect As New Rectangle()
                colorMarkerRect.X = e.Bounds.X + 2
                colorMarkerRect.Y = e.Bounds.Y + 2
                colorMarkerRect.Width = 15
                colorMarkerRect.Height = e.Bounds.Height - 5
                If itemInfo.Name <> ResourceStrings.enp Then
                    Using swatch As New SolidBrush(itemInfo.Color)
                        e.Graphics.FillRectangle(swatch, colorMarkerRect)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.WindowText, colorMarkerRect)
                End If
                ' The text starts at Bounds.X + 19, which is the marker's left edge plus its width
                ' plus a 2-pixel gap. It is centered vertically: with a 16-pixel item and a
                ' 13-pixel font, it sits 1.5 pixels down.
                Dim textBrush As Brush = SystemBrushes.WindowText

                'Draw the color name
                e.Graphics.DrawString(itemInfo.Name, Me.Font, textBrush, colorMarkerRect.X + colorMarkerRect.Width + 2, e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2)

                ' A focus rectangle is drawn unless the state says to skip it.
                If (e.State And DrawItemState.NoFocusRect) = 0 Then
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fne, ResourceStrings.fng, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Either opens the color dialog for the last entry or recolors the selected row. Selecting an
    ''' item from code re-raises this event, so both branches reach each other.
    ''' </summary>
    Private Sub cbColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbColor.SelectedIndexChanged
        Try
            If cbColor.SelectedItem IsNot Nothing Then
                Dim selectedColorInfo As RibbonLibrary.ColorInfo = CType(cbColor.SelectedItem, RibbonLibrary.ColorInfo)
                If selectedColorInfo.Name = ResourceStrings.enp Then
                    'Show Color Dialog, Add it to the option
                    Using colordlg As ColorDialog = New ColorDialog()
                    If colordlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim colorName As String = String.Empty
                        ' Named colors keep their name. Other colors get a prefix before the hex
                        ' ARGB text that Color.Name returns, and the result becomes the row tag
                        ' that ColorConverter parses later.
                        If colordlg.Color.IsNamedColor Then
                            colorName = colordlg.Color.Name
                        Else
                            colorName = ResourceStrings.enq + colordlg.Color.Name
                        End If
                        ' A color already listed is simply selected. A new one is inserted just
                        ' before the last entry.
                        If Not (preDefinedColors.Contains(colorName)) Then
                            cbColor.Items.RemoveAt(cbColor.Items.Count - 1)
                            cbColor.Items.Add(New RibbonLibrary.ColorInfo(colordlg.Color, colorName))
                            cbColor.Items.Add(New RibbonLibrary.ColorInfo(Nothing, ResourceStrings.enp))
                            preDefinedColors.Add(colorName)
                            ' Count - 2 is the color just added, since the special entry is last
                            ' again. Selecting it re-raises this event, and that nested call
                            ' recolors the selected row.
                            cbColor.SelectedIndex = cbColor.Items.Count - 2
                        Else
                            For Each item In cbColor.Items
                                Dim itemInfo As RibbonLibrary.ColorInfo = item
                                If itemInfo.Name = colorName Then
                                    cbColor.SelectedItem = item
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' When the dialog is cancelled, the selected row's own color is selected
                        ' again, so the row keeps its color. Without a selected row, item 0 is
                        ' selected.
                        If CategoriesGrid.SelectedRows.Count > 0 Then
                            For Each item In cbColor.Items
                                Dim itemInfo As RibbonLibrary.ColorInfo = item
                                If itemInfo.Name = CategoriesGrid.SelectedRows(0).Tag Then
                                    cbColor.SelectedItem = item
                                    Exit For
                                End If
                            Next
                        Else
                            cbColor.SelectedIndex = 0
                        End If
                    End If
                    End Using
                Else
                    If CategoriesGrid.SelectedRows.Count > 0 Then
                        ' When the row already has this color, nothing is rebuilt. This makes it
                        ' harmless when SelectionChanged or the cancelled dialog reselects a row's
                        ' own color.
                        If CategoriesGrid.SelectedRows(0).Tag <> selectedColorInfo.Name Then
                            'Change colors of the selected row
                            Dim changedColor As Color = selectedColorInfo.Color
                            Dim categoryName As String = CategoriesGrid.SelectedRows(0).Cells(1).Value
                            Dim selectedRowIndex As Integer = CategoriesGrid.SelectedRows(0).Index
                            ' The row is replaced rather than edited, so the new swatch and tag go
                            ' in together at the same index. This keeps the grid order, which is
                            ' also the order new elements are appended on save.
                            CategoriesGrid.Rows.RemoveAt(selectedRowIndex)

                            Dim dgvrow As New DataGridViewRow
                            Dim DoucmentImage As Bitmap = New Bitmap(20, 15)
                            Using GraphicsImag As Graphics = Graphics.FromImage(DoucmentImage)

                                Dim sb As SolidBrush = New SolidBrush(changedColor)
                                GraphicsImag.FillRectangle(sb, 3, 3, 20, 15)
                                GraphicsImag.DrawRectangle(System.Drawing.SystemPens.WindowText, 3, 3, 16, 11)
                                dgvrow.CreateCells(CategoriesGrid, New Object() {DoucmentImage, categoryName})
                                dgvrow.Tag = selectedColorInfo.Name
                                CategoriesGrid.Rows.Insert(selectedRowIndex, dgvrow)
                                ' Keeps the recolored row selected, so further combo changes and
                                ' OK apply to it.
                                dgvrow.Selected = True
                                sb.Dispose()
                            End Using

                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fne, ResourceStrings.fnf, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Moving the combo re-raises its SelectedIndexChanged. The row's tag equals the entry name, so
    ''' the row is not rebuilt.
    ''' </summary>
    Private Sub CategoriesGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CategoriesGrid.SelectionChanged
        If CategoriesGrid.SelectedRows.Count > 0 Then
            'Change Color Combo box value
            For Each item In cbColor.Items
                Dim itemInfo As RibbonLibrary.ColorInfo = item
                If itemInfo.Name = CategoriesGrid.SelectedRows(0).Tag Then
                    cbColor.SelectedItem = item
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim catnames = New List(Of String)()
        For Each row As DataGridViewRow In CategoriesGrid.Rows
            ' The lowercased names of the existing rows are handed to NewColorDialog.
            catnames.Add(row.Cells(1).Value.ToString().ToLower())
        Next
        Dim addCat As NewColorDialog = New NewColorDialog(catnames)
        If addCat.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim newColor As String = addCat.NewColor.Name
            ' Uses the same insert-before-last pattern as the custom color path, but leaves the
            ' combo selection alone.
            If Not (preDefinedColors.Contains(newColor)) Then
                cbColor.Items.RemoveAt(cbColor.Items.Count - 1)
                cbColor.Items.Add(New RibbonLibrary.ColorInfo(addCat.NewColor.Color, newColor))
                cbColor.Items.Add(New RibbonLibrary.ColorInfo(Nothing, ResourceStrings.enp))
                preDefinedColors.Add(newColor)

            End If

            Dim dgvrow As New DataGridViewRow
            Dim DoucmentImage As Bitmap = New Bitmap(20, 15)
            Using GraphicsImag As Graphics = Graphics.FromImage(DoucmentImage)

                Dim sb As SolidBrush = New SolidBrush(addCat.NewColor.Color)
                GraphicsImag.FillRectangle(sb, 3, 3, 20, 15)
                GraphicsImag.DrawRectangle(System.Drawing.SystemPens.WindowText, 3, 3, 16, 11)
                dgvrow.CreateCells(CategoriesGrid, New Object() {DoucmentImage, addCat.CategoryName})
                ' The tag is the color's name as NewColorDialog reports it. No element has this
                ' category name yet, so saving appends one.
                dgvrow.Tag = addCat.NewColor.Name
                CategoriesGrid.Rows.Add(dgvrow)
                dgvrow.Selected = True

                sb.Dispose()
            End Using

            ' Delete depends on PreSelected, not on the row count.
            btnDelete.Enabled = PreSelected

        End If
    End Sub
    ''' <summary>
    ''' Only the grid changes here. The file is updated when cmdOK_Click calls
    ''' SaveDefaultCategories.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If CategoriesGrid.SelectedRows.Count > 0 Then
            Dim rowToDelete As DataGridViewRow = CategoriesGrid.SelectedRows(0)
            CategoriesGrid.Rows.Remove(rowToDelete)
            If CategoriesGrid.Rows.Count > 0 Then
                btnDelete.Enabled = PreSelected
            Else
                btnDelete.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves first, then builds SelectedCategory. The dialog result is OK even if building it
    ''' fails.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'Save the categories to the categories file
        SaveDefaultCategories()
        Try
            ' With no selected row, this indexer throws. The catch logs it, and SelectedCategory
            ' keeps its previous value.
            Dim selectedRow As DataGridViewRow = CategoriesGrid.SelectedRows(0)
            If selectedRow IsNot Nothing Then
                Dim crColor As New Color

                Dim CC As ColorConverter = New ColorConverter()
                ' The color comes from the row tag and the name from cell 1, the same text that
                ' was just saved.
                crColor = CType(CC.ConvertFromString(selectedRow.Tag), System.Drawing.Color)
                SelectdCategory = New RibbonLibrary.ColorInfo(crColor, selectedRow.Cells(1).Value)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.fne, ResourceStrings.edh, ex.Message)
        End Try
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Runs after the constructor has loaded the grid, so it replaces the row-count-based state
    ''' with PreSelected.
    ''' </summary>
    Private Sub CategoryPickWindow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnDelete.Enabled = PreSelected
    End Sub
#End Region

End Class
End Namespace
