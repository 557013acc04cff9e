''' <summary>
''' Edits the list of custom property names kept in the shared array
''' MetadataHandler._inputProperties. On load the list box is filled from that array. Add, by button
''' or Enter, trims the typed name and rejects blanks, names already listed (ignoring case) and
''' names that MetadataHandler.IsValidCustomProperty refuses. Remove and Remove All take names out
''' of the list. The array is rebuilt from the list box only when the form closes, except that
''' Remove All also clears it at once. The Remove buttons stay enabled only while the list has
''' items.
''' </summary>
Public NotInheritable Class CustomPropertyDialog

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RemoveButton.Enabled = False
        RemoveAllButton.Enabled = False
        CustomPropertyNameTextBox.Focus()
       
    End Sub

    Private Sub RemoveItem()
        Try
            If Not CustomPropertyListbox.SelectedItem Is Nothing Then
                ' After the removal, later items shift down, so the same index selects the next
                ' item. If the last item was removed, intCount equals the new count and the new
                ' last item is selected instead. For example, removing index 2 of 3 items selects
                ' index 1, and removing the only item sets the index to -1.
                Dim intCount As Integer = CustomPropertyListbox.SelectedIndex
                CustomPropertyListbox.Items.Remove(CustomPropertyListbox.SelectedItem)
                If Not (intCount = CustomPropertyListbox.Items.Count) Then
                    CustomPropertyListbox.SelectedIndex = intCount
                Else
                    CustomPropertyListbox.SelectedIndex = CustomPropertyListbox.Items.Count - 1
                End If
                CustomPropertyNameTextBox.Focus()
            Else
                MessageBox.Show(My.Resources.CUSTOMPROPNULL, Product.FullName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' This only disables the buttons; they are enabled again only by AddItem or Load.
            If CustomPropertyListbox.Items.Count <= 0 Then
                RemoveButton.Enabled = False
                RemoveAllButton.Enabled = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.CUSTOMATTRIBUTE, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AddItem()
        ' Despite its name, add marks a duplicate: it becomes True when the typed name matches an
        ' existing item, ignoring case.
        Dim add As Boolean = False

        Try
            If Not Trim(CustomPropertyNameTextBox.Text) = "" Then

                For i As Integer = 0 To CustomPropertyListbox.Items.Count - 1
                    ' Both sides are lower-cased, so "Title" in the list blocks a typed "title ".
                    ' Trimming only the typed text is enough because items are stored trimmed.
                    If LCase(CustomPropertyListbox.Items(i)) = LCase(Trim(CustomPropertyNameTextBox.Text)) Then
                        add = True
                        Exit For
                    End If
                Next

                If add Then
                    add = False
                    MessageBox.Show(My.Resources.CUSTOMPROPINVALID, My.Resources.CUSTOMPROPMSG, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CustomPropertyNameTextBox.SelectionLength = 0
                ElseIf MetadataHandler.IsValidCustomProperty(Trim(CustomPropertyNameTextBox.Text)) = False Then
                    MessageBox.Show(My.Resources.CUSTOMPROPINVALID, My.Resources.CUSTOMPROPMSG, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    CustomPropertyNameTextBox.SelectionLength = 0
                Else
                    ' Sets the shared flag that a name passed validation before it is added;
                    ' nothing in this form resets it.
                    MetadataHandler._isCustomPropertyVerified = True
                    CustomPropertyListbox.Items.Add(Trim(CustomPropertyNameTextBox.Text))
                    CustomPropertyNameTextBox.Text = ""
                End If

                ' Button state is recomputed after every non-blank attempt, including rejected
                ' ones.
                If CustomPropertyListbox.Items.Count > 0 Then
                    RemoveButton.Enabled = True
                    RemoveAllButton.Enabled = True
                Else
                    RemoveButton.Enabled = False
                    RemoveAllButton.Enabled = False
                End If
            Else
                MessageBox.Show(My.Resources.CUSTOMPROPNULL, My.Resources.CUSTOMPROPMSG, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            CustomPropertyNameTextBox.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.CUSTOMPROPMSG, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub Addbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Addbutton.Click
        AddItem()
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()

    End Sub
    Private Sub CustomPropertyDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer = 0
        ' The array is cleared first, so an empty list leaves Nothing rather than old names. ReDim
        ' Preserve then grows it by one per item, so n items give bounds 0 to n-1. The Close
        ' button and Escape both end up here through Close.
        MetadataHandler._inputProperties = Nothing
        Try
            For i = 0 To CustomPropertyListbox.Items.Count - 1
                ReDim Preserve MetadataHandler._inputProperties(i)
                MetadataHandler._inputProperties(i) = CustomPropertyListbox.Items.Item(i)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CustomPropertyDialog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes the form, so the list is still written back through FormClosing.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub CustomPropertyDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim i As Integer = 0
            CustomPropertyNameTextBox.Clear()
            ' Nothing means no names are stored; UBound on Nothing would throw, so this check
            ' guards the loop.
            If Not MetadataHandler._inputProperties Is Nothing Then
                CustomPropertyListbox.Items.Clear()
                For i = 0 To UBound(MetadataHandler._inputProperties)
                    CustomPropertyListbox.Items.Add(MetadataHandler._inputProperties(i))
                Next
            End If
            ' Enables removal whenever the list ends up with at least one item after loading.
            If CustomPropertyListbox.Items.Count >= 1 Then
                RemoveButton.Enabled = True
                RemoveAllButton.Enabled = True
            End If
            CustomPropertyNameTextBox.Focus()
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.CUSTOMPROPMSG, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        RemoveItem()
    End Sub
    Private Sub CustomPropertyListbox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CustomPropertyListbox.KeyPress
        CustomPropertyListbox.Enabled = True
    End Sub
    Private Sub CustomPropertyNameTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CustomPropertyNameTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            AddItem()
        End If
    End Sub

    Private Sub RemoveAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        Dim DeleteConfirmResult As DialogResult
        ' Answering No leaves both the list and the shared array unchanged.
        DeleteConfirmResult = MessageBox.Show(My.Resources.CUSTOMATTRIBUTEDEL, My.Resources.CUSTOMPROPMSG, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If DeleteConfirmResult = System.Windows.Forms.DialogResult.Yes Then
            CustomPropertyListbox.Items.Clear()
            RemoveButton.Enabled = False
            RemoveAllButton.Enabled = False
            ' The array is cleared immediately, not just on close; FormClosing would also leave it
            ' Nothing for the empty list.
            MetadataHandler._inputProperties = Nothing
        End If
        CustomPropertyNameTextBox.Focus()
        CustomPropertyNameTextBox.SelectionStart = 0
    End Sub
   
End Class
