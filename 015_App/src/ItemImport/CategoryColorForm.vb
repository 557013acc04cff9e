' Lets the user give each category a color. It loads the pairs from an XML file in the app data
' folder into a grid and writes the grid back when OK is pressed. Each grid row holds a swatch
' bitmap in cell 0, the category name in cell 1 and the color name string in its Tag, and that Tag
' is the key the combo box, the selection handler and the save all match on. The constructor fills
' the grid before building the color combo, because the combo adds any color found in row Tags and
' preselects the first row's color. Two handlers keep combo and grid in step: selecting a row
' moves the combo to that row's color, and choosing a combo color rebuilds the selected row with
' it.
Imports System.IO
Imports System.Xml
Imports App.Strings

Namespace ItemImport
Public Class CategoryColorForm
    ''' <summary>
    ''' Names of the color entries in cbColor, except the entry named by
    ''' StringTable.DecodeAt96792Len28(), which opens a ColorDialog. It is checked before an entry
    ''' is added so the same name is not listed twice. It is rebuilt in CategoriesGridSetBackcolor
    ''' and grows as colors are picked or come back from NewCategoryForm.
    ''' </summary>
    Private colorNames As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Names of category elements whose color could not be read. They are not shown in the grid
    ''' and are kept in the file when the grid is saved.
    ''' </summary>
    Private skippedNames As List(Of String) = New List(Of String)

