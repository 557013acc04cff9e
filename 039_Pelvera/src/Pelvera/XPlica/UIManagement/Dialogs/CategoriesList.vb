' Shows a dialog that lists categories, each a name with a colour, and reads and writes them in
' the XML file at DMS.TaskManager.CategoryFilePath. The constructor fills the grid from the file
' before it builds the colour combo box, because the combo also lists each colour already used by
' a row. Every grid row keeps its colour name as a string in Tag, and combo items are ColorInfo
' objects matched to rows by comparing ColorInfo.Name with that Tag. Picking a colour in the combo
' rebuilds the selected row with that colour, and selecting a row selects its colour in the combo.
' OK writes the grid back into the file and exposes the selected row as SelectedCategory.
Imports Pelvera.XPlica.UIManagement
Imports Pelvera.XPlica
Imports System.Xml
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports System.Drawing.Drawing2D
Imports RibbonLibrary
Imports Pelvera.DMS

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class CategoriesList

#Region "Class level variables"
    ''' <summary>
    ''' Set from the constructor argument. It decides the Delete button's state on Load, after a
    ''' category is added and after a delete that leaves rows, so when False the button stays
    ''' disabled in those cases.
    ''' </summary>
    Private IsButtonNeeded As Boolean = True
    ''' <summary>
    ''' Assigned only in cmdOK_Click. It stays Nothing if OK is pressed with no selected row or with
    ''' a colour string that cannot be parsed.
    ''' </summary>
    Private _CategoryInformation As ColorInfo
    ''' <summary>
    ''' Names of the colours already in cbColor, not counting the More Colors entry. It is checked
    ''' before a colour is added so that a colour name appears only once in the combo.
    ''' </summary>
    Private _colorList As New List(Of String)
    ''' <summary>
    ''' Names of category elements whose colour could not be read. They are not shown in the grid
    ''' and are kept in the file when the grid is saved.
    ''' </summary>
    Private _skippedNames As New List(Of String)
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The order matters: AddStandardColors reads the row Tags to add custom colours and to
    ''' preselect row 0's colour, so the grid must be loaded first. IsButtonNeeded is only applied
    ''' to the button later, by the Load handler.
    ''' </summary>
    Public Sub New(ByVal isDeleteRequired As Boolean)
        InitializeComponent()
        DeserializeCategory()
        ' Closes the BeginUpdate that DeserializeCategory opens on the grid.
        GridView.EndUpdate(CategoriesGrid)
        AddStandardColors()
        IsButtonNeeded = isDeleteRequired
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Properties of the category.
    ''' </summary>
    Public ReadOnly Property SelectedCategory As ColorInfo
        Get
            Return _CategoryInformation
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Loads existing categories from XML file.
    ''' </summary>
    Private Sub DeserializeCategory()
        ' On a failure outside the per-element Try, for example malformed XML, the error is logged
        ' and the grid keeps the rows added so far. The Delete button state below is then not
        ' updated.
        Try
            Dim categoryFilePath As String = DMS.TaskManager.CategoryFilePath
            GridView.BeginUpdate(CategoriesGrid)
            ' From another thread the rows are cleared through the GridView helper; on the UI
            ' thread they are cleared directly.
            If CategoriesGrid.InvokeRequired Then
                GridView.ClearRows(CategoriesGrid)
            Else
                CategoriesGrid.Rows.Clear()
            End If
            If File.Exists(categoryFilePath) Then
                Using fileStream As New XmlTextReader(categoryFilePath)
                    ' With no resolver, external resources such as DTDs or entities named in the
                    ' file are not fetched while it is read.
                    fileStream.XmlResolver = Nothing
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.Load(fileStream)
                    ' GetElementsByTagName matches category elements at any depth, not only direct
                    ' children of the root.
                    Dim nodelist As XmlNodeList = xmlDoc.GetElementsByTagName(STR_Category)
                    If Not nodelist Is Nothing Then
                        For Each node As XmlElement In nodelist
                            Dim newRow As New DataGridViewRow()
                            ' The fill starts at (3,3) with size 20x15 and is clipped by the 20x15
                            ' bitmap, so pixels 3..19 across and 3..14 down are coloured. The
                            ' 16x11 rectangle outlines exactly that area.
                            Dim newImage As New System.Drawing.Bitmap(20, 15)
                            Using g As Graphics = Graphics.FromImage(newImage)
                                Try
                                    Dim _color As Color = New Color()
                                    ' A missing attribute or an unparsable colour name throws
                                    ' here. It is logged, that element is skipped and its name
                                    ' kept in _skippedNames, and loading goes on.
                                    _color = DirectCast(New ColorConverter().ConvertFromString(node.Attributes(STR_ColorName).Value), Color)
                                    Dim br As New SolidBrush(_color)
                                    g.FillRectangle(br, 3, 3, 20, 15)
                                    g.DrawRectangle(SystemPens.WindowText, 3, 3, 16, 11)
                                    ' The image goes in cell 0 and the name in cell 1. Every other
                                    ' method reads the category name from Cells(1).
                                    newRow.CreateCells(CategoriesGrid, newImage, node.Attributes(STR_Name).Value)
                                    ' The colour is stored as the original string, not as a Color.
                                    ' It can then be written back unchanged and compared with
                                    ' ColorInfo.Name.
                                    newRow.Tag = node.Attributes(STR_ColorName).Value
                                    CategoriesGrid.Rows.Add(newRow)
                                    br.Dispose()
                                Catch loadEx As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_CategoriesListCaption, STR_DeserialCategoryErr, loadEx.Message)
                                    _skippedNames.Add(node.GetAttribute(STR_Name))
                                End Try
                            End Using
                        Next
                    End If
                End Using
            End If
            ' Load later overwrites this state with IsButtonNeeded.
            If CategoriesGrid.Rows.Count > 0 Then
                btnDelete.Enabled = True
            Else
                btnDelete.Enabled = False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_CategoriesListCaption, STR_DeserialCategoryErr, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Serializes category into XML file.
    ''' </summary>
    Private Sub SerializeCategory()
        ' Merges the grid into the existing file rather than rewriting it. Elements whose names
        ' match rows are updated, rows with no element are appended, and elements with no row are
        ' removed.
        Try
            Dim categoryFilePath As String = DMS.TaskManager.CategoryFilePath
            ' CreateFile writes an empty root element, which AppendChild below needs as
            ' DocumentElement.
            If Not File.Exists(categoryFilePath) Then
                ' Create file with a name at that location
                CreateFile(categoryFilePath)
            End If
            Dim doc As New XmlDocument
            doc.Load(categoryFilePath)
            Dim categoryList As XmlNodeList = doc.GetElementsByTagName(STR_Category)

            For Each row As DataGridViewRow In CategoriesGrid.Rows
                Dim isExist As Boolean = False
                For Each _node As XmlElement In categoryList
                    ' Matching is by name. The loop does not exit on a match, so every element
                    ' with this name takes the row's colour. An element without a name attribute
                    ' makes Attributes.Item return Nothing, which throws here; the outer Catch
                    ' then logs it and the file is not saved.
                    If _node.Attributes.Item(STR_Name).Value = row.Cells(1).Value Then
                        If _node.Attributes.Item(STR_ColorName).Value <> row.Tag Then
                            _node.Attributes.Item(STR_ColorName).Value = CStr(row.Tag)
                        End If
                        isExist = True
                    End If
                Next
                If Not isExist Then
                    Dim element As XmlElement = doc.CreateElement(STR_Category)
                    element.SetAttribute(STR_Name, CStr(row.Cells(1).Value))
                    element.SetAttribute(STR_ColorName, CStr(row.Tag))
                    ' New categories are appended as children of the root element.
                    doc.DocumentElement.AppendChild(element)
                End If
            Next

            ' Elements to remove are gathered first and removed after the scan, so the node list
            ' is not changed while it is being enumerated.
            Dim deleteNodeList As New List(Of XmlElement)()
            For Each element As XmlElement In categoryList
                Dim isNodeExist As Boolean = False
                For Each gridRow As DataGridViewRow In CategoriesGrid.Rows
                    If element.Attributes.Item(STR_Name).Value = gridRow.Cells(1).Value Then
                        isNodeExist = True
                        Exit For
                    End If
                Next
                ' Elements that were skipped on load because their colour could not be read have
                ' no row. They are excluded here, so they stay in the file untouched.
                If Not isNodeExist AndAlso Not _skippedNames.Contains(element.GetAttribute(STR_Name)) Then
                    deleteNodeList.Add(element)
                End If
            Next
            For Each _deleteElement As XmlElement In deleteNodeList
                doc.DocumentElement.RemoveChild(_deleteElement)
            Next
            ' Save is the last step, so an exception anywhere above leaves the file as it was,
            ' apart from a file just made by CreateFile.
            doc.Save(categoryFilePath)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_CategoriesListCaption, STR_SerialCategoryErr, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates XML file in specified path if it does not exist.
    ''' </summary>
    ''' <param name="filePath">XML file path.</param>
    Private Sub CreateFile(ByVal filePath As String)
        ' Produces an XML declaration followed by an empty CategoryList root element.
        Dim textFile As FileStream = File.Create(filePath)
        Dim xmlFile As New XmlTextWriter(textFile, Nothing)
        xmlFile.WriteStartDocument()
        xmlFile.WriteStartElement("CategoryList")
        xmlFile.WriteEndElement()
        xmlFile.WriteEndDocument()

        ' Write the Xml content to the File.
        xmlFile.Flush()
        ' Closing the writer also closes textFile, which releases the file before
        ' SerializeCategory loads it.
        xmlFile.Close()
    End Sub

#Region "Standard Colors"
    ''' <summary>
    ''' Adds standard colors to the combobox and existing colors.
    ''' </summary>
    Private Sub AddStandardColors()
        ' Rebuilds the combo from scratch: fifteen standard colours, then one entry for each
        ' distinct colour used by a row, then the More Colors entry last.
        cbColor.Items.Clear()
        _colorList.Clear()
        'Colors are inserted in the combobox. 
        cbColor.Items.Add(New ColorInfo(Color.Black, STR_Black))
        cbColor.Items.Add(New ColorInfo(Color.Blue, STR_Blue))
        cbColor.Items.Add(New ColorInfo(Color.Cyan, STR_Cyan))
        cbColor.Items.Add(New ColorInfo(Color.Red, STR_Red))
        cbColor.Items.Add(New ColorInfo(Color.Fuchsia, STR_Fuchsia))
        cbColor.Items.Add(New ColorInfo(Color.Yellow, STR_Yellow))
        cbColor.Items.Add(New ColorInfo(Color.White, STR_White))
        cbColor.Items.Add(New ColorInfo(Color.Navy, STR_Navy))
        cbColor.Items.Add(New ColorInfo(Color.Teal, STR_Teal))
        cbColor.Items.Add(New ColorInfo(Color.Green, STR_Green))
        cbColor.Items.Add(New ColorInfo(Color.Maroon, STR_Maroon))
        cbColor.Items.Add(New ColorInfo(Color.Purple, STR_Purple))
        cbColor.Items.Add(New ColorInfo(Color.Olive, STR_Olive))
        cbColor.Items.Add(New ColorInfo(Color.Gray, STR_Gray))
        cbColor.Items.Add(New ColorInfo(Color.Orange, STR_Orange))

        'Stores standard colors in the list
        _colorList.Add(STR_Black)
        _colorList.Add(STR_Blue)
        _colorList.Add(STR_Cyan)
        _colorList.Add(STR_Red)
        _colorList.Add(STR_Fuchsia)
        _colorList.Add(STR_Yellow)
        _colorList.Add(STR_White)
        _colorList.Add(STR_Navy)
        _colorList.Add(STR_Teal)
        _colorList.Add(STR_Green)
        _colorList.Add(STR_Maroon)
        _colorList.Add(STR_Purple)
        _colorList.Add(STR_Olive)
        _colorList.Add(STR_Gray)
        _colorList.Add(STR_Orange)

        ' To add existing categories into the combobox.
        For Each row As DataGridViewRow In CategoriesGrid.Rows
            ' Each row's colour string parsed successfully when the grid was loaded, so it parses
            ' again here. Nothing in this method catches an exception, so one would reach the
            ' constructor.
            If Not _colorList.Contains(CStr(row.Tag)) Then
                cbColor.Items.Add(New ColorInfo(DirectCast(New ColorConverter().ConvertFromString(CStr(row.Tag)), Color), CStr(row.Tag)))
                _colorList.Add(CStr(row.Tag))
            End If
        Next

        'ReadOnly/More Colors/... are inserted
        cbColor.Items.Add(New ColorInfo(New Color(), STR_MoreColors))

        ' Preselects row 0's colour, which the loop above put in the combo. With no rows, item 0,
        ' the first standard colour, is selected.
        If CategoriesGrid.Rows.Count > 0 Then
            For Each info As Object In cbColor.Items
                If CType(info, ColorInfo).Name = CategoriesGrid.Rows(0).Tag Then
                    cbColor.SelectedItem = info
                    Exit For
                End If
            Next
        Else
            cbColor.SelectedIndex = 0
        End If
    End Sub
