Namespace ActivityExport
''' <summary>
''' File Export report property selection dialog
''' </summary>
Public Class DuplicateOptionsForm

    ''' <summary>
    ''' list of selected properties
    ''' </summary>
    Public Property SelectedProperties As New List(Of String)

    ''' <summary>
    ''' True when values should come from file properties, False when taken from existing metadata.
    ''' </summary>
    Public Property AllowOverwrite As Boolean

    ''' <summary>
    ''' checking the all the property checkbox list and check the header
    ''' </summary>
    Private Sub FilePropertiesSelectAllCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilePropertiesSelectAllCheckBox.CheckedChanged
        SetValuesForFileProperties(FilePropertiesSelectAllCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' checking the all the list box items from first listbox
    ''' </summary>
    ''' <param name="value">true/false</param>
    Private Sub SetValuesForFileProperties(ByVal value As Boolean)
        ' Unticking the header also clears every item, including ones ticked one by one.
        For counter As Integer = 0 To ColumnsListBox1.Items.Count - 1
            ColumnsListBox1.SetItemChecked(counter, value)
        Next
    End Sub

    ''' <summary>
    ''' checking the all the list box items from second listbox
    ''' </summary>
    ''' <param name="value">true/false</param>
    Private Sub SetValuesForFileAdvancedProperties(ByVal value As Boolean)
        For counter As Integer = 0 To ColumnsListBox2.Items.Count - 1
            ColumnsListBox2.SetItemChecked(counter, value)
        Next
    End Sub

    Private Sub FileAdvancedPropertiesSelectAllCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles FileAdvancedPropertiesSelectAllCheckBox.CheckedChanged
        SetValuesForFileAdvancedProperties(FileAdvancedPropertiesSelectAllCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Runs before the dialog closes with OK. Checked names are appended to any already in the
    ''' list: file properties first, then advanced ones in the list box's sorted order.
    ''' </summary>
    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        For Each fileProperty As String In ColumnsListBox1.CheckedItems
            Me.SelectedProperties.Add(fileProperty)
        Next

        For Each fileAdvancedProperty As String In ColumnsListBox2.CheckedItems
            Me.SelectedProperties.Add(fileAdvancedProperty)
        Next
    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler. The designer checks the file-properties button, so
    ''' the default is True.
    ''' </summary>
    Private Sub UseFilePropertiesRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles UseFilePropertiesRadioButton.CheckedChanged, UseMetadataRadioButton.CheckedChanged
        Me.AllowOverwrite = UseFilePropertiesRadioButton.Checked
    End Sub
End Class
End Namespace
