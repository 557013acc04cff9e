Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColumnOptionsDialog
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCreationSourceColumnName = New System.Windows.Forms.TextBox()
        Me.cmbCreationType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.taxPanel = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtCreationTargetTermSet = New System.Windows.Forms.TextBox()
        Me.txtCreationGroupName = New System.Windows.Forms.TextBox()
        Me.txtCreationTermstoreName = New System.Windows.Forms.TextBox()
        Me.lookpanel = New System.Windows.Forms.Panel()
        Me.labelContentType = New System.Windows.Forms.Label()
        Me.CommonLabel = New System.Windows.Forms.Label()
        Me.txtCreationTargetShowField = New System.Windows.Forms.TextBox()
        Me.labelLookupList = New System.Windows.Forms.Label()
        Me.txtCreationTargetList = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.taxPanel.SuspendLayout()
        Me.lookpanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = ba.θ()
        Me.GroupBox1.Size = New System.Drawing.Size(302, 10)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 171)
        Me.Panel1.Name = ba.Ь()
        Me.Panel1.Size = New System.Drawing.Size(302, 38)
        Me.Panel1.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(225, 12)
        Me.btnCancel.Name = ba.crg()
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = ba.ho()
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(146, 12)
        Me.btnOK.Name = ba.dfc()
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = ba.hm()
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.txtCreationSourceColumnName)
        Me.Panel2.Controls.Add(Me.cmbCreationType)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = ba.ot()
        Me.Panel2.Size = New System.Drawing.Size(302, 92)
        Me.Panel2.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(3, 5)
        Me.Label2.Name = ba.П()
        Me.Label2.Size = New System.Drawing.Size(297, 19)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = ba.dhi()
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(17, 69)
        Me.Label8.Name = ba.awh()
        Me.Label8.Size = New System.Drawing.Size(76, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = ba.dhj()
        '
        'txtCreationSourceColumnName
        '
        Me.txtCreationSourceColumnName.Location = New System.Drawing.Point(98, 68)
        Me.txtCreationSourceColumnName.Name = ba.dhk()
        Me.txtCreationSourceColumnName.Size = New System.Drawing.Size(200, 20)
        Me.txtCreationSourceColumnName.TabIndex = 7
        '
        'cmbCreationType
        '
        Me.cmbCreationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCreationType.FormattingEnabled = True
        Me.cmbCreationType.Items.AddRange(New Object() {ba.th(), ba.chu(), ba.chv()})
        Me.cmbCreationType.Location = New System.Drawing.Point(98, 39)
        Me.cmbCreationType.Name = ba.dhl()
        Me.cmbCreationType.Size = New System.Drawing.Size(197, 21)
        Me.cmbCreationType.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(21, 42)
        Me.Label1.Name = ba.М()
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = ba.dhm()
        '
        'taxPanel
        '
        Me.taxPanel.Controls.Add(Me.Label12)
        Me.taxPanel.Controls.Add(Me.Label11)
        Me.taxPanel.Controls.Add(Me.Label10)
        Me.taxPanel.Controls.Add(Me.txtCreationTargetTermSet)
        Me.taxPanel.Controls.Add(Me.txtCreationGroupName)
        Me.taxPanel.Controls.Add(Me.txtCreationTermstoreName)
        Me.taxPanel.Location = New System.Drawing.Point(0, 93)
        Me.taxPanel.Name = ba.dhn()
        Me.taxPanel.Size = New System.Drawing.Size(302, 83)
        Me.taxPanel.TabIndex = 3
        Me.taxPanel.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 61)
        Me.Label12.Name = ba.bbf()
        Me.Label12.Size = New System.Drawing.Size(81, 13)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = ba.dho()
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(23, 31)
        Me.Label11.Name = ba.bbd()
        Me.Label11.Size = New System.Drawing.Size(70, 13)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = ba.dhp()
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 3)
        Me.Label10.Name = ba.axe()
        Me.Label10.Size = New System.Drawing.Size(91, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = ba.dhq()
        '
        'txtCreationTargetTermSet
        '
        Me.txtCreationTargetTermSet.Location = New System.Drawing.Point(98, 58)
        Me.txtCreationTargetTermSet.Name = ba.dhr()
        Me.txtCreationTargetTermSet.Size = New System.Drawing.Size(200, 20)
        Me.txtCreationTargetTermSet.TabIndex = 2
        '
        'txtCreationGroupName
        '
        Me.txtCreationGroupName.Location = New System.Drawing.Point(98, 30)
        Me.txtCreationGroupName.Name = ba.dhs()
        Me.txtCreationGroupName.Size = New System.Drawing.Size(200, 20)
        Me.txtCreationGroupName.TabIndex = 1
        '
        'txtCreationTermstoreName
        '
        Me.txtCreationTermstoreName.Location = New System.Drawing.Point(98, 2)
        Me.txtCreationTermstoreName.Name = ba.dht()
        Me.txtCreationTermstoreName.Size = New System.Drawing.Size(200, 20)
        Me.txtCreationTermstoreName.TabIndex = 0
        '
        'lookpanel
        '
        Me.lookpanel.Controls.Add(Me.labelContentType)
        Me.lookpanel.Controls.Add(Me.CommonLabel)
        Me.lookpanel.Controls.Add(Me.txtCreationTargetShowField)
        Me.lookpanel.Controls.Add(Me.labelLookupList)
        Me.lookpanel.Controls.Add(Me.txtCreationTargetList)
        Me.lookpanel.Location = New System.Drawing.Point(0, 93)
        Me.lookpanel.Name = ba.dhu()
        Me.lookpanel.Size = New System.Drawing.Size(302, 57)
        Me.lookpanel.TabIndex = 4
        Me.lookpanel.Visible = False
        '
        'labelContentType
        '
        Me.labelContentType.AutoSize = True
        Me.labelContentType.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelContentType.Location = New System.Drawing.Point(15, 6)
        Me.labelContentType.Name = ba.dhv()
        Me.labelContentType.Size = New System.Drawing.Size(77, 13)
        Me.labelContentType.TabIndex = 5
        Me.labelContentType.Text = ba.dhw()
        Me.labelContentType.Visible = False
        '
        'CommonLabel
        '
        Me.CommonLabel.AutoSize = True
        Me.CommonLabel.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommonLabel.Location = New System.Drawing.Point(33, 31)
        Me.CommonLabel.Name = ba.dhx()
        Me.CommonLabel.Size = New System.Drawing.Size(62, 13)
        Me.CommonLabel.TabIndex = 13
        Me.CommonLabel.Text = ba.dhy()
        '
        'txtCreationTargetShowField
        '
        Me.txtCreationTargetShowField.Location = New System.Drawing.Point(97, 28)
        Me.txtCreationTargetShowField.Name = ba.dhz()
        Me.txtCreationTargetShowField.Size = New System.Drawing.Size(200, 20)
        Me.txtCreationTargetShowField.TabIndex = 12
        '
        'labelLookupList
        '
        Me.labelLookupList.AutoSize = True
        Me.labelLookupList.Font = New System.Drawing.Font(ba.Ή(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelLookupList.Location = New System.Drawing.Point(28, 6)
        Me.labelLookupList.Name = ba.dia()
        Me.labelLookupList.Size = New System.Drawing.Size(64, 13)
        Me.labelLookupList.TabIndex = 10
        Me.labelLookupList.Text = ba.dib()
        '
        'txtCreationTargetList
        '
        Me.txtCreationTargetList.Location = New System.Drawing.Point(98, 3)
        Me.txtCreationTargetList.Name = ba.ecl()
        Me.txtCreationTargetList.Size = New System.Drawing.Size(200, 20)
        Me.txtCreationTargetList.TabIndex = 1
        '
        'ColumnCreationOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(302, 209)
        Me.Controls.Add(Me.lookpanel)
        Me.Controls.Add(Me.taxPanel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ba.dic()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ba.did()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.taxPanel.ResumeLayout(False)
        Me.taxPanel.PerformLayout()
        Me.lookpanel.ResumeLayout(False)
        Me.lookpanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmbCreationType As System.Windows.Forms.ComboBox
    Friend WithEvents taxPanel As System.Windows.Forms.Panel
    Friend WithEvents txtCreationGroupName As System.Windows.Forms.TextBox
    Friend WithEvents txtCreationTermstoreName As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents txtCreationTargetTermSet As System.Windows.Forms.TextBox
    Friend WithEvents txtCreationSourceColumnName As System.Windows.Forms.TextBox
    Friend WithEvents lookpanel As System.Windows.Forms.Panel
    Friend WithEvents txtCreationTargetList As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents labelLookupList As System.Windows.Forms.Label
    Friend WithEvents CommonLabel As System.Windows.Forms.Label
    Friend WithEvents txtCreationTargetShowField As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents labelContentType As System.Windows.Forms.Label
End Class
End Namespace
