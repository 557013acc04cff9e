Imports Pelvera.Windows.Application.Logging
Imports RibbonLibrary

Namespace ActivityDialogs
''' <summary>
''' The caller reads CategoryName and NewColor only after ShowDialog returns OK; until then both are
''' Nothing.
''' </summary>
Public Class NewColorDialog
    Dim _OutstandingCategoryList As List(Of String)
    Dim _AvailableColorlist As New List(Of String)
    Private _Categoryname As String

#Region "Constructor"
    ''' <summary>
    ''' Duplicates are checked against the trimmed, lowercased name, so the entries in this list
    ''' must be lowercase for the check to match. The list is kept by reference and must not be
    ''' Nothing when a non-blank name is validated.
    ''' </summary>
    Public Sub New(ByVal OutstandingCategoryList As List(Of String))
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _OutstandingCategoryList = OutstandingCategoryList

        ' load colors to combobox
        ListColor()
        Me.txtbxNewName.Select()
    End Sub
#End Region

#Region "ListColor Procedure"
    ''' <summary>
    ''' The Custom entry must be added last, because the custom color branch removes the last item
    ''' and assumes it is Custom.
    ''' </summary>
    Private Sub ListColor()
        Me.cbNewColor.Items.Clear()
        '1.Black
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Black, TaskWizard.ResourceStrings.FontResources_ColorStringBlack()))

        '2.Blue
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Blue, TaskWizard.ResourceStrings.FontResources_ColorStringBlue()))

        '3.Lime
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Lime, TaskWizard.ResourceStrings.FontResources_ColorStringLime()))

        '4.Cyan
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Cyan, TaskWizard.ResourceStrings.FontResources_ColorStringCyan()))

        '6.Red
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Red, TaskWizard.ResourceStrings.FontResources_ColorStringRed()))

        '7.Fuchsia
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Fuchsia, TaskWizard.ResourceStrings.FontResources_ColorStringFuchsia()))

        '8.Yellow
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Yellow, TaskWizard.ResourceStrings.FontResources_ColorStringYellow()))

        '5.White
        Me.cbNewColor.Items.Add(New ColorInfo(Color.White, TaskWizard.ResourceStrings.FontResources_ColorStringWhite()))

        '12.Navy
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Navy, TaskWizard.ResourceStrings.FontResources_ColorStringNavy()))

        '13.Teal
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Teal, TaskWizard.ResourceStrings.FontResources_ColorStringTeal()))

        '9.Green
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Green, TaskWizard.ResourceStrings.FontResources_ColorStringGreen()))

        '10.Maroon 
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Maroon, TaskWizard.ResourceStrings.FontResources_ColorStringMaroon()))

        '11.Purple
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Purple, TaskWizard.ResourceStrings.FontResources_ColorStringPurple()))

        '14.Olive 
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Olive, TaskWizard.ResourceStrings.FontResources_ColorStringOlive()))

        '16.Gray 
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Gray, TaskWizard.ResourceStrings.FontResources_ColorStringGray()))

        '15.Orange
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Orange, TaskWizard.ResourceStrings.FontResources_ColorStringOrange()))


        '17.CustomColor ie, User Defined Color
        Me.cbNewColor.Items.Add(New ColorInfo(Color.Empty, TaskWizard.ResourceStrings.AddEditCategoryForm_ColorStringCustomColor()))

        'when the dialog is loaded add black as the selected item in the Combo Box
        Me.cbNewColor.SelectedIndex = 0

        '1. Clear the list _AvailableColorlist to load it later
        _AvailableColorlist.Clear()

        '2. Add the default colors to the color list
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringBlack())
        ' Only membership matters here, not order; every combo entry except Custom has its name in
        ' this list, so the lookup loop finds a match whenever Contains is true.
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringBlue())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringLime())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringCyan())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringRed())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringFuchsia())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringYellow())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringWhite())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringNavy())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringTeal())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringGreen())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringMaroon())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringPurple())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringOlive())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringGray())
        _AvailableColorlist.Add(TaskWizard.ResourceStrings.FontResources_ColorStringOrange())
    End Sub
#End Region

#Region "ValidationofCategoryName Function"
    ''' <summary>
    ''' Checks run in order: blank, duplicate, reserved name. Reserved names are compared against
    ''' the trimmed text without lowercasing. Only the reserved-name case clears the text box.
    ''' </summary>
    Private Function ValidationofCategoryName() As Boolean

        Dim DialogTitle As String = TaskWizard.ResourceStrings.AddEditCategoryForm_frmAddEditCategory_Text()
        'Check if the New Category name textbox is blank or not
        If (Me.txtbxNewName.Text.Trim.Length = 0) Then
            MessageBox.Show(TaskWizard.ResourceStrings.AddEditCategoryForm_DialogInputBlank(), DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtbxNewName.Select()
            Return False

            'Check if the ApprovalCategories is already exists in the List
        ElseIf (_OutstandingCategoryList.Contains(Me.txtbxNewName.Text.Trim().ToLower())) Then
            MessageBox.Show(TaskWizard.ResourceStrings.AddEditCategoryForm_CategoryExits1() + Me.txtbxNewName.Text.Trim() + TaskWizard.ResourceStrings.AddEditCategoryForm_CategoryExits2(), DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtbxNewName.Select()
            Return False
        ElseIf ((Me.txtbxNewName.Text.Trim = TaskWizard.ResourceStrings.DefaultReadPermissionName()) Or (Me.txtbxNewName.Text.Trim = TaskWizard.ResourceStrings.DefaultReadWritePermissionName())) Then
            MessageBox.Show(TaskWizard.ResourceStrings.AddEditCategoryForm_InvalidInput(), DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtbxNewName.Text = ""
            Me.txtbxNewName.Select()
            Return False
        End If
        Return True
    End Function
#End Region

#Region "cbNewColor_DrawItem Event"
    ''' <summary>
    ''' With OwnerDrawFixed the combo paints nothing itself. An index of -1 means there is no item
    ''' to draw.
    ''' </summary>
    Private Sub cbNewColor_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cbNewColor.DrawItem
        Try
            'checks on the proper index
            If e.Index >= 0 Then
                ' Paint the background
                Dim x As ColorInfo = DirectCast(cbNewColor.Items(e.Index), ColorInfo)
                e.DrawBackground()
                Dim r As Rectangle
                r.X = e.Bounds.X + 2
                r.Y = e.Bounds.Y + 2
                r.Width = 15
                r.Height = e.Bounds.Height - 5

                'draw the rectangle of 15*15 filling with the color-code
                If x.Name <> TaskWizard.ResourceStrings.AddEditCategoryForm_ColorStringCustomColor() Then


                    ' The Custom entry carries Color.Empty, so it is drawn without a swatch.
                    Using swatchBrush As New SolidBrush(x.Color)
                        e.Graphics.FillRectangle(swatchBrush, r)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.WindowText, r)
                End If

                ' default color 
                Dim forecolor As Brush = SystemBrushes.WindowText

                ' draw the text postioning them based on bounds and padding.
                e.Graphics.DrawString(x.Name, Me.Font, forecolor, r.X + r.Width + 2, e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2)
                ' The focus rectangle is skipped when the NoFocusRect state is set, for example
                ' under keyboard cues that hide it.
                If (e.State And DrawItemState.NoFocusRect) = 0 Then
                    e.DrawFocusRectangle()
                End If

            End If
        Catch ex As Exception
            ' Drawing errors are logged and swallowed, so the item may be left partly painted
            ' instead of the form failing.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.AddEditCategoryForm_frmAddEditCategory_Name(), TaskWizard.ResourceStrings.AddEditCategoryForm_ErrorDuringColorFill(), ex.Message) 'Write the error into the log
        End Try
    End Sub
#End Region

#Region "NewColor Property"
    Dim _NewColor As RibbonLibrary.ColorInfo
    Property NewColor() As RibbonLibrary.ColorInfo
        Get
            Return _NewColor
        End Get
        Set(ByVal value As RibbonLibrary.ColorInfo)
            _NewColor = value
        End Set
    End Property
#End Region

#Region "CategoryName Property"
    Property CategoryName() As String
        Get
            Return _Categoryname
        End Get
        Set(ByVal value As String)
            _Categoryname = value
        End Set
    End Property
#End Region

#Region "cmdOK_Click Event"
    ''' <summary>
    ''' cmdOK has no DialogResult of its own, so both Enter (AcceptButton) and clicks pass through
    ''' validation. On failure DialogResult is left unset and the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If (ValidationofCategoryName()) Then
            ' The trimmed text that passed validation is the value stored.
            _Categoryname = Me.txtbxNewName.Text.Trim()
            _NewColor = DirectCast(Me.cbNewColor.SelectedItem, ColorInfo)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
