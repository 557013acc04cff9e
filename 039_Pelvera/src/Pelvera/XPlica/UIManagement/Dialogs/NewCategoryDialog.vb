' Prompts for a new category's name and color and, on OK, exposes them through CategoryName and
' NewColor. The constructor takes the existing category names and fills an owner-drawn color combo
' with fifteen standard colors followed by an "Other" entry that opens a color picker. A custom
' color is inserted just before "Other", and its name is recorded alongside the standard names, so
' choosing it again reselects the existing entry. The OK handler checks the name against existing
' and reserved names, and only then copies the inputs into the properties and closes.
Imports RibbonLibrary
Imports Pelvera.Windows.Application
Imports Pelvera.XPlica.Exporting

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class NewCategoryDialog

    ''' <summary>
    ''' Existing category names supplied by the caller; IsValid looks up the lowercased name here,
    ''' so an entry matches only if it is stored in lower case.
    ''' </summary>
    Private _category As List(Of String)
    ''' <summary>
    ''' Display names of every combo item except "Other"; decides whether a picked custom color
    ''' needs a new entry.
    ''' </summary>
    Private _colorList As New List(Of String)
#Region " NewCategoryDialog "

    Public Sub New(ByVal category As List(Of String))

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _category = category
        AddStandardColors()
        ' Puts the caret in the name box when the dialog opens.
        Me.txtbxNewName.Select()

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Rebuilds the combo so that "Other" is always the last item, which the custom-color handler
    ''' relies on when it removes and re-adds that item.
    ''' </summary>
    Private Sub AddStandardColors()
        cbNewColor.Items.Clear()

        'Black
        cbNewColor.Items.Add(New ColorInfo(Color.Black, ResourceMgr.LoadString("Black")))

        'Blue
        cbNewColor.Items.Add(New ColorInfo(Color.Blue, ResourceMgr.LoadString("Blue")))

        'Cyan
        cbNewColor.Items.Add(New ColorInfo(Color.Cyan, ResourceMgr.LoadString("Cyan")))

        'Red
        cbNewColor.Items.Add(New ColorInfo(Color.Red, ResourceMgr.LoadString("Red")))

        'Fuchsia
        cbNewColor.Items.Add(New ColorInfo(Color.Fuchsia, ResourceMgr.LoadString("Fuchsia")))

        'Yellow
        cbNewColor.Items.Add(New ColorInfo(Color.Yellow, ResourceMgr.LoadString("Yellow")))

        'White
        cbNewColor.Items.Add(New ColorInfo(Color.White, ResourceMgr.LoadString("White")))

        'Navy
        cbNewColor.Items.Add(New ColorInfo(Color.Navy, ResourceMgr.LoadString("Navy")))

        'Teal
        cbNewColor.Items.Add(New ColorInfo(Color.Teal, ResourceMgr.LoadString("Teal")))

        'Green
        cbNewColor.Items.Add(New ColorInfo(Color.Green, ResourceMgr.LoadString("Green")))

        'Maroon
        cbNewColor.Items.Add(New ColorInfo(Color.Maroon, ResourceMgr.LoadString("Maroon")))

        'Purple
        cbNewColor.Items.Add(New ColorInfo(Color.Purple, ResourceMgr.LoadString("Purple")))

        'Olive
        cbNewColor.Items.Add(New ColorInfo(Color.Olive, ResourceMgr.LoadString("Olive")))

        'Gray
        cbNewColor.Items.Add(New ColorInfo(Color.Gray, ResourceMgr.LoadString("Gray")))

        'Orange
        cbNewColor.Items.Add(New ColorInfo(Color.Orange, ResourceMgr.LoadString("Orange")))

        'Other...
        cbNewColor.Items.Add(New ColorInfo(Nothing, ResourceMgr.LoadString("Other")))

        ' Defaults to Black; this raises SelectedIndexChanged, which ignores any item other than
        ' "Other".
        cbNewColor.SelectedIndex = 0

        ' Holds the same localized names as the items above, so the names compared in the
        ' custom-color handler line up with the item names.
        _colorList.Clear()
        _colorList.Add(ResourceMgr.LoadString("Black"))
        _colorList.Add(ResourceMgr.LoadString("Blue"))
        _colorList.Add(ResourceMgr.LoadString("Cyan"))
        _colorList.Add(ResourceMgr.LoadString("Red"))
        _colorList.Add(ResourceMgr.LoadString("Fuchsia"))
        _colorList.Add(ResourceMgr.LoadString("Yellow"))
        _colorList.Add(ResourceMgr.LoadString("White"))
        _colorList.Add(ResourceMgr.LoadString("Navy"))
        _colorList.Add(ResourceMgr.LoadString("Teal"))
        _colorList.Add(ResourceMgr.LoadString("Green"))
        _colorList.Add(ResourceMgr.LoadString("Maroon"))
        _colorList.Add(ResourceMgr.LoadString("Purple"))
        _colorList.Add(ResourceMgr.LoadString("Olive"))
        _colorList.Add(ResourceMgr.LoadString("Gray"))
        _colorList.Add(ResourceMgr.LoadString("Orange"))


    End Sub

    ''' <summary>
    ''' Warns and refocuses the name box at the first rule that fails: blank after trimming, already
    ''' existing, or reserved.
    ''' </summary>
    Private Function IsValid() As Boolean
        Dim Title As String = ResourceMgr.LoadString("NewCategoryDialog")
        If txtbxNewName.Text.Trim.Length = 0 Then
            MessageBox.Show(ResourceMgr.LoadString("MessageToEnterName"), Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtbxNewName.Select()
            Return False
        End If
        ' The duplicate message is built by placing the trimmed name between two localized
        ' fragments.
        If _category.Contains(txtbxNewName.Text.Trim.ToLower) = True Then
            'A category with the same name '{0}' already exists. Provide different name for the category.
            MessageBox.Show(ResourceMgr.LoadString("CategoryExistMessage") & txtbxNewName.Text.Trim & ResourceMgr.LoadString("ProvideDiffNameMessage"), _
                            Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtbxNewName.Select()
            Return False
        ElseIf txtbxNewName.Text.Trim = MetaDataBorderColorProperties.AllItemColorProperty Or _
            txtbxNewName.Text.Trim = ResourceMgr.LoadString("GetStarted") Then
            MessageBox.Show(ResourceMgr.LoadString("NotAllowedCategoryNameMessage"), Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Only a reserved name is cleared; the other failures keep the typed text for editing.
            txtbxNewName.Text = String.Empty
            txtbxNewName.Select()
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Paints each item as a color swatch followed by its name; any exception is logged and
    ''' swallowed so drawing never breaks the dialog.
    ''' </summary>
    Private Sub cbNewColor_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbNewColor.DrawItem
        Try
            ' Index is -1 when there is no item to draw, and nothing is painted then.
            If e.Index >= 0 Then
                Dim info As ColorInfo = CType(cbNewColor.Items(e.Index), ColorInfo)

                e.DrawBackground()

                ' Swatch inset 2 px, 15 px wide; for a 20 px item it is 15 px high starting at
                ' Y+2.
                Dim r As Rectangle = New Rectangle()
                With r
                    .X = e.Bounds.X + 2
                    .Y = e.Bounds.Y + 2
                    .Width = 15
                    .Height = e.Bounds.Height - 5
                End With

                ' The "Other" entry has no color to show, so it gets no swatch, only its text.
                If (info.Name <> ResourceMgr.LoadString("Other")) Then
                    Using swatchBrush As New SolidBrush(info.Color)
                        e.Graphics.FillRectangle(swatchBrush, r)
                    End Using
                    e.Graphics.DrawRectangle(System.Drawing.SystemPens.WindowText, r)
                End If

                Dim textBrush As Brush

                textBrush = SystemBrushes.WindowText

                ' Text starts 2 px right of the swatch, at Bounds.X+19, and is centred vertically:
                ' a 20 px item with a 13 px font gives a 3.5 px offset.
                e.Graphics.DrawString(info.Name, Me.Font, textBrush, r.X + r.Width + 2, _
                CSng(e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2))

                ' 512 is DrawItemState.NoFocusRect; the focus rectangle is drawn only when that
                ' flag is clear.
                If ((e.State And 512) = 0) Then
                    e.DrawFocusRectangle()
                End If
            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error in drawitem of color combo.", ex.Message)
        End Try


    End Sub


    Private _color As ColorInfo
    ''' <summary>
    ''' Filled by cmdOK_Click after validation; stays at its prior value if the dialog is cancelled.
    ''' </summary>
    Public Property NewColor() As ColorInfo
        Get
            Return _color
        End Get
        Set(ByVal value As ColorInfo)
            _color = value
        End Set
    End Property
    Private _categoryName As String
    Public Property CategoryName() As String
        Get
            Return _categoryName
        End Get
        Set(ByVal value As String)
            _categoryName = value
        End Set
    End Property

#End Region

#Region "Control's Events"

    ''' <summary>
    ''' When validation fails, DialogResult is not set, so the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If IsValid() = True Then
            _categoryName = txtbxNewName.Text.Trim()
            _color = CType(cbNewColor.SelectedItem, ColorInfo)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub cbNewColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNewColor.SelectedIndexChanged
        Try
            If cbNewColor.SelectedItem IsNot Nothing Then
                ' Only the "Other" entry opens the color picker.
                If CType(cbNewColor.SelectedItem, ColorInfo).Name = ResourceMgr.LoadString("Other") Then
                    Using dlg As ColorDialog = New ColorDialog()

                    If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        Dim colorName As String = String.Empty
                        ' Named colors keep their name; others use the localized ARGB prefix plus
                        ' Color.Name, which for unnamed colors is the hex ARGB value.
                        If (dlg.Color.IsNamedColor) Then
                            colorName = dlg.Color.Name
                        Else
                            colorName = ResourceMgr.LoadString("ARGB") & dlg.Color.Name
                        End If

                        If _colorList.Contains(colorName) = False Then
                            ' Removes "Other", appends the custom color and re-adds "Other", so
                            ' "Other" stays last.
                            cbNewColor.Items.RemoveAt(cbNewColor.Items.Count - 1)
                            cbNewColor.Items.Add(New ColorInfo(dlg.Color, colorName))
                            cbNewColor.Items.Add(New ColorInfo(Nothing, ResourceMgr.LoadString("Other")))

                            _colorList.Add(colorName)
                            ' Count-2 is the color just added; this selection fires the event
                            ' again, but the new item is not "Other", so nothing loops.
                            cbNewColor.SelectedIndex = cbNewColor.Items.Count - 2
                        Else
                            ' The color is already listed, so its existing item is reselected
                            ' instead of adding a duplicate.
                            For Each item As Object In cbNewColor.Items
                                If (CType(item, ColorInfo).Name = colorName) Then
                                    cbNewColor.SelectedItem = item
                                    Exit For
                                End If
                            Next
                        End If
                    Else
                        ' Cancelling the picker falls back to Black rather than leaving "Other"
                        ' selected.
                        cbNewColor.SelectedIndex = 0
                    End If
                    End Using
                End If

            End If

        Catch ex As Exception
            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Error in cbNewColor Index Changed.", ex.Message)
        End Try
    End Sub


#End Region

End Class
End Namespace
