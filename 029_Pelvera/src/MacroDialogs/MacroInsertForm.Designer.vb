Namespace MacroDialogs
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class MacroInsertForm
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
			Me.BannerLabel = New System.Windows.Forms.Label()
			Me.FieldListView = New System.Windows.Forms.ListView()
			Me.NameColumn = New System.Windows.Forms.ColumnHeader(LocalizedText.ә())
			Me.ValueColumn = New System.Windows.Forms.ColumnHeader()
			Me.InsertButton = New System.Windows.Forms.Button()
			Me.ResultTextBox = New System.Windows.Forms.TextBox()
			Me.DismissButton = New System.Windows.Forms.Button()
			Me.ConfirmButton = New System.Windows.Forms.Button()
			Me.ResultLabel = New System.Windows.Forms.Label()
			Me.SuspendLayout()
			'
			'BannerLabel
			'
			Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.BannerLabel.Location = New System.Drawing.Point(1, 3)
			Me.BannerLabel.Name = LocalizedText.Ө()
			Me.BannerLabel.Size = New System.Drawing.Size(391, 29)
			Me.BannerLabel.TabIndex = 4
			Me.BannerLabel.Text = LocalizedText.ө()
			'
			'FieldListView
			'
			Me.FieldListView.Alignment = System.Windows.Forms.ListViewAlignment.Default
			Me.FieldListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.FieldListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameColumn, Me.ValueColumn})
			Me.FieldListView.FullRowSelect = True
			Me.FieldListView.HideSelection = False
			Me.FieldListView.Location = New System.Drawing.Point(4, 35)
			Me.FieldListView.MultiSelect = False
			Me.FieldListView.Name = LocalizedText.kw()
			Me.FieldListView.Size = New System.Drawing.Size(390, 97)
			Me.FieldListView.Sorting = System.Windows.Forms.SortOrder.Ascending
			Me.FieldListView.TabIndex = 5
			Me.FieldListView.UseCompatibleStateImageBehavior = False
			Me.FieldListView.View = System.Windows.Forms.View.Details
			'
			'NameColumn
			'
			Me.NameColumn.Text = LocalizedText.kx()
			Me.NameColumn.Width = 189
			'
			'ValueColumn
			'
			Me.ValueColumn.Text = LocalizedText.ky()
			Me.ValueColumn.Width = 194
			'
			'InsertButton
			'
			Me.InsertButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.InsertButton.Enabled = False
			Me.InsertButton.Location = New System.Drawing.Point(319, 136)
			Me.InsertButton.Name = LocalizedText.kz()
			Me.InsertButton.Size = New System.Drawing.Size(75, 23)
			Me.InsertButton.TabIndex = 6
			Me.InsertButton.Text = LocalizedText.la()
			Me.InsertButton.UseVisualStyleBackColor = True
			'
			'ResultTextBox
			'
			Me.ResultTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.ResultTextBox.Location = New System.Drawing.Point(4, 178)
			Me.ResultTextBox.Name = LocalizedText.lb()
			Me.ResultTextBox.Size = New System.Drawing.Size(390, 21)
			Me.ResultTextBox.TabIndex = 1
			'
			'DismissButton
			'
			Me.DismissButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.DismissButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.DismissButton.Location = New System.Drawing.Point(319, 205)
			Me.DismissButton.Name = LocalizedText.lc()
			Me.DismissButton.Size = New System.Drawing.Size(75, 23)
			Me.DismissButton.TabIndex = 3
			Me.DismissButton.Text = LocalizedText.ў()
			Me.DismissButton.UseVisualStyleBackColor = True
			'
			'ConfirmButton
			'
			Me.ConfirmButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.ConfirmButton.Location = New System.Drawing.Point(238, 205)
			Me.ConfirmButton.Name = LocalizedText.ld()
			Me.ConfirmButton.Size = New System.Drawing.Size(75, 23)
			Me.ConfirmButton.TabIndex = 2
			Me.ConfirmButton.Text = LocalizedText.έ()
			Me.ConfirmButton.UseVisualStyleBackColor = True
			'
			'ResultLabel
			'
			Me.ResultLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.ResultLabel.Location = New System.Drawing.Point(1, 162)
			Me.ResultLabel.Name = LocalizedText.le()
			Me.ResultLabel.Size = New System.Drawing.Size(391, 13)
			Me.ResultLabel.TabIndex = 0
			Me.ResultLabel.Text = LocalizedText.lf()
			'
			'MacroInsertForm
			'
			Me.AcceptButton = Me.ConfirmButton
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
			Me.CancelButton = Me.DismissButton
			Me.ClientSize = New System.Drawing.Size(397, 245)
			Me.Controls.Add(Me.ResultLabel)
			Me.Controls.Add(Me.ConfirmButton)
			Me.Controls.Add(Me.DismissButton)
			Me.Controls.Add(Me.ResultTextBox)
			Me.Controls.Add(Me.InsertButton)
			Me.Controls.Add(Me.FieldListView)
			Me.Controls.Add(Me.BannerLabel)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Me.Font = New System.Drawing.Font(LocalizedText.δ(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.KeyPreview = True
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.MinimumSize = New System.Drawing.Size(405, 279)
			Me.Name = LocalizedText.ҳ()
			Me.ShowIcon = False
			Me.ShowInTaskbar = False
			Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
			Me.Text = LocalizedText.lg()
			Me.ResumeLayout(False)
			Me.PerformLayout()

		End Sub
		Friend WithEvents BannerLabel As System.Windows.Forms.Label
		Friend WithEvents FieldListView As System.Windows.Forms.ListView
		Friend WithEvents NameColumn As System.Windows.Forms.ColumnHeader
		Friend WithEvents InsertButton As System.Windows.Forms.Button
		Friend WithEvents ResultTextBox As System.Windows.Forms.TextBox
		Friend WithEvents DismissButton As System.Windows.Forms.Button
		Friend WithEvents ConfirmButton As System.Windows.Forms.Button
		Friend WithEvents ResultLabel As System.Windows.Forms.Label
		Friend WithEvents ValueColumn As System.Windows.Forms.ColumnHeader

	End Class


End Namespace