#Region " Constructor "

    Public Sub New()
        InitializeComponent()
        RetrieveCategoryPrp()
        ConfigHelpers.GridHelpers.FormatGrid(CategoriesGrid)
        ' Must run after RetrieveCategoryPrp, since it reads every row's Tag and selects row 0's
        ' color in the combo.
        CategoriesGridSetBackcolor()
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Clears the grid and refills it with one row for each category element in the file whose
    ''' color can be read. When the file does not exist, the grid stays empty. Any error outside the
    ''' per-element handler, such as malformed XML, is logged, and the grid keeps the rows added up
    ''' to that point. At the end, btnDelete is enabled only when at least one row exists.
    ''' </summary>
    Private Sub RetrieveCategoryPrp()
        Try
            Dim filepath As String = ConfigHelpers.AppDataPaths.GetDataFolder() & StringTable.CategoriesFileName()
            ConfigHelpers.GridHelpers.PrepareGrid(CategoriesGrid)
            If CategoriesGrid.InvokeRequired Then
                ConfigHelpers.GridHelpers.ClearGridRows(CategoriesGrid)
            Else
                CategoriesGrid.Rows.Clear()
            End If
            If File.Exists(filepath) Then
                Using reader As XmlTextReader = New XmlTextReader(filepath)
                    Dim catego_tree As New XmlDocument()
                    catego_tree.Load(reader)
                    Dim nodes As XmlNodeList = catego_tree.GetElementsByTagName(StringTable.CategoryElementName())
                    If Not nodes Is Nothing Then
                        For Each node As Xml.XmlElement In nodes
                            Dim ObjRow As DataGridViewRow = New DataGridViewRow
                            ' Each swatch is a 20x15 bitmap. FillRectangle at (3,3) is clipped to
                            ' the bitmap, so it paints x 3 to 19 and y 3 to 14. DrawRectangle with
                            ' width 16 and height 11 and a 1-pixel pen outlines exactly that area.
                            ' btnNew_Click and cbColor_SelectedIndexChanged draw the same swatch,
                            ' so a change here belongs in all three.
                            Dim icon As New Bitmap(20, 15)
                            Dim gphgs As Graphics = Graphics.FromImage(icon)
                            Dim backbrush As SolidBrush
                            Try
                                Dim clr As System.Drawing.Color = New System.Drawing.Color()
                                Dim clrConvt As ColorConverter = New ColorConverter
                                ' A row is added only after its color string converts, so every
                                ' Tag in the grid can be passed to ConvertFromString again. A
                                ' missing attribute or an unparsable value is logged, that element
                                ' is skipped and its name kept in skippedNames, and loading goes on.
                                clr = CType(clrConvt.ConvertFromString(node.Attributes(StringTable.ColorAttributeName()).Value), Color)
                                backbrush = New SolidBrush(clr)
                                gphgs.FillRectangle(backbrush, 3, 3, 20, 15)
                                gphgs.DrawRectangle(SystemPens.WindowText, 3, 3, 16, 11)
                                ' Cell 1 gets the value of the attribute named by
                                ' StringTable.GetTableText179(). SaveCategoryPrp matches file
                                ' elements to rows by comparing that attribute with cell 1.
                                ObjRow.CreateCells(Me.CategoriesGrid, icon, node.Attributes(StringTable.GetTableText179()).Value)
                                ObjRow.Tag = node.Attributes(StringTable.ColorAttributeName()).Value
                                Me.CategoriesGrid.Rows.Add(ObjRow)
                                backbrush.Dispose()
                            Catch loadEx As Exception
                                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.CategoryFormName(), StringTable.RetrieveCategoriesLogText(), loadEx.Message)
                                ' GetAttribute is used here rather than Attributes(...).Value, so
                                ' a missing name attribute does not throw again inside the Catch.
                                ' SaveCategoryPrp checks this list before pruning the file.
                                skippedNames.Add(node.GetAttribute(StringTable.GetTableText179()))
                            Finally
                                ' The Graphics is disposed for each element, whether its row was
                                ' added or skipped.
                                If Not (gphgs Is Nothing) Then
                                    DirectCast(gphgs, IDisposable).Dispose()
                                End If
                            End Try

                        Next
                    End If
                End Using
            End If
            If CategoriesGrid.Rows.Count > 0 Then
                btnDelete.Enabled = True
            Else
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.CategoryFormName(), StringTable.RetrieveCategoriesLogText(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Merges the grid into the existing file rather than rewriting it. Matching elements are
    ''' updated, new rows are appended, and elements with no matching row are removed unless their
    ''' name is in skippedNames. Errors are logged and rethrown so cmdOK_Click can report them.
    ''' </summary>
    Private Sub SaveCategoryPrp()
        Try
            Dim filepath As String = ConfigHelpers.AppDataPaths.GetDataFolder() & StringTable.CategoriesFileName()

            ' A missing file is first created holding only an empty root element, because new
            ' category elements are appended to DocumentElement below.
            If Not File.Exists(filepath) Then
                CreateNewFile(filepath)
            End If
            Dim Category_tree As New XmlDocument()
            Category_tree.Load(filepath)
            Dim node_list As XmlNodeList = Category_tree.GetElementsByTagName(StringTable.CategoryElementName())

            ' First pass, grid to file. When a row's cell 1 equals an element's name attribute,
            ' the element's color becomes the row's Tag, so a row tagged Red and an element
            ' holding Blue ends with Red in the file. The inner loop does not stop at the first
            ' match, so every element with that name is updated. A row with no match becomes a new
            ' element holding both attributes.
            For Each RowGrid As DataGridViewRow In CategoriesGrid.Rows
                Dim IsExist As Boolean = False
                For Each RowXml As XmlElement In node_list
                    If RowXml.Attributes(StringTable.GetTableText179()).Value = RowGrid.Cells(1).Value Then
                        If RowXml.Attributes(StringTable.ColorAttributeName()).Value <> RowGrid.Tag Then
                            RowXml.Attributes(StringTable.ColorAttributeName()).Value = CType(RowGrid.Tag, String)
                        End If
                        IsExist = True
                    End If
                Next
                If IsExist = False Then
                    Dim CategoryNode As XmlElement = Category_tree.CreateElement(StringTable.CategoryElementName())
                    CategoryNode.SetAttribute(StringTable.GetTableText179(), CType(RowGrid.Cells(1).Value, String))
                    CategoryNode.SetAttribute(StringTable.ColorAttributeName(), CType(RowGrid.Tag, String))
                    Category_tree.DocumentElement.AppendChild(CategoryNode)
                End If
            Next
            ' Second pass, file to grid. An element is marked for removal when no row has its name
            ' and it was not skipped at load. Removal waits until the scan ends, so the node list
            ' being walked is not changed inside the loop.
            Dim deleted_List As New List(Of XmlElement)
            For Each RowXml As XmlElement In node_list
                Dim IsExist As Boolean = False
                For Each RowGrid As DataGridViewRow In CategoriesGrid.Rows
                    If RowXml.Attributes(StringTable.GetTableText179()).Value = RowGrid.Cells(1).Value Then
                        IsExist = True
                        Exit For
                    End If
                Next
                If IsExist = False AndAlso Not skippedNames.Contains(RowXml.GetAttribute(StringTable.GetTableText179())) Then
                    deleted_List.Add(RowXml)
                End If
            Next
            For Each deleted As XmlElement In deleted_List
                Category_tree.DocumentElement.RemoveChild(deleted)
            Next
            Category_tree.Save(filepath)
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.CategoryFormName(), StringTable.SaveCategoriesLogText(), ex.Message)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Writes an XML declaration and one empty root element named by
    ''' StringTable.DecodeAt29314Len20(). Passing Nothing as the encoding leaves it to
    ''' XmlTextWriter's default. Close also closes the FileStream, so SaveCategoryPrp can load the
    ''' file right after.
    ''' </summary>
    Private Sub CreateNewFile(ByVal filepath As String)
        Dim stream As FileStream = File.Create(filepath)
        Dim writer As XmlTextWriter = New XmlTextWriter(stream, Nothing)
        writer.WriteStartDocument()
        writer.WriteStartElement(StringTable.DecodeAt29314Len20())
        writer.WriteEndElement()
        writer.WriteEndDocument()
        writer.Flush()
        writer.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds cbColor in three steps. It adds a fixed list of sixteen colors, then adds each
    ''' color used by a grid row that is not yet listed, and ends with the entry named by
    ''' StringTable.DecodeAt96792Len28(). Row colors are added under their Tag string so later
    ''' matches by name find them. Finally it selects the first row's color, or index 0 when the
    ''' grid is empty.
    ''' </summary>
    Private Sub CategoriesGridSetBackcolor()
        cbColor.Items.Clear()
        Me.colorNames.Clear()
        cbColor.Items.Add(New NamedColor(Color.Black, StringTable.DecodeAt45180Len10()))
        cbColor.Items.Add(New NamedColor(Color.Blue, StringTable.DecodeAt45688Len8()))
        cbColor.Items.Add(New NamedColor(Color.Lime, StringTable.DecodeAt20076Len8()))
        cbColor.Items.Add(New NamedColor(Color.Cyan, StringTable.DecodeAt99854Len8()))
        cbColor.Items.Add(New NamedColor(Color.Red, StringTable.DecodeAt46554Len6()))
        cbColor.Items.Add(New NamedColor(Color.Fuchsia, StringTable.DecodeAt99742Len14()))
        cbColor.Items.Add(New NamedColor(Color.Yellow, StringTable.DecodeAt99474Len12()))
        cbColor.Items.Add(New NamedColor(Color.White, StringTable.DecodeAt99386Len10()))
        cbColor.Items.Add(New NamedColor(Color.Navy, StringTable.DecodeAt99362Len8()))
        cbColor.Items.Add(New NamedColor(Color.Teal, StringTable.DecodeAt18848Len8()))
        cbColor.Items.Add(New NamedColor(Color.Green, StringTable.DecodeAt98418Len10()))
        cbColor.Items.Add(New NamedColor(Color.Maroon, StringTable.DecodeAt98354Len12()))
        cbColor.Items.Add(New NamedColor(Color.Purple, StringTable.DecodeAt98082Len12()))
        cbColor.Items.Add(New NamedColor(Color.Olive, StringTable.DecodeAt18176Len10()))
        cbColor.Items.Add(New NamedColor(Color.Gray, StringTable.DecodeAt97082Len8()))
        cbColor.Items.Add(New NamedColor(Color.Orange, StringTable.DecodeAt97070Len12()))

        ' These names must match the display names passed above, because colorNames.Contains
        ' decides whether a color is already in the combo. A name missing here would be added a
        ' second time.
        Me.colorNames.Add(StringTable.DecodeAt45180Len10())
        Me.colorNames.Add(StringTable.DecodeAt45688Len8())
        Me.colorNames.Add(StringTable.DecodeAt20076Len8())
        Me.colorNames.Add(StringTable.DecodeAt99854Len8())
        Me.colorNames.Add(StringTable.DecodeAt46554Len6())
        Me.colorNames.Add(StringTable.DecodeAt99742Len14())
        Me.colorNames.Add(StringTable.DecodeAt99474Len12())
        Me.colorNames.Add(StringTable.DecodeAt99386Len10())
        Me.colorNames.Add(StringTable.DecodeAt99362Len8())
        Me.colorNames.Add(StringTable.DecodeAt18848Len8())
        Me.colorNames.Add(StringTable.DecodeAt98418Len10())
        Me.colorNames.Add(StringTable.DecodeAt98354Len12())
        Me.colorNames.Add(StringTable.DecodeAt98082Len12())
        Me.colorNames.Add(StringTable.DecodeAt18176Len10())
        Me.colorNames.Add(StringTable.DecodeAt97082Len8())
        Me.colorNames.Add(StringTable.DecodeAt97070Len12())

        ' A row whose Tag is not in the list gets its own entry, converted back to a Color from
        ' that same string. A second row with the same Tag adds nothing, because the name is then
        ' in colorNames.
        For Each row As DataGridViewRow In CategoriesGrid.Rows
            If Not colorNames.Contains(CType(row.Tag, String)) Then
                Dim clrConvt As ColorConverter = New ColorConverter
                Dim clr As System.Drawing.Color = CType(clrConvt.ConvertFromString(CType(row.Tag, String)), Color)
                cbColor.Items.Add(New NamedColor(clr, CType(row.Tag, String)))
                colorNames.Add(CType(row.Tag, String))
            End If
        Next
        ' Every path that adds a color removes this entry, adds the color and adds this entry
        ' back, so it stays last.
        cbColor.Items.Add(New NamedColor(Color.Empty, StringTable.DecodeAt96792Len28()))
        If Me.CategoriesGrid.Rows.Count > 0 Then
            For Each colorin As Object In cbColor.Items
                Dim cAn As NamedColor = CType(colorin, NamedColor)
                If cAn.Name = Me.CategoriesGrid.Rows.Item(0).Tag Then
                    cbColor.SelectedItem = colorin
                    Exit For
                End If
            Next
        Else
            cbColor.SelectedIndex = 0
        End If
    End Sub
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Moves the combo to the item whose name equals the first selected row's Tag; if no item
    ''' matches, the combo is left unchanged. Setting SelectedItem raises
    ''' cbColor_SelectedIndexChanged. That handler then finds the Tag already equal to the item's
    ''' name and leaves the row alone, so the two handlers do not loop.
    ''' </summary>
    Private Sub CategoriesGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CategoriesGrid.SelectionChanged
        If CategoriesGrid.SelectedRows.Count > 0 Then
            For Each obj As Object In cbColor.Items
                Dim itm As NamedColor = CType(obj, NamedColor)
                If itm.Name = CategoriesGrid.SelectedRows(0).Tag Then
                    cbColor.SelectedItem = obj
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Owner-draws each item as a colored box followed by its name; the picker entry gets only its
    ''' name. The box starts 2 pixels in from the item's corner, is 15 wide and is 5 shorter than
    ''' the item. With an item 16 high, the box is 15x11 and the text starts 19 pixels from the
    ''' left, offset down by half of (item height minus font height). Drawing errors are logged.
    ''' </summary>
    Private Sub cbColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbColor.DrawItem
        Try
            If e.Index >= 0 Then
                Dim col_item As NamedColor = CType(Me.cbColor.Items(e.Index), NamedColor)
                e.DrawBackground()
                Dim View As New Rectangle()
                View.X = e.Bounds.X + 2
                View.Y = e.Bounds.Y + 2
                View.Width = 15
                View.Height = e.Bounds.Height - 5
                If Not (col_item.Name = StringTable.DecodeAt96792Len28()) Then
                    Using swatch As New SolidBrush(col_item.Color)
                        e.Graphics.FillRectangle(swatch, View)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.WindowText, View)
                End If
                Dim text As Brush = SystemBrushes.WindowText

                e.Graphics.DrawString(col_item.Name, Me.Font, text, View.X + View.Width + 2, e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2)
                If (e.State And DrawItemState.NoFocusRect) = DrawItemState.None Then
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.CategoryFormName(), StringTable.ColorDrawItemLogText(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Choosing the picker entry opens a ColorDialog to add or find a color. Choosing any other
    ''' entry recolors the selected grid row. Errors are logged, not shown.
    ''' </summary>
    Private Sub cbColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbColor.SelectedIndexChanged
        Try
            If Not cbColor.SelectedItem Is Nothing Then
                Dim selCD As NamedColor = CType(cbColor.SelectedItem, NamedColor)
                If selCD.Name = StringTable.DecodeAt96792Len28() Then
                    Using diag As ColorDialog = New ColorDialog()
                    If diag.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim col As String = String.Empty
                        ' A named color keeps its name. An unnamed one uses Color.Name, which for
                        ' such colors is the ARGB value in hex, prefixed with
                        ' StringTable.DecodeAt886Len2(). The resulting string becomes a row's Tag,
                        ' and at the next load it must convert with ColorConverter or that row is
                        ' skipped.
                        If diag.Color.IsNamedColor = True Then
                            col = diag.Color.Name
                        Else
                            col = StringTable.DecodeAt886Len2() & diag.Color.Name
                        End If
                        ' A new color goes just before the picker entry and is selected at Count -
                        ' 2, which raises this handler again. That second call takes the outer
                        ' Else branch and applies the color to the selected row. A color already
                        ' listed is selected by name, with the same effect.
                        If Not colorNames.Contains(col) Then
                            cbColor.Items.RemoveAt(cbColor.Items.Count - 1)
                            cbColor.Items.Add(New NamedColor(diag.Color, col))
                            cbColor.Items.Add(New NamedColor(Color.Empty, StringTable.DecodeAt96792Len28()))
                            colorNames.Add(col)
                            cbColor.SelectedIndex = cbColor.Items.Count - 2
                        Else
                            For Each coldia As Object In cbColor.Items
                                Dim selTd As NamedColor = CType(coldia, NamedColor)
                                If selTd.Name = col Then
                                    cbColor.SelectedItem = coldia
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' When the dialog is cancelled, the selected row's own color is selected
                        ' again, so the row keeps its color. Without a selected row, item 0 is
                        ' selected.
                        If CategoriesGrid.SelectedRows.Count > 0 Then
                            For Each coldia As Object In cbColor.Items
                                Dim selTd As NamedColor = CType(coldia, NamedColor)
                                If selTd.Name = CategoriesGrid.SelectedRows(0).Tag Then
                                    cbColor.SelectedItem = coldia
                                    Exit For
                                End If
                            Next
                        Else
                            cbColor.SelectedIndex = 0
                        End If
                    End If
                    End Using
                Else
                    ' The row is rebuilt only when its Tag differs from the chosen name, which
                    ' breaks the cycle with CategoriesGrid_SelectionChanged. Name, color and index
                    ' are read before RemoveAt, because removing the selected row changes the
                    ' selection. The row is inserted back at the same index with a new swatch and
                    ' selected again, so its place in the grid is kept.
                    If CategoriesGrid.SelectedRows.Count > 0 AndAlso CategoriesGrid.SelectedRows(0).Tag <> selCD.Name Then
                        Dim SelColor As Color = selCD.Color
                        Dim cat As String = CType(CategoriesGrid.SelectedRows(0).Cells(1).Value, String)
                        Dim index As Integer = CategoriesGrid.SelectedRows(0).Index
                        Me.CategoriesGrid.Rows.RemoveAt(index)
                        Dim ObjRow As DataGridViewRow = New DataGridViewRow
                        Dim icon As New Bitmap(20, 15)
                        Dim gphgs As Graphics = Graphics.FromImage(icon)
                        Try
                            Dim backbrush As New SolidBrush(SelColor)
                            gphgs.FillRectangle(backbrush, 3, 3, 20, 15)
                            gphgs.DrawRectangle(SystemPens.WindowText, 3, 3, 16, 11)
                            ObjRow.CreateCells(Me.CategoriesGrid, icon, cat)
                            ObjRow.Tag = selCD.Name
                            Me.CategoriesGrid.Rows.Insert(index, ObjRow)
                            ObjRow.Selected = True
                            backbrush.Dispose()

                        Finally
                            If Not (gphgs Is Nothing) Then
                                CType(gphgs, IDisposable).Dispose()
                            End If
                        End Try
                    End If
                End If
            End If


        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.CategoryFormName(), StringTable.ColorChangedLogText(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens NewCategoryForm with the names already in the grid; any result other than OK changes
    ''' nothing. On OK, the returned color is added to the combo if its name is new, keeping the
    ''' picker entry last. A row is then appended with the returned category name, with that color
    ''' name as its Tag.
    ''' </summary>
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim categoryNames As List(Of String) = New List(Of String)

        For Each row As DataGridViewRow In CategoriesGrid.Rows
            categoryNames.Add(CType(row.Cells(1).Value, String))
        Next

        Dim cat_dlg As New NewCategoryForm(categoryNames)
        Dim dlgBtn As DialogResult = cat_dlg.ShowDialog(Me)

        If dlgBtn = Windows.Forms.DialogResult.OK Then
            Dim col As String = cat_dlg.NewColor.Name

            If Not colorNames.Contains(col) Then
                cbColor.Items.RemoveAt(cbColor.Items.Count - 1)
                cbColor.Items.Add(New NamedColor(cat_dlg.NewColor.Color, col))
                cbColor.Items.Add(New NamedColor(Color.Empty, StringTable.DecodeAt96792Len28()))
                colorNames.Add(col)
            End If

            Dim ObjRow As DataGridViewRow = New DataGridViewRow
            Dim icon As New Bitmap(20, 15)
            Dim gphgs As Graphics = Graphics.FromImage(icon)
            Try
                Dim backbrush As New SolidBrush(cat_dlg.NewColor.Color)
                gphgs.FillRectangle(backbrush, 3, 3, 20, 15)
                gphgs.DrawRectangle(SystemPens.WindowText, 3, 3, 16, 11)
                ObjRow.CreateCells(Me.CategoriesGrid, icon, cat_dlg.CategoryName)
                ObjRow.Tag = cat_dlg.NewColor.Name
                Me.CategoriesGrid.Rows.Add(ObjRow)
                ObjRow.Selected = True
                backbrush.Dispose()

            Finally
                If Not (gphgs Is Nothing) Then
                    CType(gphgs, IDisposable).Dispose()
                End If
            End Try

            ' At least one row now exists, so deleting is possible again.
            btnDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Removes only the first selected row, and only from the grid. The file changes when
    ''' cmdOK_Click saves, and the save then removes the matching element. btnDelete is disabled
    ''' once the grid is empty.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        If Me.CategoriesGrid.SelectedRows.Count > 0 Then

            Dim SelRow As DataGridViewRow = Me.CategoriesGrid.SelectedRows(0)
            Me.CategoriesGrid.Rows.Remove(SelRow)

            If Me.CategoriesGrid.Rows.Count > 0 Then
                btnDelete.Enabled = True
            Else
                btnDelete.Enabled = False
            End If
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Save errors are logged inside SaveCategoryPrp and shown here, and the dialog then stays
        ' open.
        Try
            SaveCategoryPrp()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
End Namespace
