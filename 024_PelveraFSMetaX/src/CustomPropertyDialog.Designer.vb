<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class CustomPropertyDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomPropertyDialog))
        Me.lblPropertyname = New System.Windows.Forms.Label
        Me.Addbutton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.CustomPropertyNameTextBox = New System.Windows.Forms.TextBox
        Me.lblProperties = New System.Windows.Forms.Label
        Me.gbUserProperties = New System.Windows.Forms.GroupBox
        Me.RemoveAllButton = New System.Windows.Forms.Button
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.lblCustomPropertyName = New System.Windows.Forms.Label
        Me.CustomPropertyListbox = New System.Windows.Forms.ListBox
        Me.gbUserProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblPropertyname
        '
        resources.ApplyResources(Me.lblPropertyname, "lblPropertyname")
        Me.lblPropertyname.Name = "lblPropertyname"
        '
        'Addbutton
        '
        resources.ApplyResources(Me.Addbutton, "Addbutton")
        Me.Addbutton.Name = "Addbutton"
        Me.Addbutton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.CloseButton, "CloseButton")
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'CustomPropertyNameTextBox
        '
        resources.ApplyResources(Me.CustomPropertyNameTextBox, "CustomPropertyNameTextBox")
        Me.CustomPropertyNameTextBox.Name = "CustomPropertyNameTextBox"
        '
        'lblProperties
        '
        resources.ApplyResources(Me.lblProperties, "lblProperties")
        Me.lblProperties.Name = "lblProperties"
        '
        'gbUserProperties
        '
        Me.gbUserProperties.Controls.Add(Me.RemoveAllButton)
        Me.gbUserProperties.Controls.Add(Me.CloseButton)
        Me.gbUserProperties.Controls.Add(Me.RemoveButton)
        Me.gbUserProperties.Controls.Add(Me.lblCustomPropertyName)
        Me.gbUserProperties.Controls.Add(Me.CustomPropertyListbox)
        Me.gbUserProperties.Controls.Add(Me.CustomPropertyNameTextBox)
        Me.gbUserProperties.Controls.Add(Me.lblProperties)
        Me.gbUserProperties.Controls.Add(Me.lblPropertyname)
        Me.gbUserProperties.Controls.Add(Me.Addbutton)
        resources.ApplyResources(Me.gbUserProperties, "gbUserProperties")
        Me.gbUserProperties.Name = "gbUserProperties"
        Me.gbUserProperties.TabStop = False
        '
        'RemoveAllButton
        '
        resources.ApplyResources(Me.RemoveAllButton, "RemoveAllButton")
        Me.RemoveAllButton.Name = "RemoveAllButton"
        Me.RemoveAllButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        resources.ApplyResources(Me.RemoveButton, "RemoveButton")
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'lblCustomPropertyName
        '
        resources.ApplyResources(Me.lblCustomPropertyName, "lblCustomPropertyName")
        Me.lblCustomPropertyName.Name = "lblCustomPropertyName"
        '
        'CustomPropertyListbox
        '
        Me.CustomPropertyListbox.AccessibleRole = System.Windows.Forms.AccessibleRole.Text
        Me.CustomPropertyListbox.AllowDrop = True
        Me.CustomPropertyListbox.FormattingEnabled = True
        resources.ApplyResources(Me.CustomPropertyListbox, "CustomPropertyListbox")
        Me.CustomPropertyListbox.Name = "CustomPropertyListbox"
        '
        'CustomPropertyDialog
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.Controls.Add(Me.gbUserProperties)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CustomPropertyDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.gbUserProperties.ResumeLayout(False)
        Me.gbUserProperties.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblPropertyname As System.Windows.Forms.Label
    Friend WithEvents Addbutton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents CustomPropertyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents lblProperties As System.Windows.Forms.Label
    Friend WithEvents gbUserProperties As System.Windows.Forms.GroupBox
    Friend WithEvents CustomPropertyListbox As System.Windows.Forms.ListBox
    Friend WithEvents lblCustomPropertyName As System.Windows.Forms.Label
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents RemoveAllButton As System.Windows.Forms.Button
End Class
