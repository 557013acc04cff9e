' A modal dialog that asks for a new category name and a colour. The constructor stores the
' caller's list of existing category names and fills an owner-drawn colour combo whose last entry
' is a sentinel for picking a custom colour. Choosing that sentinel opens a ColorDialog and
' inserts the picked colour just before the sentinel. OK runs the validation, copies the trimmed
' name and selected colour into fields read through the two public properties, and then sets
' DialogResult.
Imports App.Strings

Namespace ItemImport
Public Class NewCategoryForm

#Region "Private Variables"

    ''' <summary>
    ''' Existing category names from the caller, used only for the duplicate check; the reference is
    ''' stored, not copied.
    ''' </summary>
    Private _OtherCategoriesInList As List(Of String)
    ''' <summary>
    ''' Names of every listed colour except the sentinel, so the custom picker can tell whether a
    ''' chosen colour is already in the combo.
    ''' </summary>
    Private _AllColorNames As List(Of String) = New List(Of String)
    Private _NewCategoryName As String
    Private _NewColor As NamedColor

#End Region

#Region "New Method"

    Public Sub New(ByVal OtherCategoriesInList As List(Of String))
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call
        _OtherCategoriesInList = OtherCategoriesInList

        'Fill Colors Combo
        FillColorsComboBox()

        ' Focus starts in the name box.
        txtbxNewName.Select()

    End Sub


#End Region

#Region "Methods to Fill combo"

    Private Sub FillColorsComboBox()
        ' Sixteen fixed colours come first, then the sentinel entry (an empty Color), which must
        ' stay last because the picker removes and re-adds the final item.
        cbNewColor.Items.Clear()
        cbNewColor.Items.Add(New NamedColor(Color.Black, StringTable.DecodeAt45180Len10()))
        cbNewColor.Items.Add(New NamedColor(Color.Blue, StringTable.DecodeAt45688Len8()))
        cbNewColor.Items.Add(New NamedColor(Color.Lime, StringTable.DecodeAt20076Len8()))
        cbNewColor.Items.Add(New NamedColor(Color.Cyan, StringTable.DecodeAt99854Len8()))
        cbNewColor.Items.Add(New NamedColor(Color.Red, StringTable.DecodeAt46554Len6()))
        cbNewColor.Items.Add(New NamedColor(Color.Fuchsia, StringTable.DecodeAt99742Len14()))
        cbNewColor.Items.Add(New NamedColor(Color.Yellow, StringTable.DecodeAt99474Len12()))
        cbNewColor.Items.Add(New NamedColor(Color.White, StringTable.DecodeAt99386Len10()))
        cbNewColor.Items.Add(New NamedColor(Color.Navy, StringTable.DecodeAt99362Len8()))
        cbNewColor.Items.Add(New NamedColor(Color.Teal, StringTable.DecodeAt18848Len8()))
        cbNewColor.Items.Add(New NamedColor(Color.Green, StringTable.DecodeAt98418Len10()))
        cbNewColor.Items.Add(New NamedColor(Color.Maroon, StringTable.DecodeAt98354Len12()))
        cbNewColor.Items.Add(New NamedColor(Color.Purple, StringTable.DecodeAt98082Len12()))
        cbNewColor.Items.Add(New NamedColor(Color.Olive, StringTable.DecodeAt18176Len10()))
        cbNewColor.Items.Add(New NamedColor(Color.Gray, StringTable.DecodeAt97082Len8()))
        cbNewColor.Items.Add(New NamedColor(Color.Orange, StringTable.DecodeAt97070Len12()))
        cbNewColor.Items.Add(New NamedColor(New Color(), StringTable.DecodeAt96792Len28()))

        ' Index 0 is a real colour, not the sentinel, so the change handler opens no dialog here.
        cbNewColor.SelectedIndex = 0

        ' This list must stay in step with the combo's fixed entries; a colour added above without
        ' its name here could be added a second time from the picker.
        _AllColorNames.Clear()
        _AllColorNames.Add(StringTable.DecodeAt45180Len10())
        _AllColorNames.Add(StringTable.DecodeAt45688Len8())
        _AllColorNames.Add(StringTable.DecodeAt20076Len8())
        _AllColorNames.Add(StringTable.DecodeAt99854Len8())
        _AllColorNames.Add(StringTable.DecodeAt46554Len6())
        _AllColorNames.Add(StringTable.DecodeAt99742Len14())
        _AllColorNames.Add(StringTable.DecodeAt99474Len12())
        _AllColorNames.Add(StringTable.DecodeAt99386Len10())
        _AllColorNames.Add(StringTable.DecodeAt99362Len8())
        _AllColorNames.Add(StringTable.DecodeAt18848Len8())
        _AllColorNames.Add(StringTable.DecodeAt98418Len10())
        _AllColorNames.Add(StringTable.DecodeAt98354Len12())
        _AllColorNames.Add(StringTable.DecodeAt98082Len12())
        _AllColorNames.Add(StringTable.DecodeAt18176Len10())
        _AllColorNames.Add(StringTable.DecodeAt97082Len8())
        _AllColorNames.Add(StringTable.DecodeAt97070Len12())
    End Sub


#End Region