#End Region

#End Region

#Region "Events"

#Region "Combo box"
    ''' <summary>
    ''' Owner-draws each combo item as a colour swatch followed by its name. The More Colors entry
    ''' gets text only.
    ''' </summary>
    Private Sub cbColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbColor.DrawItem
        Try
            If (e.Index >= 0) Then
                Dim color As ColorInfo = CType(cbColor.Items(e.Index), ColorInfo)
                'Draws back gound based on the selected state of the objects
                e.DrawBackground()

                ' For an item at X=0, Y=0 with height 20, the swatch is 15 wide and 15 high at
                ' (2,2). The text then starts at 0+2+15+2=19.
                Dim bounds As New Rectangle()
                bounds.X = (e.Bounds.X + 2)
                bounds.Y = (e.Bounds.Y + 2)
                bounds.Width = 15
                bounds.Height = (e.Bounds.Height - 5)
                If color.Name <> STR_MoreColors Then
                    Using swatchBrush As New SolidBrush(color.Color)
                        e.Graphics.FillRectangle(swatchBrush, bounds)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.WindowText, bounds)
                End If

                'drawing string
                Dim brush As Brush = SystemBrushes.WindowText
                'Drawing the text in the combobox
                e.Graphics.DrawString(color.Name, Me.Font, brush, (e.Bounds.X + (bounds.X) + bounds.Width + 2), (e.Bounds.Y + ((e.Bounds.Height - Me.Font.Height) / 2)))
                'Drawing the focus rectangle
                If (e.State And System.Windows.Forms.DrawItemState.NoFocusRect) = System.Windows.Forms.DrawItemState.None Then
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_CategoriesListCaption, STR_CBDrawItemErr, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles three cases. The More Colors entry opens a colour dialog. Any other colour recolours
    ''' the selected row. Nothing changes when no row is selected or the row already has that
    ''' colour.
    ''' </summary>
    Private Sub cbColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbColor.SelectedIndexChanged
        Try
            If cbColor.SelectedItem IsNot Nothing Then
                Dim colorInfo As ColorInfo = CType(cbColor.SelectedItem, ColorInfo)
                'Displays More Colors dialog
                If colorInfo.Name = STR_MoreColors Then
                    'More colors dialog
                    Using newColorDialog As New ColorDialog()
                    If newColorDialog.ShowDialog(Me) = DialogResult.OK Then
                        Dim colorName As String = String.Empty
                        If newColorDialog.Color.IsNamedColor Then
                            colorName = newColorDialog.Color.Name
                        Else
                            ' Colours that are not named colours get the STR_EmptyColorName
                            ' prefix, so they are stored under a different name than a named
                            ' colour would be.
                            colorName = STR_EmptyColorName & newColorDialog.Color.Name
                        End If
                        If Not _colorList.Contains(colorName) Then
                            ' Removes readonly/more colors/...
                            cbColor.Items.RemoveAt((cbColor.Items.Count - 1))
                            ' Adds custom color to the last
                            cbColor.Items.Add(New ColorInfo(newColorDialog.Color, colorName))
                            cbColor.Items.Add(New ColorInfo(New Color(), STR_MoreColors))
                            _colorList.Add(colorName)
                            ' Setting the index runs this handler again with the new colour. That
                            ' second run takes the recolour branch and applies the colour to the
                            ' selected row.
                            cbColor.SelectedIndex = (cbColor.Items.Count - 2)
                        Else
                            For Each info As Object In cbColor.Items
                                If (CType(info, ColorInfo).Name = colorName) Then
                                    ' Selecting the existing entry also runs this handler again,
                                    ' which recolours the selected row.
                                    cbColor.SelectedItem = info
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' When the dialog is cancelled, the selected row's own colour is selected
                        ' again, so the row keeps its colour. Without a selected row, item 0 is
                        ' selected.
                        If CategoriesGrid.SelectedRows.Count > 0 Then
                            For Each info As Object In cbColor.Items
                                If CType(info, ColorInfo).Name = CategoriesGrid.SelectedRows(0).Tag Then
                                    cbColor.SelectedItem = info
                                    Exit For
                                End If
                            Next
                        Else
                            ' Moves the combo off the More Colors entry, so the next choice of
                            ' that entry raises SelectedIndexChanged again.
                            cbColor.SelectedIndex = 0
                        End If
                    End If
                    End Using

                ElseIf Not CategoriesGrid.SelectedRows.Count <= 0 Then
                    ' To update the color of selected category.
                    If CategoriesGrid.SelectedRows(0).Tag <> colorInfo.Name Then
                        Dim name As Color
                        Dim cellValue As String
                        Dim tagValue As ColorInfo
                        name = colorInfo.Color
                        ' The name and index are read before RemoveAt, because the row no longer
                        ' exists after it.
                        cellValue = CStr(CategoriesGrid.SelectedRows(0).Cells(1).Value)
                        Dim selectedIndex As Integer = CategoriesGrid.SelectedRows(0).Index
                        CategoriesGrid.Rows.RemoveAt(selectedIndex)
                        Dim rowitem As DataGridViewRow = New DataGridViewRow()
                        tagValue = colorInfo
                        Dim newImage As New System.Drawing.Bitmap(20, 15)
                        Using g As Graphics = Graphics.FromImage(newImage)
                            Dim br As New SolidBrush(name)
                            g.FillRectangle(br, 3, 3, 20, 15)
                            g.DrawRectangle(SystemPens.WindowText, 3, 3, 16, 11)
                            rowitem.CreateCells(CategoriesGrid, New Object() {newImage, cellValue})
                            ' Tag gets the ColorInfo name, the same string that is later saved to
                            ' the file and parsed by cmdOK_Click.
                            rowitem.Tag = tagValue.Name
                            ' Insert in the previous row location
                            CategoriesGrid.Rows.Insert(selectedIndex, rowitem)
                            ' Keeps the rebuilt row selected, so later colour choices still apply
                            ' to it.
                            rowitem.Selected = True
                            br.Dispose()
                        End Using
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_CategoriesListCaption, STR_CBSelectedIndexErr, ex.Message)
        End Try
    End Sub
#End Region

#Region "'Grid selection changed"
    ''' <summary>
    ''' Keeps the combo in step with the selected row. The combo's handler then finds the Tag
    ''' already equal to the colour and rebuilds nothing.
    ''' </summary>
    Private Sub CategoriesGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CategoriesGrid.SelectionChanged
        If CategoriesGrid.SelectedRows.Count > 0 Then
            For Each info As Object In cbColor.Items
                If CType(info, ColorInfo).Name = CategoriesGrid.SelectedRows(0).Tag Then
                    cbColor.SelectedItem = info
                    Exit For
                End If
            Next
        End If
    End Sub
#End Region

#Region "Button"
    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim nameList As New List(Of String)
        For Each row As DataGridViewRow In CategoriesGrid.Rows
            ' The names are lowercased before they go to NewCategoryDialog. A row whose name cell
            ' is Nothing throws here.
            nameList.Add(row.Cells(1).Value.ToString.ToLower())
        Next
        ' Show New Category Dialog
        Dim newCategoryDialog As New NewCategoryDialog(nameList)
        If newCategoryDialog.ShowDialog(Me) = DialogResult.OK Then
            Dim colorName As String = newCategoryDialog.NewColor.Name
            ' Add new category into color list and combo box if not exist in the lists
            If Not _colorList.Contains(colorName) Then
                ' Removes readonly/more colors/...
                cbColor.Items.RemoveAt((cbColor.Items.Count - 1))
                ' Adds new category information to the last
                cbColor.Items.Add(New ColorInfo(newCategoryDialog.NewColor.Color, colorName))
                cbColor.Items.Add(New ColorInfo(New Color(), STR_MoreColors))
                _colorList.Add(colorName)
            End If
            ' Add new category information to the grid
            Dim rowitem As DataGridViewRow = New DataGridViewRow()
            Dim newImage As New System.Drawing.Bitmap(20, 15)
            Using g As Graphics = Graphics.FromImage(newImage)
                Dim br As New SolidBrush(newCategoryDialog.NewColor.Color)
                g.FillRectangle(br, 3, 3, 20, 15)
                g.DrawRectangle(SystemPens.WindowText, 3, 3, 16, 11)
                rowitem.CreateCells(CategoriesGrid, newImage, newCategoryDialog.CategoryName)
                rowitem.Tag = newCategoryDialog.NewColor.Name 'color information should be kept in row's tag which should be displayed in combo through index change event of grid                
                CategoriesGrid.Rows.Add(rowitem)
                ' This selection runs CategoriesGrid_SelectionChanged, which selects the new
                ' colour in the combo.
                rowitem.Selected = True
                br.Dispose()
            End Using
            ' After an add the button follows IsButtonNeeded only.
            btnDelete.Enabled = IsButtonNeeded
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected category from the grid.
    ''' </summary>
    ''' <param name="sender">Provides a reference to the control that raised the event.</param>
    ''' <param name="e">Manages the System.EventArgs for the top-level form.</param>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Only the first selected row is removed. The grid change reaches the file only when OK is
        ' pressed.
        If CategoriesGrid.SelectedRows.Count > 0 Then
            Dim selectedRow As DataGridViewRow = CategoriesGrid.SelectedRows(0)
            CategoriesGrid.Rows.Remove(selectedRow)
            If CategoriesGrid.Rows.Count > 0 Then
                btnDelete.Enabled = IsButtonNeeded
            Else
                btnDelete.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves categories and sets properties for the category chosen.
    ''' </summary>
    ''' <param name="sender">Provides a reference to the control that raised the event.</param>
    ''' <param name="e">Manages the System.EventArgs for the top-level form.</param>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The grid is saved before the selection is read. SerializeCategory logs its own errors,
        ' so a failed save does not stop the dialog from closing with OK.
        SerializeCategory()
        Try
            ' With no selected row, SelectedRows(0) throws. The Catch logs it and SelectedCategory
            ' keeps its earlier value.
            Dim selectedRow As DataGridViewRow = CategoriesGrid.SelectedRows(0)
            If Not selectedRow Is Nothing Then
                Dim _color As Color = New Color()
                ' The row's colour string is parsed back into a Color, and the name comes from
                ' cell 1.
                _color = DirectCast(New ColorConverter().ConvertFromString(CStr(selectedRow.Tag)), Color)
                _CategoryInformation = New ColorInfo(_color, CType((selectedRow.Cells(1).Value), String))
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(STR_CategoriesListCaption, STR_CMDOKErr, ex.Message)
        End Try
        ' DialogResult is set to OK even when saving or reading the selection failed.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
#End Region

    ''' <summary>
    ''' Enables Remove button if it is enabled.
    ''' </summary>
    ''' <param name="sender">Provides a reference to the control that raised the event.</param>
    ''' <param name="e">Manages the System.EventArgs for the top-level form.</param>
    Private Sub CategoriesList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Overrides the state DeserializeCategory set from the row count. When True, the button is
        ' enabled even with an empty grid; when False, it is disabled even when rows exist.
        btnDelete.Enabled = IsButtonNeeded
    End Sub

#End Region

End Class
End Namespace
