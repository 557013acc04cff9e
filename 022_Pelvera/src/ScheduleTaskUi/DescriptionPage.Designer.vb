Imports App.MetadataPages

Namespace ScheduleTaskUi
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DescriptionPage
    Inherits WizardPageBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DescriptionPage))
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog
        Me.lblDescription = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDescription.Location = New System.Drawing.Point(0, 0)
        Me.lblDescription.Name = MessageText.DescriptionLabelName
        Me.lblDescription.Size = New System.Drawing.Size(582, 247)
        Me.lblDescription.TabIndex = 3
        Me.lblDescription.Text = resources.GetString(MessageText.DescriptionLabelTextKey)
        '
        'DescriptionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblDescription)
        Me.HeaderDescription = MessageText.DescriptionPageHeader
        Me.Name = MessageText.DescriptionPageName
        Me.Size = New System.Drawing.Size(582, 247)
        Me.Title = MessageText.DescriptionPageTitle
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents lblDescription As System.Windows.Forms.Label
End Class
End Namespace
