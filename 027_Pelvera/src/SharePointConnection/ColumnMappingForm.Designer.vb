Imports System.ComponentModel
Imports TaskWizard

Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnMappingForm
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
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.CloseButton = New System.Windows.Forms.Button
        Me.BrowseSharePointButton = New System.Windows.Forms.Button
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SharePointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MetadataFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RtxtSharePointColumns = New System.Windows.Forms.RichTextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.RtxtMetadataColumns = New System.Windows.Forms.RichTextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.BrowseMetadatabutton = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.ActionPanel.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 294)
        Me.ActionPanel.Name = UiText.ColumnManager
        Me.ActionPanel.Size = New System.Drawing.Size(402, 36)
        Me.ActionPanel.TabIndex = 3
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CloseButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CloseButton.Location = New System.Drawing.Point(320, 8)
        Me.CloseButton.Name = UiText.CloseButton
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 2
        Me.CloseButton.Text = UiText.Close
        '
        'BrowseSharePointButton
        '
        Me.BrowseSharePointButton.Location = New System.Drawing.Point(323, 60)
        Me.BrowseSharePointButton.Name = UiText.BrowseSharePointButton
        Me.BrowseSharePointButton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseSharePointButton.TabIndex = 8
        Me.BrowseSharePointButton.Text = UiText.Browse
        Me.BrowseSharePointButton.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SharePointToolStripMenuItem, Me.MetadataFileToolStripMenuItem})
        Me.ContextMenuStrip1.Name = UiText.ContextMenuStrip1
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(194, 48)
        '
        'SharePointToolStripMenuItem
        '
        Me.SharePointToolStripMenuItem.Name = UiText.SharePointToolStripMenuItem
        Me.SharePointToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.SharePointToolStripMenuItem.Text = UiText.SharePoint
        '
        'MetadataFileToolStripMenuItem
        '
        Me.MetadataFileToolStripMenuItem.Name = UiText.MetadataFileToolStripMenuItem
        Me.MetadataFileToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.MetadataFileToolStripMenuItem.Text = UiText.MetadataFile
        '
        'RtxtSharePointColumns
        '
        Me.RtxtSharePointColumns.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RtxtSharePointColumns.Location = New System.Drawing.Point(12, 60)
        Me.RtxtSharePointColumns.Name = UiText.RtxtSharePointColumns
        Me.RtxtSharePointColumns.Size = New System.Drawing.Size(305, 99)
        Me.RtxtSharePointColumns.TabIndex = 9
        Me.RtxtSharePointColumns.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 44)
        Me.Label1.Name = UiText.Label1
        Me.Label1.Size = New System.Drawing.Size(120, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = UiText.SharePoint
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 173)
        Me.Label2.Name = UiText.Label2
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = UiText.Metadata
        '
        'RtxtMetadataColumns
        '
        Me.RtxtMetadataColumns.Location = New System.Drawing.Point(12, 189)
        Me.RtxtMetadataColumns.Name = UiText.RtxtMetadataColumns
        Me.RtxtMetadataColumns.Size = New System.Drawing.Size(305, 99)
        Me.RtxtMetadataColumns.TabIndex = 11
        Me.RtxtMetadataColumns.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(128, 45)
        Me.Label3.Name = UiText.Label3
        Me.Label3.Size = New System.Drawing.Size(197, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = UiText.ColumnManagerLabel
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(92, 173)
        Me.Label4.Name = UiText.Label4
        Me.Label4.Size = New System.Drawing.Size(207, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = UiText.ColumnManagerLabel
        '
        'BrowseMetadatabutton
        '
        Me.BrowseMetadatabutton.Location = New System.Drawing.Point(323, 189)
        Me.BrowseMetadatabutton.Name = UiText.BrowseMetadatabutton
        Me.BrowseMetadatabutton.Size = New System.Drawing.Size(75, 23)
        Me.BrowseMetadatabutton.TabIndex = 15
        Me.BrowseMetadatabutton.Text = UiText.Browse
        Me.BrowseMetadatabutton.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 4)
        Me.Label5.Name = UiText.Label5
        Me.Label5.Size = New System.Drawing.Size(398, 35)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = UiText.ColumnManagerText
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(3, 36)
        Me.GroupBox1.Name = UiText.GroupBox1
        Me.GroupBox1.Size = New System.Drawing.Size(400, 2)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        '
        'ColumnMappingForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(402, 330)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.BrowseMetadatabutton)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.RtxtMetadataColumns)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RtxtSharePointColumns)
        Me.Controls.Add(Me.BrowseSharePointButton)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(UiText.FontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = UiText.ColumnManagerName
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = UiText.ColumnManagerTitle
        Me.ActionPanel.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents BrowseSharePointButton As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SharePointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MetadataFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RtxtSharePointColumns As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RtxtMetadataColumns As System.Windows.Forms.RichTextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents BrowseMetadatabutton As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
End Namespace
