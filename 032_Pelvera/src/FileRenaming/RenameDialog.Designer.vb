Imports SharePointDefinition

Namespace FileRenaming
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RenameDialog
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
        Me.components = New System.ComponentModel.Container()
        Me.ErrorMessageLabel = New System.Windows.Forms.Label()
        Me.RetryButton = New System.Windows.Forms.Button()
        Me.RenameButton = New System.Windows.Forms.Button()
        Me.RenamePanel = New System.Windows.Forms.Panel()
        Me.AbortButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.FileExtensionTextBox = New System.Windows.Forms.TextBox()
        Me.FileNameTextBox = New System.Windows.Forms.TextBox()
        Me.RenameLabel = New System.Windows.Forms.Label()
        Me.FileNameErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.RetryPicture = New System.Windows.Forms.PictureBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.RenamePanel.SuspendLayout()
        CType(Me.FileNameErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RetryPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorMessageLabel
        '
        Me.ErrorMessageLabel.Location = New System.Drawing.Point(68, 9)
        Me.ErrorMessageLabel.Name = ResourceStrings.fho()
        Me.ErrorMessageLabel.Size = New System.Drawing.Size(345, 50)
        Me.ErrorMessageLabel.TabIndex = 0
        Me.ErrorMessageLabel.Text = ResourceStrings.fho()
        '
        'RetryButton
        '
        Me.RetryButton.Location = New System.Drawing.Point(248, 116)
        Me.RetryButton.Name = ResourceStrings.fhp()
        Me.RetryButton.Size = New System.Drawing.Size(75, 23)
        Me.RetryButton.TabIndex = 1
        Me.RetryButton.Text = ResourceStrings.eax()
        Me.RetryButton.UseVisualStyleBackColor = True
        '
        'RenameButton
        '
        Me.RenameButton.Location = New System.Drawing.Point(329, 116)
        Me.RenameButton.Name = ResourceStrings.fhq()
        Me.RenameButton.Size = New System.Drawing.Size(75, 23)
        Me.RenameButton.TabIndex = 2
        Me.RenameButton.Text = ResourceStrings.fhr()
        Me.RenameButton.UseVisualStyleBackColor = True
        '
        'RenamePanel
        '
        Me.RenamePanel.Controls.Add(Me.AbortButton)
        Me.RenamePanel.Controls.Add(Me.OkButton)
        Me.RenamePanel.Controls.Add(Me.FileExtensionTextBox)
        Me.RenamePanel.Controls.Add(Me.FileNameTextBox)
        Me.RenamePanel.Controls.Add(Me.RenameLabel)
        Me.RenamePanel.Location = New System.Drawing.Point(48, 145)
        Me.RenamePanel.Name = ResourceStrings.fhs()
        Me.RenamePanel.Size = New System.Drawing.Size(356, 54)
        Me.RenamePanel.TabIndex = 3
        '
        'AbortButton
        '
        Me.AbortButton.Location = New System.Drawing.Point(281, 29)
        Me.AbortButton.Name = ResourceStrings.fht()
        Me.AbortButton.Size = New System.Drawing.Size(75, 23)
        Me.AbortButton.TabIndex = 4
        Me.AbortButton.Text = ResourceStrings.fhu()
        Me.AbortButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(200, 29)
        Me.OkButton.Name = ResourceStrings.fhv()
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = ResourceStrings.fhw()
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'FileExtensionTextBox
        '
        Me.FileExtensionTextBox.Location = New System.Drawing.Point(318, 3)
        Me.FileExtensionTextBox.Name = ResourceStrings.fhx()
        Me.FileExtensionTextBox.ReadOnly = True
        Me.FileExtensionTextBox.Size = New System.Drawing.Size(35, 20)
        Me.FileExtensionTextBox.TabIndex = 2
        Me.FileExtensionTextBox.Text = ResourceStrings.fhy()
        '
        'FileNameTextBox
        '
        Me.FileNameTextBox.Location = New System.Drawing.Point(126, 3)
        Me.FileNameTextBox.Name = ResourceStrings.fhz()
        Me.FileNameTextBox.Size = New System.Drawing.Size(189, 20)
        Me.FileNameTextBox.TabIndex = 1
        '
        'RenameLabel
        '
        Me.RenameLabel.AutoSize = True
        Me.RenameLabel.Location = New System.Drawing.Point(20, 6)
        Me.RenameLabel.Name = ResourceStrings.fia()
        Me.RenameLabel.Size = New System.Drawing.Size(100, 13)
        Me.RenameLabel.TabIndex = 0
        Me.RenameLabel.Text = ResourceStrings.fib()
        '
        'FileNameErrorProvider
        '
        Me.FileNameErrorProvider.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.FileNameErrorProvider.ContainerControl = Me
        '
        'RetryPicture
        '
        Me.RetryPicture.Location = New System.Drawing.Point(15, 9)
        Me.RetryPicture.Name = ResourceStrings.fic()
        Me.RetryPicture.Size = New System.Drawing.Size(47, 50)
        Me.RetryPicture.TabIndex = 4
        Me.RetryPicture.TabStop = False
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(68, 73)
        Me.DescriptionLabel.Name = ResourceStrings.fid()
        Me.DescriptionLabel.Size = New System.Drawing.Size(345, 40)
        Me.DescriptionLabel.TabIndex = 5
        Me.DescriptionLabel.Text = ResourceStrings.fie()
        '
        'RenameDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(416, 205)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.RetryPicture)
        Me.Controls.Add(Me.RenamePanel)
        Me.Controls.Add(Me.RenameButton)
        Me.Controls.Add(Me.RetryButton)
        Me.Controls.Add(Me.ErrorMessageLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ResourceStrings.fif()
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ResourceStrings.fig()
        Me.RenamePanel.ResumeLayout(False)
        Me.RenamePanel.PerformLayout()
        CType(Me.FileNameErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RetryPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents RetryButton As System.Windows.Forms.Button
    Friend WithEvents RenameButton As System.Windows.Forms.Button
    Friend WithEvents RenamePanel As System.Windows.Forms.Panel
    Friend WithEvents FileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RenameLabel As System.Windows.Forms.Label
    Friend WithEvents FileNameErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents FileExtensionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AbortButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents RetryPicture As System.Windows.Forms.PictureBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
End Class
End Namespace