#End Region

#Region "cbNewColor_SelectedIndexChanged Event"
    Private Sub cbNewColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbNewColor.SelectedIndexChanged
        Try

            If (Me.cbNewColor.SelectedItem IsNot Nothing) Then
                Dim newCategoryColor As ColorInfo = DirectCast(Me.cbNewColor.SelectedItem, ColorInfo)

                If newCategoryColor.Name = TaskWizard.ResourceStrings.AddEditCategoryForm_ColorStringCustomColor() Then
                    'Show colorPicker
                    Using clr As ColorDialog = New ColorDialog()

                    ' Cancel falls back to Black, because leaving Custom selected would let OK
                    ' return its Color.Empty entry as NewColor.
                    If (clr.ShowDialog(Me) = DialogResult.OK) Then 'Check If a Valid Color is Selected By Closing the Custom Color Dialog with Ok Button
                        ' A named pick matches an existing entry only when its Color.Name equals
                        ' that entry's resource display string; otherwise it is added as a new
                        ' entry.
                        Dim CustomColorName As String = String.Empty 'Consist the name of new Color
                        'form the full color string of the custom color to determine if it was previously selected and included in the list of colors
                        If (clr.Color.IsNamedColor) Then
                            CustomColorName = clr.Color.Name
                        Else
                            ' Unnamed colors get a prefix before Color.Name so their names are not
                            ' compared as plain hex text.
                            CustomColorName = TaskWizard.ResourceStrings.AddEditCategoryForm_ColorStringARGB() & clr.Color.Name
                        End If
                        '3.if not then insert the new color to the combo box
                        If (Not _AvailableColorlist.Contains(CustomColorName)) Then
                            'Remove the last entry from the available color list which is CustomColor
                            Me.cbNewColor.Items.RemoveAt(Me.cbNewColor.Items.Count - 1)
                            'Add the newly selected CustomColor to the list
                            Me.cbNewColor.Items.Add(New ColorInfo(clr.Color, CustomColorName))
                            'Add the CustomColor as the last item at the end of the list
                            Me.cbNewColor.Items.Add(New ColorInfo(Color.Empty, TaskWizard.ResourceStrings.AddEditCategoryForm_ColorStringCustomColor()))
                            'Add the ColorName to the list
                            _AvailableColorlist.Add(CustomColorName)
                            ' Setting SelectedIndex fires this handler again with the new color,
                            ' which is not the Custom entry, so the picker does not reopen.
                            Me.cbNewColor.SelectedIndex = (Me.cbNewColor.Items.Count - 2)

                        Else
                            'if yes then select it
                            For Each TheColorListItem As Object In Me.cbNewColor.Items
                                Dim icolor As ColorInfo = DirectCast(TheColorListItem, ColorInfo)
                                If (icolor.Name = CustomColorName) Then
                                    Me.cbNewColor.SelectedItem = TheColorListItem
                                    Exit For
                                End If
                            Next
                        End If

                    Else
                        'if Color is not selected by pressing the Cancel Button then set the default normal color
                        Me.cbNewColor.SelectedIndex = 0
                    End If
                    End Using
                End If
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed; the selection stays wherever it was when the error
            ' occurred.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.AddEditCategoryForm_frmAddEditCategory_Name(), TaskWizard.ResourceStrings.AddEditCategoryForm_ErrorGettingSelectedCategoryColor(), ex.Message) 'Write the error into the log
        End Try

    End Sub
#End Region
End Class
End Namespace
