Namespace App.MetadataPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderOptionsPage
    Inherits WizardPageBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderOptionsPage))
        Me.UpdateOptionsPanel = New System.Windows.Forms.Panel()
        Me.UpdateGroupLabel = New System.Windows.Forms.Label()
        Me.CreateFoldersCheck = New System.Windows.Forms.CheckBox()
        Me.UpdateNeverRadio = New System.Windows.Forms.RadioButton()
        Me.UpdateIfNewerRadio = New System.Windows.Forms.RadioButton()
        Me.UpdateOverwriteRadio = New System.Windows.Forms.RadioButton()
        Me.UpdateAllRadio = New System.Windows.Forms.RadioButton()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.DeleteOptionsPanel = New System.Windows.Forms.Panel()
        Me.DeleteGroupLabel = New System.Windows.Forms.Label()
        Me.DeleteNoActionRadio = New System.Windows.Forms.RadioButton()
        Me.DeleteAllRadio = New System.Windows.Forms.RadioButton()
        Me.DeleteMoveRadio = New System.Windows.Forms.RadioButton()
        Me.DeleteNoneRadio = New System.Windows.Forms.RadioButton()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UpdateOptionsPanel.SuspendLayout()
        Me.DeleteOptionsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'UpdateOptionsPanel
        '
        Me.UpdateOptionsPanel.Controls.Add(Me.UpdateGroupLabel)
        Me.UpdateOptionsPanel.Controls.Add(Me.UpdateNeverRadio)
        Me.UpdateOptionsPanel.Controls.Add(Me.CreateFoldersCheck)
        Me.UpdateOptionsPanel.Controls.Add(Me.UpdateIfNewerRadio)
        Me.UpdateOptionsPanel.Controls.Add(Me.UpdateOverwriteRadio)
        Me.UpdateOptionsPanel.Controls.Add(Me.UpdateAllRadio)
        Me.UpdateOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UpdateOptionsPanel.Location = New System.Drawing.Point(0, 31)
        Me.UpdateOptionsPanel.Name = "Panel1"
        Me.UpdateOptionsPanel.Size = New System.Drawing.Size(643, 151)
        Me.UpdateOptionsPanel.TabIndex = 0
        '
        'UpdateGroupLabel
        '
        Me.UpdateGroupLabel.AutoSize = True
        Me.UpdateGroupLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UpdateGroupLabel.Location = New System.Drawing.Point(0, 7)
        Me.UpdateGroupLabel.Name = "Label2"
        Me.UpdateGroupLabel.Size = New System.Drawing.Size(129, 13)
        Me.UpdateGroupLabel.TabIndex = 5
        Me.UpdateGroupLabel.Text = "If List Folder Exists in SP:"
        '
        'CreateFoldersCheck
        '
        Me.CreateFoldersCheck.AutoSize = True
        Me.CreateFoldersCheck.Location = New System.Drawing.Point(43, 128)
        Me.CreateFoldersCheck.Name = "chkUnavailableFolders"
        Me.CreateFoldersCheck.Size = New System.Drawing.Size(380, 17)
        Me.CreateFoldersCheck.TabIndex = 5
        Me.CreateFoldersCheck.Text = "Create corresponding folder in SharePoint for non matching folders in list"
        Me.CreateFoldersCheck.UseVisualStyleBackColor = True
        '
        'UpdateNeverRadio
        '
        Me.UpdateNeverRadio.AutoSize = True
        Me.UpdateNeverRadio.Checked = True
        Me.UpdateNeverRadio.Location = New System.Drawing.Point(43, 98)
        Me.UpdateNeverRadio.Name = "rbNoActionUpdate"
        Me.UpdateNeverRadio.Size = New System.Drawing.Size(243, 17)
        Me.UpdateNeverRadio.TabIndex = 4
        Me.UpdateNeverRadio.TabStop = True
        Me.UpdateNeverRadio.Text = "Do not import folder properties from the list"
        Me.UpdateNeverRadio.UseVisualStyleBackColor = True
        '
        'UpdateIfNewerRadio
        '
        Me.UpdateIfNewerRadio.AutoSize = True
        Me.UpdateIfNewerRadio.Location = New System.Drawing.Point(43, 75)
        Me.UpdateIfNewerRadio.Name = "rbMatching"
        Me.UpdateIfNewerRadio.Size = New System.Drawing.Size(459, 17)
        Me.UpdateIfNewerRadio.TabIndex = 3
        Me.UpdateIfNewerRadio.Text = "With the same name (Overwrite properties only if differs in the list)"
        Me.UpdateIfNewerRadio.UseVisualStyleBackColor = True
        '
        'UpdateOverwriteRadio
        '
        Me.UpdateOverwriteRadio.AutoSize = True
        Me.UpdateOverwriteRadio.Location = New System.Drawing.Point(43, 52)
        Me.UpdateOverwriteRadio.Name = "rbNotMatching"
        Me.UpdateOverwriteRadio.Size = New System.Drawing.Size(380, 17)
        Me.UpdateOverwriteRadio.TabIndex = 2
        Me.UpdateOverwriteRadio.Text = "Import Folder Properties if they are not matching with the List Folder."
        Me.UpdateOverwriteRadio.UseVisualStyleBackColor = True
        '
        'UpdateAllRadio
        '
        Me.UpdateAllRadio.AutoSize = True
        Me.UpdateAllRadio.Location = New System.Drawing.Point(43, 29)
        Me.UpdateAllRadio.Name = "rbAllFolders"
        Me.UpdateAllRadio.Size = New System.Drawing.Size(395, 17)
        Me.UpdateAllRadio.TabIndex = 1
        Me.UpdateAllRadio.Text = "Import all folder properties from the list"
        Me.UpdateAllRadio.UseVisualStyleBackColor = True
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderLabel.Location = New System.Drawing.Point(0, 0)
        Me.HeaderLabel.Name = "lblFolderSubTypeDesc"
        Me.HeaderLabel.Size = New System.Drawing.Size(643, 31)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = resources.GetString("lblFolderSubTypeDesc.Text")
        '
        'DeleteOptionsPanel
        '
        Me.DeleteOptionsPanel.Controls.Add(Me.DeleteGroupLabel)
        Me.DeleteOptionsPanel.Controls.Add(Me.DeleteNoActionRadio)
        Me.DeleteOptionsPanel.Controls.Add(Me.DeleteAllRadio)
        Me.DeleteOptionsPanel.Controls.Add(Me.DeleteMoveRadio)
        Me.DeleteOptionsPanel.Controls.Add(Me.DeleteNoneRadio)
        Me.DeleteOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DeleteOptionsPanel.Location = New System.Drawing.Point(0, 182)
        Me.DeleteOptionsPanel.Name = "Panel2"
        Me.DeleteOptionsPanel.Size = New System.Drawing.Size(643, 125)
        Me.DeleteOptionsPanel.TabIndex = 6
        '
        'DeleteGroupLabel
        '
        Me.DeleteGroupLabel.AutoSize = True
        Me.DeleteGroupLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeleteGroupLabel.Location = New System.Drawing.Point(0, 7)
        Me.DeleteGroupLabel.Name = "Label1"
        Me.DeleteGroupLabel.Size = New System.Drawing.Size(125, 13)
        Me.DeleteGroupLabel.TabIndex = 5
        Me.DeleteGroupLabel.Text = "If Folder is not in List:"
        '
        'DeleteNoActionRadio
        '
        Me.DeleteNoActionRadio.AutoSize = True
        Me.DeleteNoActionRadio.Checked = True
        Me.DeleteNoActionRadio.Location = New System.Drawing.Point(43, 101)
        Me.DeleteNoActionRadio.Name = "rbNoActionDelete"
        Me.DeleteNoActionRadio.Size = New System.Drawing.Size(448, 17)
        Me.DeleteNoActionRadio.TabIndex = 4
        Me.DeleteNoActionRadio.TabStop = True
        Me.DeleteNoActionRadio.Text = "No action. Continue with the next available folder in the list in SharePoint"
        Me.DeleteNoActionRadio.UseVisualStyleBackColor = True
        '
        'DeleteAllRadio
        '
        Me.DeleteAllRadio.Location = New System.Drawing.Point(43, 75)
        Me.DeleteAllRadio.Name = "rbFailDelete"
        Me.DeleteAllRadio.Size = New System.Drawing.Size(596, 20)
        Me.DeleteAllRadio.TabIndex = 3
        Me.DeleteAllRadio.Text = "Fail the folder import action with error message similar to ""Folder doesn't avail" & _
    "able"". This is default"
        Me.DeleteAllRadio.UseVisualStyleBackColor = True
        '
        'DeleteMoveRadio
        '
        Me.DeleteMoveRadio.AutoSize = True
        Me.DeleteMoveRadio.Location = New System.Drawing.Point(43, 52)
        Me.DeleteMoveRadio.Name = "rbSkipFolder"
        Me.DeleteMoveRadio.Size = New System.Drawing.Size(398, 17)
        Me.DeleteMoveRadio.TabIndex = 2
        Me.DeleteMoveRadio.Text = "Skip the folder and its folder list items and continue with other folders in the l" & _
    "ist"
        Me.DeleteMoveRadio.UseVisualStyleBackColor = True
        '
        'DeleteNoneRadio
        '
        Me.DeleteNoneRadio.AutoSize = True
        Me.DeleteNoneRadio.Location = New System.Drawing.Point(43, 29)
        Me.DeleteNoneRadio.Name = "rbDeleteFolder"
        Me.DeleteNoneRadio.Size = New System.Drawing.Size(291, 17)
        Me.DeleteNoneRadio.TabIndex = 1
        Me.DeleteNoneRadio.Text = "Delete the folder and its folder list items from SharePoint"
        Me.DeleteNoneRadio.UseVisualStyleBackColor = True
        '
        'FolderOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DeleteOptionsPanel)
        Me.Controls.Add(Me.UpdateOptionsPanel)
        Me.Controls.Add(Me.HeaderLabel)
        Me.ErrorProviderMember = Nothing
        Me.Name = "FolderOptionsView"
        Me.Size = New System.Drawing.Size(643, 308)
        Me.SetHeading("Folder Options")
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UpdateOptionsPanel.ResumeLayout(False)
        Me.UpdateOptionsPanel.PerformLayout()
        Me.DeleteOptionsPanel.ResumeLayout(False)
        Me.DeleteOptionsPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UpdateOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents UpdateNeverRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateIfNewerRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateOverwriteRadio As System.Windows.Forms.RadioButton
    Friend WithEvents UpdateAllRadio As System.Windows.Forms.RadioButton
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents CreateFoldersCheck As System.Windows.Forms.CheckBox
    Friend WithEvents UpdateGroupLabel As System.Windows.Forms.Label
    Friend WithEvents DeleteOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents DeleteGroupLabel As System.Windows.Forms.Label
    Friend WithEvents DeleteNoActionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteAllRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteMoveRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DeleteNoneRadio As System.Windows.Forms.RadioButton
End Class
End Namespace