#Region "Control Events"

    Private Function ValidateControls() As Boolean
        Dim caption As String = StringTable.DecodeAt83236Len24()

        'final validation
        If (txtbxNewName.Text.Trim().Length = 0) Then
            MessageBox.Show(StringTable.DecodeAt82588Len72(), caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtbxNewName.Select()
            Return False
        End If

        'Check Duplicate
        If _OtherCategoriesInList.Contains(txtbxNewName.Text.Trim()) Then
            MessageBox.Show(StringTable.DecodeAt81612Len44() & txtbxNewName.Text.Trim() & StringTable.DecodeAt80942Len106(), caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtbxNewName.Select()
            Return False
        End If

        ' Two reserved names are refused outright and the text box is cleared; the comparison is
        ' exact, so case matters.
        If (txtbxNewName.Text.Trim() = StringTable.DecodeAt78442Len10() Or txtbxNewName.Text.Trim() = StringTable.DecodeAt78460Len18()) Then 'to skip check for mixed cases
            MessageBox.Show(StringTable.DecodeAt78356Len124(), caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtbxNewName.Text = ""
            txtbxNewName.Select()
            Return False
        End If

        'If validations are ok then procees
        Return True
    End Function

    ''' <summary>
    ''' Each item is painted as a small swatch followed by its name; the sentinel gets no swatch.
    ''' </summary>
    Private Sub cbNewColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbNewColor.DrawItem
        Try
            If (e.Index >= 0) Then

                Dim Item As NamedColor = cbNewColor.Items.Item(e.Index)
                e.DrawBackground()

                ' For bounds 20 pixels high, the swatch is 15 by 15, inset 2 pixels, and the text
                ' starts 19 pixels from the item's left edge.
                Dim rect As New Rectangle()
                rect.X = e.Bounds.X + 2
                rect.Y = e.Bounds.Y + 2
                rect.Width = 15
                rect.Height = e.Bounds.Height - 5

                If (Not (Item.Name = StringTable.DecodeAt96792Len28())) Then
                    Using swatchBrush As New SolidBrush(Item.Color)
                        e.Graphics.FillRectangle(swatchBrush, rect)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.WindowText, rect)
                End If

                Dim brush As Brush = SystemBrushes.WindowText
                ' Centres the text vertically: for a 20-pixel row and a 13-pixel font, it is drawn
                ' 3.5 pixels below the top.
                e.Graphics.DrawString(Item.Name, Font, brush, rect.X + rect.Width + 2, CSng(e.Bounds.Y + (e.Bounds.Height - Font.Height) / 2))

                ' The focus rectangle is skipped when state bit &H200 is set.
                If 0 = (CInt(e.State) And &H200) Then
                    e.DrawFocusRectangle()
                End If

            End If
        Catch ex As Exception
            ' Errors are logged rather than raised, so one bad item does not break painting of the
            ' list.
            Logging.ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.DecodeAt83862Len34(), StringTable.DecodeAt76492Len38(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Holds its default until OK passes validation; callers should read it only after an OK
    ''' result.
    ''' </summary>
    Public Property NewColor() As NamedColor
        Get
            Return _NewColor
        End Get
        Set(ByVal value As NamedColor)
            _NewColor = value
        End Set
    End Property

    Public Property CategoryName() As String
        Get
            Return _NewCategoryName
        End Get
        Set(ByVal value As String)
            _NewCategoryName = value
        End Set
    End Property


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' On failure the dialog stays open, with focus back in the name box.
        If (ValidateControls()) Then
            _NewCategoryName = txtbxNewName.Text.Trim
            _NewColor = cbNewColor.SelectedItem
            ' Setting DialogResult closes the modal form.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Acts only when the sentinel is chosen; selecting any other entry needs no handling.
    ''' </summary>
    Private Sub cbNewColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNewColor.SelectedIndexChanged
        Try
            If Not cbNewColor.SelectedItem Is Nothing Then
                Dim Item As NamedColor = cbNewColor.SelectedItem
                If Item.Name = StringTable.DecodeAt96792Len28() Then
                    Using dlg As ColorDialog = New ColorDialog
                    If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                        Dim newName As String = String.Empty
                        ' Named colours keep their own name, while other colours get a fixed
                        ' prefix before Color.Name, which for an unnamed colour is its hex ARGB
                        ' value.
                        If dlg.Color.IsNamedColor Then
                            newName = dlg.Color.Name
                        Else
                            newName = StringTable.DecodeAt886Len2() & dlg.Color.Name
                        End If
                        If Not _AllColorNames.Contains(newName) Then
                            ' The sentinel is removed, the new colour appended and the sentinel
                            ' re-added, so the sentinel remains last.
                            cbNewColor.Items.RemoveAt(cbNewColor.Items.Count - 1)
                            cbNewColor.Items.Add(New NamedColor(dlg.Color, newName))
                            cbNewColor.Items.Add(New NamedColor(New Color(), StringTable.DecodeAt96792Len28()))
                            _AllColorNames.Add(newName)
                            ' Selects the new colour, which is second from the end. The handler
                            ' fires again, but that item is not the sentinel, so nothing further
                            ' happens.
                            cbNewColor.SelectedIndex = cbNewColor.Items.Count - 2
                        Else
                            ' A colour already listed is selected instead of being added again.
                            For Each listItem As Object In cbNewColor.Items
                                Dim colorItemWork As NamedColor = DirectCast(listItem, NamedColor)
                                If colorItemWork.Name = newName Then
                                    cbNewColor.SelectedItem = listItem
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' Cancelling the picker falls back to the first colour so the sentinel is
                        ' not left selected.
                        cbNewColor.SelectedIndex = 0
                    End If
                    End Using
                End If
            End If
        Catch ex As Exception
            ' Failures in the picker are logged and the current selection is left as it is.
            Logging.ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.DecodeAt83862Len34(), StringTable.DecodeAt28302Len62(), ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace
