Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkImportUserInfo
	Inherits WizardViews.WizardPageBase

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
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.SystemAccountOption = New System.Windows.Forms.RadioButton()
		Me.NoneUserOption = New System.Windows.Forms.RadioButton()
		Me.OriginalUserInfoOption = New System.Windows.Forms.RadioButton()
		Me.Label1 = New System.Windows.Forms.Label()
		CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Label4
		'
		Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label4.Location = New System.Drawing.Point(168, 139)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(406, 35)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "This is not recommended means you don't want to change user information in the de" & _
			"stination."
		'
		'Label3
		'
		Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label3.Location = New System.Drawing.Point(167, 79)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(406, 35)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "Set the user information to the system account."
		'
		'Label2
		'
		Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label2.Location = New System.Drawing.Point(167, 28)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(406, 26)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Replace the user information with source user information."
		'
		'SystemAccountOption
		'
		Me.SystemAccountOption.AutoSize = True
		Me.SystemAccountOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.SystemAccountOption.Location = New System.Drawing.Point(151, 58)
		Me.SystemAccountOption.Name = "SystemAccountOption"
		Me.SystemAccountOption.Size = New System.Drawing.Size(353, 17)
		Me.SystemAccountOption.TabIndex = 3
		Me.SystemAccountOption.Text = "Set system account as the user information for source user information."
		Me.SystemAccountOption.UseVisualStyleBackColor = True
		'
		'NoneUserOption
		'
		Me.NoneUserOption.AutoSize = True
		Me.NoneUserOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.NoneUserOption.Location = New System.Drawing.Point(151, 118)
		Me.NoneUserOption.Name = "NoneUserOption"
		Me.NoneUserOption.Size = New System.Drawing.Size(188, 17)
		Me.NoneUserOption.TabIndex = 5
		Me.NoneUserOption.Text = "Don't change the user information."
		Me.NoneUserOption.UseVisualStyleBackColor = True
		'
		'OriginalUserInfoOption
		'
		Me.OriginalUserInfoOption.AutoSize = True
		Me.OriginalUserInfoOption.Checked = True
		Me.OriginalUserInfoOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OriginalUserInfoOption.Location = New System.Drawing.Point(151, 7)
		Me.OriginalUserInfoOption.Name = "OriginalUserInfoOption"
		Me.OriginalUserInfoOption.Size = New System.Drawing.Size(188, 17)
		Me.OriginalUserInfoOption.TabIndex = 1
		Me.OriginalUserInfoOption.TabStop = True
		Me.OriginalUserInfoOption.Text = "Keep the source user information."
		Me.OriginalUserInfoOption.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.Location = New System.Drawing.Point(3, 7)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(136, 32)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "User Information"
		'
		'BulkImportUserInfo
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.SystemAccountOption)
		Me.Controls.Add(Me.NoneUserOption)
		Me.Controls.Add(Me.OriginalUserInfoOption)
		Me.Controls.Add(Me.Label1)
		Me.Description = "Choose how the user information should be imported."
		Me.Name = "BulkImportUserInfo"
		Me.Size = New System.Drawing.Size(630, 310)
		Me.Title = "User Information"
		CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents SystemAccountOption As System.Windows.Forms.RadioButton
	Friend WithEvents NoneUserOption As System.Windows.Forms.RadioButton
	Friend WithEvents OriginalUserInfoOption As System.Windows.Forms.RadioButton
	Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
