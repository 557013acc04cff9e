Namespace Pelvera.Windows.Application.UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class MacroBuilderDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MacroBuilderDialog))
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.MacrotionaryView = New System.Windows.Forms.ListView
        Me.Macro = New System.Windows.Forms.ColumnHeader
        Me.Value = New System.Windows.Forms.ColumnHeader
        Me.InsertButton = New System.Windows.Forms.Button
        Me.ResultTextBox = New System.Windows.Forms.TextBox
        Me.ActionCancelButton = New System.Windows.Forms.Button
        Me.OKButton = New System.Windows.Forms.Button
        Me.ResultLabel = New System.Windows.Forms.Label
        Me.lblNote = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        resources.ApplyResources(Me.BannerLabel, "BannerLabel")
        Me.BannerLabel.Name = "BannerLabel"
        '
        'MacrotionaryView
        '
        resources.ApplyResources(Me.MacrotionaryView, "MacrotionaryView")
        Me.MacrotionaryView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Macro, Me.Value})
        Me.MacrotionaryView.FullRowSelect = True
        Me.MacrotionaryView.HideSelection = False
        Me.MacrotionaryView.MultiSelect = False
        Me.MacrotionaryView.Name = "MacrotionaryView"
        Me.MacrotionaryView.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.MacrotionaryView.UseCompatibleStateImageBehavior = False
        Me.MacrotionaryView.View = System.Windows.Forms.View.Details
        '
        'Macro
        '
        resources.ApplyResources(Me.Macro, "Macro")
        '
        'Value
        '
        resources.ApplyResources(Me.Value, "Value")
        '
        'InsertButton
        '
        resources.ApplyResources(Me.InsertButton, "InsertButton")
        Me.InsertButton.Name = "InsertButton"
        Me.InsertButton.UseVisualStyleBackColor = True
        '
        'ResultTextBox
        '
        resources.ApplyResources(Me.ResultTextBox, "ResultTextBox")
        Me.ResultTextBox.Name = "ResultTextBox"
        '
        'ActionCancelButton
        '
        resources.ApplyResources(Me.ActionCancelButton, "ActionCancelButton")
        Me.ActionCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ActionCancelButton.Name = "ActionCancelButton"
        Me.ActionCancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        resources.ApplyResources(Me.OKButton, "OKButton")
        Me.OKButton.Name = "OKButton"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'ResultLabel
        '
        resources.ApplyResources(Me.ResultLabel, "ResultLabel")
        Me.ResultLabel.Name = "ResultLabel"
        '
        'lblNote
        '
        resources.ApplyResources(Me.lblNote, "lblNote")
        Me.lblNote.Name = "lblNote"
        '
        'MacroBuilderDialog
        '
        Me.AcceptButton = Me.OKButton
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.CancelButton = Me.ActionCancelButton
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.ResultLabel)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.ActionCancelButton)
        Me.Controls.Add(Me.ResultTextBox)
        Me.Controls.Add(Me.InsertButton)
        Me.Controls.Add(Me.MacrotionaryView)
        Me.Controls.Add(Me.BannerLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MacroBuilderDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents MacrotionaryView As System.Windows.Forms.ListView
    Friend WithEvents Macro As System.Windows.Forms.ColumnHeader
    Friend WithEvents InsertButton As System.Windows.Forms.Button
    Friend WithEvents ResultTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ActionCancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents ResultLabel As System.Windows.Forms.Label
    Friend WithEvents Value As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblNote As System.Windows.Forms.Label
End Class
End Namespace
