Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class WelcomeView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WelcomeView))
        Me.FileSystemFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DescriptionLabel.Location = New System.Drawing.Point(0, 0)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(582, 247)
        Me.DescriptionLabel.TabIndex = 3
        Me.DescriptionLabel.Text = resources.GetString("DescriptionLabel.Text")
        '
        'WelcomeView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Description = ""
        Me.Name = "WelcomeView"
        Me.Size = New System.Drawing.Size(582, 247)
        Me.Title = ""
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FileSystemFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents DescriptionLabel As System.Windows.Forms.Label
End Class
End Namespace
