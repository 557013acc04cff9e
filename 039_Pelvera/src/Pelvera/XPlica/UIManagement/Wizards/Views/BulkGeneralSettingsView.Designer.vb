Imports System.ComponentModel
Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BulkGeneralSettingsView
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
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(BulkGeneralSettingsView))
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ExcludeDependenciesOption = New System.Windows.Forms.CheckBox()
        Me.excludeLabel = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblWithoutContent = New System.Windows.Forms.Label()
        Me.lblMigrateAllDescriptions = New System.Windows.Forms.Label()
        Me.MigrateAllOption = New System.Windows.Forms.RadioButton()
        Me.MigrateContentOption = New System.Windows.Forms.RadioButton()
        Me.MigrateNoneOption = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(-15, -15)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(81, 17)
        Me.CheckBox1.TabIndex = 6
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'ExcludeDependenciesOption
        '
        Me.ExcludeDependenciesOption.AutoSize = True
        Me.ExcludeDependenciesOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExcludeDependenciesOption.Location = New System.Drawing.Point(5, 272)
        Me.ExcludeDependenciesOption.Name = "ExcludeDependenciesOption"
        Me.ExcludeDependenciesOption.Size = New System.Drawing.Size(136, 17)
        Me.ExcludeDependenciesOption.TabIndex = 7
        Me.ExcludeDependenciesOption.Text = ""
        Me.ExcludeDependenciesOption.UseVisualStyleBackColor = True
        Me.ExcludeDependenciesOption.Visible = False
        '
        'excludeLabel
        '
        Me.excludeLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.excludeLabel.Location = New System.Drawing.Point(21, 292)
        Me.excludeLabel.Name = "excludeLabel"
        Me.excludeLabel.Size = New System.Drawing.Size(592, 44)
        Me.excludeLabel.TabIndex = 8
        Me.excludeLabel.Text = resources.GetString("excludeLabel.Text")
        Me.excludeLabel.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(131, 154)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(419, 43)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = ""
        '
        'lblWithoutContent
        '
        Me.lblWithoutContent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWithoutContent.Location = New System.Drawing.Point(131, 84)
        Me.lblWithoutContent.Name = "lblWithoutContent"
        Me.lblWithoutContent.Size = New System.Drawing.Size(419, 40)
        Me.lblWithoutContent.TabIndex = 4
        Me.lblWithoutContent.Text = resources.GetString("lblWithoutContent.Text")
        '
        'lblMigrateAllDescriptions
        '
        Me.lblMigrateAllDescriptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMigrateAllDescriptions.Location = New System.Drawing.Point(131, 24)
        Me.lblMigrateAllDescriptions.Name = "lblMigrateAllDescriptions"
        Me.lblMigrateAllDescriptions.Size = New System.Drawing.Size(419, 37)
        Me.lblMigrateAllDescriptions.TabIndex = 2
        Me.lblMigrateAllDescriptions.Text = ""
        '
        'MigrateAllOption
        '
        Me.MigrateAllOption.AutoSize = True
        Me.MigrateAllOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MigrateAllOption.Location = New System.Drawing.Point(113, 4)
        Me.MigrateAllOption.Name = "MigrateAllOption"
        Me.MigrateAllOption.Size = New System.Drawing.Size(207, 17)
        Me.MigrateAllOption.TabIndex = 1
        Me.MigrateAllOption.TabStop = True
        Me.MigrateAllOption.Text = ""
        Me.MigrateAllOption.UseVisualStyleBackColor = True
        '
        'MigrateContentOption
        '
        Me.MigrateContentOption.AutoSize = True
        Me.MigrateContentOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MigrateContentOption.Location = New System.Drawing.Point(113, 134)
        Me.MigrateContentOption.Name = "MigrateContentOption"
        Me.MigrateContentOption.Size = New System.Drawing.Size(223, 17)
        Me.MigrateContentOption.TabIndex = 5
        Me.MigrateContentOption.TabStop = True
        Me.MigrateContentOption.Text = ""
        Me.MigrateContentOption.UseVisualStyleBackColor = True
        '
        'MigrateNoneOption
        '
        Me.MigrateNoneOption.AutoSize = True
        Me.MigrateNoneOption.Cursor = System.Windows.Forms.Cursors.Default
        Me.MigrateNoneOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MigrateNoneOption.Location = New System.Drawing.Point(113, 64)
        Me.MigrateNoneOption.Name = "MigrateNoneOption"
        Me.MigrateNoneOption.Size = New System.Drawing.Size(353, 17)
        Me.MigrateNoneOption.TabIndex = 3
        Me.MigrateNoneOption.TabStop = True
        Me.MigrateNoneOption.Text = ""
        Me.MigrateNoneOption.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(2, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = ""
        '
        'BulkGeneralSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblWithoutContent)
        Me.Controls.Add(Me.lblMigrateAllDescriptions)
        Me.Controls.Add(Me.MigrateAllOption)
        Me.Controls.Add(Me.MigrateContentOption)
        Me.Controls.Add(Me.MigrateNoneOption)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.excludeLabel)
        Me.Controls.Add(Me.ExcludeDependenciesOption)
        Me.Controls.Add(Me.CheckBox1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Description = ""
        Me.Name = "BulkGeneralSettingsView"
        Me.Size = New System.Drawing.Size(636, 340)
        Me.Title = ""
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents ExcludeDependenciesOption As CheckBox
    Friend WithEvents excludeLabel As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents lblWithoutContent As Label
    Friend WithEvents lblMigrateAllDescriptions As Label
    Friend WithEvents MigrateAllOption As RadioButton
    Friend WithEvents MigrateContentOption As RadioButton
    Friend WithEvents MigrateNoneOption As RadioButton
    Friend WithEvents Label3 As Label
End Class
End Namespace
