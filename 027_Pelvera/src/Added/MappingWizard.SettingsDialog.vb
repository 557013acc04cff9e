' MappingWizard.SettingsDialog: the mapping window's content pane view settings (MappingWizardForm.OpenSettingsDialog,
' "Set contentpane view"), a screen in no file of the first commit, written in its plainest form from its one caller:
' it sets how the mapping list (ItemsToMapListView) shows its rows.
Namespace MappingWizard

    Public Class SettingsDialog
        Inherits Form

        Private ReadOnly owner As MappingWizardForm
        Private ReadOnly viewList As New ComboBox()
        Private ReadOnly okButton As New Button()
        Private ReadOnly cancelButtonControl As New Button()

        Public Sub New(ByVal owner As MappingWizardForm)
            Me.owner = owner
            viewList.DropDownStyle = ComboBoxStyle.DropDownList
            viewList.Items.AddRange(New Object() {View.Details, View.List, View.SmallIcon, View.LargeIcon, View.Tile})
            viewList.SelectedItem = owner.ItemsToMapListView.View
            viewList.SetBounds(12, 12, 200, 21)
            okButton.Text = "OK"
            okButton.DialogResult = DialogResult.OK
            okButton.SetBounds(56, 48, 75, 23)
            cancelButtonControl.Text = "Cancel"
            cancelButtonControl.DialogResult = DialogResult.Cancel
            cancelButtonControl.SetBounds(137, 48, 75, 23)
            Controls.AddRange(New Control() {viewList, okButton, cancelButtonControl})
            AcceptButton = okButton
            CancelButton = cancelButtonControl
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            ClientSize = New Size(224, 83)
            AddHandler okButton.Click, AddressOf ApplyView
        End Sub

        Private Sub ApplyView(ByVal sender As Object, ByVal e As EventArgs)
            owner.ItemsToMapListView.View = CType(viewList.SelectedItem, View)
        End Sub

    End Class

End Namespace
