Namespace Pelvera.XPlica.UIManagement.Wizards.Views

	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class VersionSettingsView
		Inherits Global.Pelvera.Windows.Application.UI.FormView

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.IContainer

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerNonUserCode()> _
		Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
			Try
				If disposing Then
					If Not (components Is Nothing) Then
						components.Dispose()
					End If
				End If
			Finally
				MyBase.Dispose(disposing)
			End Try
		End Sub

		Friend WithEvents VersionEndTextBox As System.Windows.Forms.TextBox
		Friend WithEvents VersionEndLabel As System.Windows.Forms.Label
		Friend WithEvents VersionStartTextBox As System.Windows.Forms.TextBox

		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			Me.VersionEndTextBox = New System.Windows.Forms.TextBox()
			Me.VersionEndLabel = New System.Windows.Forms.Label()
			Me.VersionStartTextBox = New System.Windows.Forms.TextBox()
			Me.VersionRangeOption = New System.Windows.Forms.RadioButton()
			Me.LatestVersionOption = New System.Windows.Forms.RadioButton()
			Me.AllVersionsOption = New System.Windows.Forms.RadioButton()
			Me.NewVersionOption = New System.Windows.Forms.RadioButton()
			Me.RangePanel = New System.Windows.Forms.Panel()
			Me.VersionRangeLastDaysOption = New System.Windows.Forms.RadioButton()
			Me.VersionRangeLastOption = New System.Windows.Forms.RadioButton()
			Me.VersionRangeNoOption = New System.Windows.Forms.RadioButton()
			Me.VersionRangeLastDaysPanel = New System.Windows.Forms.Panel()
			Me.VersionRangeNDayTextBox = New System.Windows.Forms.TextBox()
			Me.Label4 = New System.Windows.Forms.Label()
			Me.VersionRangeLastPanel = New System.Windows.Forms.Panel()
			Me.VersionRangeNTextBox = New System.Windows.Forms.TextBox()
			Me.Label2 = New System.Windows.Forms.Label()
			Me.VersionRangeNoPanel = New System.Windows.Forms.Panel()
			Me.Label1 = New System.Windows.Forms.Label()
			CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
			Me.RangePanel.SuspendLayout()
			Me.VersionRangeLastDaysPanel.SuspendLayout()
			Me.VersionRangeLastPanel.SuspendLayout()
			Me.VersionRangeNoPanel.SuspendLayout()
			Me.SuspendLayout()
			'
			'VersionEndTextBox
			'
			Me.VersionEndTextBox.Location = New System.Drawing.Point(156, 1)
			Me.VersionEndTextBox.Name = "VersionEndTextBox"
			Me.VersionEndTextBox.Size = New System.Drawing.Size(60, 20)
			Me.VersionEndTextBox.TabIndex = 2
			'
			'VersionEndLabel
			'
			Me.VersionEndLabel.AutoSize = True
			Me.VersionEndLabel.Location = New System.Drawing.Point(83, 5)
			Me.VersionEndLabel.Name = "VersionEndLabel"
			Me.VersionEndLabel.Size = New System.Drawing.Size(66, 13)
			Me.VersionEndLabel.TabIndex = 1
			Me.VersionEndLabel.Text = "and Version"
			'
			'VersionStartTextBox
			'
			Me.VersionStartTextBox.Location = New System.Drawing.Point(3, 1)
			Me.VersionStartTextBox.Name = "VersionStartTextBox"
			Me.VersionStartTextBox.Size = New System.Drawing.Size(60, 20)
			Me.VersionStartTextBox.TabIndex = 0
			'
			'VersionRangeOption
			'
			Me.VersionRangeOption.AutoSize = True
			Me.VersionRangeOption.Location = New System.Drawing.Point(120, 38)
			Me.VersionRangeOption.Name = "VersionRangeOption"
			Me.VersionRangeOption.Size = New System.Drawing.Size(119, 17)
			Me.VersionRangeOption.TabIndex = 3
			Me.VersionRangeOption.Text = "Version Range:"
			Me.VersionRangeOption.UseVisualStyleBackColor = True
			'
			'LatestVersionOption
			'
			Me.LatestVersionOption.AutoSize = True
			Me.LatestVersionOption.Checked = True
			Me.LatestVersionOption.Location = New System.Drawing.Point(120, 5)
			Me.LatestVersionOption.Name = "LatestVersionOption"
			Me.LatestVersionOption.Size = New System.Drawing.Size(147, 17)
			Me.LatestVersionOption.TabIndex = 1
			Me.LatestVersionOption.TabStop = True
			Me.LatestVersionOption.Text = "Latest Version Only"
			Me.LatestVersionOption.UseVisualStyleBackColor = True
			'
			'AllVersionsOption
			'
			Me.AllVersionsOption.AutoSize = True
			Me.AllVersionsOption.Location = New System.Drawing.Point(120, 177)
			Me.AllVersionsOption.Name = "AllVersionsOption"
			Me.AllVersionsOption.Size = New System.Drawing.Size(167, 17)
			Me.AllVersionsOption.TabIndex = 5
			Me.AllVersionsOption.Text = "All Versions of the item"
			Me.AllVersionsOption.UseVisualStyleBackColor = True
			'
			'NewVersionOption
			'
			Me.NewVersionOption.AutoSize = True
			Me.NewVersionOption.Location = New System.Drawing.Point(120, 212)
			Me.NewVersionOption.Name = "NewVersionOption"
			Me.NewVersionOption.Size = New System.Drawing.Size(299, 17)
			Me.NewVersionOption.TabIndex = 2
			Me.NewVersionOption.Text = "If version of Item is newer than previously cached version"
			Me.NewVersionOption.UseVisualStyleBackColor = True
			Me.NewVersionOption.Visible = False
			'
			'RangePanel
			'
			Me.RangePanel.Controls.Add(Me.VersionRangeLastDaysOption)
			Me.RangePanel.Controls.Add(Me.VersionRangeLastOption)
			Me.RangePanel.Controls.Add(Me.VersionRangeNoOption)
			Me.RangePanel.Controls.Add(Me.VersionRangeLastDaysPanel)
			Me.RangePanel.Controls.Add(Me.VersionRangeLastPanel)
			Me.RangePanel.Controls.Add(Me.VersionRangeNoPanel)
			Me.RangePanel.Enabled = False
			Me.RangePanel.Location = New System.Drawing.Point(154, 69)
			Me.RangePanel.Name = "RangePanel"
			Me.RangePanel.Size = New System.Drawing.Size(411, 92)
			Me.RangePanel.TabIndex = 4
			'
			'VersionRangeLastDaysOption
			'
			Me.VersionRangeLastDaysOption.AutoSize = True
			Me.VersionRangeLastDaysOption.Location = New System.Drawing.Point(3, 66)
			Me.VersionRangeLastDaysOption.Name = "VersionRangeLastDaysOption"
			Me.VersionRangeLastDaysOption.Size = New System.Drawing.Size(152, 17)
			Me.VersionRangeLastDaysOption.TabIndex = 4
			Me.VersionRangeLastDaysOption.Text = "Versions for the last N days"
			Me.VersionRangeLastDaysOption.UseVisualStyleBackColor = True
			'
			'VersionRangeLastOption
			'
			Me.VersionRangeLastOption.AutoSize = True
			Me.VersionRangeLastOption.Location = New System.Drawing.Point(3, 35)
			Me.VersionRangeLastOption.Name = "VersionRangeLastOption"
			Me.VersionRangeLastOption.Size = New System.Drawing.Size(45, 17)
			Me.VersionRangeLastOption.TabIndex = 2
			Me.VersionRangeLastOption.Text = "Last"
			Me.VersionRangeLastOption.UseVisualStyleBackColor = True
			'
			'VersionRangeNoOption
			'
			Me.VersionRangeNoOption.AutoSize = True
			Me.VersionRangeNoOption.Checked = True
			Me.VersionRangeNoOption.Location = New System.Drawing.Point(3, 4)
			Me.VersionRangeNoOption.Name = "VersionRangeNoOption"
			Me.VersionRangeNoOption.Size = New System.Drawing.Size(87, 17)
			Me.VersionRangeNoOption.TabIndex = 0
			Me.VersionRangeNoOption.TabStop = True
			Me.VersionRangeNoOption.Text = "Version No"
			Me.VersionRangeNoOption.UseVisualStyleBackColor = True
			'
			'VersionRangeLastDaysPanel
			'
			Me.VersionRangeLastDaysPanel.Controls.Add(Me.VersionRangeNDayTextBox)
			Me.VersionRangeLastDaysPanel.Controls.Add(Me.Label4)
			Me.VersionRangeLastDaysPanel.Enabled = False
			Me.VersionRangeLastDaysPanel.Location = New System.Drawing.Point(164, 66)
			Me.VersionRangeLastDaysPanel.Name = "VersionRangeLastDaysPanel"
			Me.VersionRangeLastDaysPanel.Size = New System.Drawing.Size(113, 23)
			Me.VersionRangeLastDaysPanel.TabIndex = 5
			'
			'VersionRangeNDayTextBox
			'
			Me.VersionRangeNDayTextBox.Location = New System.Drawing.Point(3, 0)
			Me.VersionRangeNDayTextBox.Name = "VersionRangeNDayTextBox"
			Me.VersionRangeNDayTextBox.Size = New System.Drawing.Size(60, 20)
			Me.VersionRangeNDayTextBox.TabIndex = 0
			'
			'Label4
			'
			Me.Label4.AutoSize = True
			Me.Label4.Location = New System.Drawing.Point(65, 3)
			Me.Label4.Name = "Label4"
			Me.Label4.Size = New System.Drawing.Size(29, 13)
			Me.Label4.TabIndex = 1
			Me.Label4.Text = "Days"
			'
			'VersionRangeLastPanel
			'
			Me.VersionRangeLastPanel.Controls.Add(Me.VersionRangeNTextBox)
			Me.VersionRangeLastPanel.Controls.Add(Me.Label2)
			Me.VersionRangeLastPanel.Enabled = False
			Me.VersionRangeLastPanel.Location = New System.Drawing.Point(164, 33)
			Me.VersionRangeLastPanel.Name = "VersionRangeLastPanel"
			Me.VersionRangeLastPanel.Size = New System.Drawing.Size(191, 23)
			Me.VersionRangeLastPanel.TabIndex = 3
			'
			'VersionRangeNTextBox
			'
			Me.VersionRangeNTextBox.Location = New System.Drawing.Point(3, 0)
			Me.VersionRangeNTextBox.Name = "VersionRangeNTextBox"
			Me.VersionRangeNTextBox.Size = New System.Drawing.Size(60, 20)
			Me.VersionRangeNTextBox.TabIndex = 0
			'
			'Label2
			'
			Me.Label2.AutoSize = True
			Me.Label2.Location = New System.Drawing.Point(65, 3)
			Me.Label2.Name = "Label2"
			Me.Label2.Size = New System.Drawing.Size(46, 13)
			Me.Label2.TabIndex = 1
			Me.Label2.Text = "Versions"
			'
			'VersionRangeNoPanel
			'
			Me.VersionRangeNoPanel.Controls.Add(Me.VersionStartTextBox)
			Me.VersionRangeNoPanel.Controls.Add(Me.VersionEndLabel)
			Me.VersionRangeNoPanel.Controls.Add(Me.VersionEndTextBox)
			Me.VersionRangeNoPanel.Location = New System.Drawing.Point(164, 3)
			Me.VersionRangeNoPanel.Name = "VersionRangeNoPanel"
			Me.VersionRangeNoPanel.Size = New System.Drawing.Size(232, 24)
			Me.VersionRangeNoPanel.TabIndex = 1
			'
			'Label1
			'
			Me.Label1.AutoSize = True
			Me.Label1.Location = New System.Drawing.Point(3, 5)
			Me.Label1.Name = "Label1"
			Me.Label1.Size = New System.Drawing.Size(84, 13)
			Me.Label1.TabIndex = 0
			Me.Label1.Text = "Versions to check"
			'
			'VersionSettingsView
			'
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.Controls.Add(Me.RangePanel)
			Me.Controls.Add(Me.NewVersionOption)
			Me.Controls.Add(Me.VersionRangeOption)
			Me.Controls.Add(Me.LatestVersionOption)
			Me.Controls.Add(Me.AllVersionsOption)
			Me.Controls.Add(Me.Label1)
			Me.Description = "Specify versions to be considered while checking in"
			Me.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			Me.Name = "VersionSettingsView"
			Me.Size = New System.Drawing.Size(582, 247)
			Me.Title = "Versions"
			CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
			Me.RangePanel.ResumeLayout(False)
			Me.RangePanel.PerformLayout()
			Me.VersionRangeLastDaysPanel.ResumeLayout(False)
			Me.VersionRangeLastDaysPanel.PerformLayout()
			Me.VersionRangeLastPanel.ResumeLayout(False)
			Me.VersionRangeLastPanel.PerformLayout()
			Me.VersionRangeNoPanel.ResumeLayout(False)
			Me.VersionRangeNoPanel.PerformLayout()
			Me.ResumeLayout(False)
			Me.PerformLayout()

		End Sub

		Friend WithEvents VersionRangeOption As System.Windows.Forms.RadioButton
		Friend WithEvents LatestVersionOption As System.Windows.Forms.RadioButton
		Friend WithEvents AllVersionsOption As System.Windows.Forms.RadioButton
		Friend WithEvents NewVersionOption As System.Windows.Forms.RadioButton
		Friend WithEvents RangePanel As System.Windows.Forms.Panel
		Friend WithEvents VersionRangeLastDaysPanel As System.Windows.Forms.Panel
		Friend WithEvents VersionRangeNDayTextBox As System.Windows.Forms.TextBox
		Friend WithEvents Label4 As System.Windows.Forms.Label
		Friend WithEvents VersionRangeLastPanel As System.Windows.Forms.Panel
		Friend WithEvents VersionRangeNTextBox As System.Windows.Forms.TextBox
		Friend WithEvents Label2 As System.Windows.Forms.Label
		Friend WithEvents VersionRangeNoPanel As System.Windows.Forms.Panel
		Friend WithEvents VersionRangeLastDaysOption As System.Windows.Forms.RadioButton
		Friend WithEvents VersionRangeLastOption As System.Windows.Forms.RadioButton
		Friend WithEvents VersionRangeNoOption As System.Windows.Forms.RadioButton
		Friend WithEvents Label1 As System.Windows.Forms.Label

	End Class
End Namespace
