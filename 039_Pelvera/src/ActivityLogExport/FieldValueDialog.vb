#Region " Imports directives "
Imports ExportWizard
#End Region

Namespace ActivityLogExport

Public Class FieldValueDialog

#Region " Construction "

    ''' <summary>
    ''' Selecting index 0 here, with a DropDownList combo, keeps SelectedFieldIndex from ever being
    ''' -1 after construction.
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Initialize Form
        FieldCombo.Items.AddRange(New String() _
            {Strings2.GetFieldOption1(), Strings2.GetFieldOption2(), _
            Strings2.GetFieldOption3(), Strings2.GetFieldOption4(), Strings2.GetFieldOption5()})
        'Select the first field
        FieldCombo.SelectedIndex = 0
    End Sub

#End Region

#Region " Public methods "

    Public ReadOnly Property SelectedFieldIndex() As Integer
        Get
            Return FieldCombo.SelectedIndex
        End Get
    End Property

    Public ReadOnly Property EnteredValue() As String
        Get
            ' Only surrounding whitespace is removed; any '*' or '!' characters stay in the
            ' returned value.
            Return ValueTextBox.Text.Trim()
        End Get
    End Property

#End Region


#Region " Events "
    ''' <summary>
    ''' The emptiness check strips '*' and '!' from both ends, so a value such as "*!*" is rejected
    ''' as empty.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Check if the value field is empty.
        If String.IsNullOrEmpty(ValueTextBox.Text.Trim().Trim("*"c, "!"c)) Then
            ' The value field is empty, show error message.
            MessageBox.Show(Strings2.GetEmptyValueMessage(), Text, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' Returns the filter criteria values to the main form.
            DialogResult = DialogResult.OK
        End If

    End Sub

#End Region

End Class
End Namespace
