Imports System.Windows.Forms

Namespace Pelvera.XPlica.UIManagement
Public Class QuickPropertyFilterDialog

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        FieldCombo.Items.AddRange(New String() {My.Resources.Name, My.Resources.ColumnContent, My.Resources.FullPath, My.Resources.Metadata, My.Resources.Type})
        FieldCombo.SelectedIndex = 0

    End Sub

    Public ReadOnly Property FilterProperty() As Integer
        Get
            ' Index follows the item order added in New.
            Return FieldCombo.SelectedIndex
        End Get
    End Property

    Public ReadOnly Property FilterValue() As String
        Get
            Return txtValue.Text.Trim()
        End Get
    End Property

    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click
        ' Whitespace is trimmed as in FilterValue, then "*" and "!" are stripped from the ends, so "*!*" is rejected while "*a*" passes.
        If (String.IsNullOrEmpty(txtValue.Text.Trim().Trim({"*"c, "!"c}))) Then
            MessageBox.Show(My.Resources.InvalidPatternPleaseChoose, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' Closing happens only here, so the early return keeps the dialog open.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub
End Class
End Namespace
