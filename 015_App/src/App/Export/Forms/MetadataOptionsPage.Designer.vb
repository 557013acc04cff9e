Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataOptionsPage
    Inherits Global.WizardViews.WizardPageBase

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

    Friend WithEvents MetadataFileNameMaskTextBox As System.Windows.Forms.TextBox
    Friend WithEvents showMacroBuilderDlgButton As System.Windows.Forms.Button
    Friend WithEvents FileNameConventionLabel As System.Windows.Forms.Label
    Friend WithEvents XmlFileOptions As System.Windows.Forms.RadioButton
    Friend WithEvents XlsFileOptions As System.Windows.Forms.RadioButton
    Friend WithEvents MdbFileOptions As System.Windows.Forms.RadioButton
    Friend WithEvents CsvFileOptions As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ColumnMappingListView As System.Windows.Forms.ListView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CreateLMFCCheckBox As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {ReportStrings.DefaultMappedColumn1(), ReportStrings.DefaultMappedColumn1()}, -1)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {ReportStrings.DefaultMappedColumn2(), ReportStrings.DefaultMappedColumn2()}, -1)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {ReportStrings.DefaultMappedColumn3(), ReportStrings.DefaultMappedColumn3()}, -1)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {ReportStrings.DefaultMappedColumn4(), ReportStrings.DefaultMappedColumn4()}, -1)
        Me.MetadataFileNameMaskTextBox = New System.Windows.Forms.TextBox()
        Me.showMacroBuilderDlgButton = New System.Windows.Forms.Button()
        Me.FileNameConventionLabel = New System.Windows.Forms.Label()
        Me.XmlFileOptions = New System.Windows.Forms.RadioButton()
        Me.XlsFileOptions = New System.Windows.Forms.RadioButton()
        Me.MdbFileOptions = New System.Windows.Forms.RadioButton()
        Me.CsvFileOptions = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ColumnMappingListView = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CreateLMFCCheckBox = New System.Windows.Forms.CheckBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MetadataFileNameMaskTextBox
        '
        Me.MetadataFileNameMaskTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MetadataFileNameMaskTextBox.Location = New System.Drawing.Point(173, 104)
        Me.MetadataFileNameMaskTextBox.Name = "MetadataFileNameMaskTextBox"
        Me.MetadataFileNameMaskTextBox.Size = New System.Drawing.Size(335, 20)
        Me.MetadataFileNameMaskTextBox.TabIndex = 6
        '
        'showMacroBuilderDlgButton
        '
        Me.showMacroBuilderDlgButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.showMacroBuilderDlgButton.AutoSize = True
        Me.showMacroBuilderDlgButton.Location = New System.Drawing.Point(510, 102)
        Me.showMacroBuilderDlgButton.Name = "showMacroBuilderDlgButton"
        Me.showMacroBuilderDlgButton.Size = New System.Drawing.Size(75, 23)
        Me.showMacroBuilderDlgButton.TabIndex = 7
        Me.showMacroBuilderDlgButton.Text = "..."
        Me.showMacroBuilderDlgButton.UseVisualStyleBackColor = True
        '
        'FileNameConventionLabel
        '
        Me.FileNameConventionLabel.AutoSize = True
        Me.FileNameConventionLabel.Location = New System.Drawing.Point(14, 107)
        Me.FileNameConventionLabel.Name = "FileNameConventionLabel"
        Me.FileNameConventionLabel.Size = New System.Drawing.Size(136, 26)
        Me.FileNameConventionLabel.TabIndex = 5
        Me.FileNameConventionLabel.Text = "File Name Convention:"
        '
        'XmlFileOptions
        '
        Me.XmlFileOptions.AutoSize = True
        Me.XmlFileOptions.Location = New System.Drawing.Point(173, 74)
        Me.XmlFileOptions.Name = "XmlFileOptions"
        Me.XmlFileOptions.Size = New System.Drawing.Size(194, 17)
        Me.XmlFileOptions.TabIndex = 4
        Me.XmlFileOptions.Text = "(XML) eXtensible Markup Language"
        Me.XmlFileOptions.UseVisualStyleBackColor = True
        '
        'XlsFileOptions
        '
        Me.XlsFileOptions.AutoSize = True
        Me.XlsFileOptions.Checked = True
        Me.XlsFileOptions.Location = New System.Drawing.Point(173, 51)
        Me.XlsFileOptions.Name = "XlsFileOptions"
        Me.XlsFileOptions.Size = New System.Drawing.Size(126, 17)
        Me.XlsFileOptions.TabIndex = 3
        Me.XlsFileOptions.TabStop = True
        Me.XlsFileOptions.Text = "(XLS) Microsoft Excel"
        Me.XlsFileOptions.UseVisualStyleBackColor = True
        '
        'MdbFileOptions
        '
        Me.MdbFileOptions.AutoSize = True
        Me.MdbFileOptions.Location = New System.Drawing.Point(173, 28)
        Me.MdbFileOptions.Name = "MdbFileOptions"
        Me.MdbFileOptions.Size = New System.Drawing.Size(139, 17)
        Me.MdbFileOptions.TabIndex = 2
        Me.MdbFileOptions.Text = "(MDB) Microsoft Access"
        Me.MdbFileOptions.UseVisualStyleBackColor = True
        '
        'CsvFileOptions
        '
        Me.CsvFileOptions.AutoSize = True
        Me.CsvFileOptions.Location = New System.Drawing.Point(173, 5)
        Me.CsvFileOptions.Name = "CsvFileOptions"
        Me.CsvFileOptions.Size = New System.Drawing.Size(134, 17)
        Me.CsvFileOptions.TabIndex = 1
        Me.CsvFileOptions.Text = "(CSV) Comma separated"
        Me.CsvFileOptions.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(14, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Metadata Format:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 165)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 26)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Column Name Mapping:"
        '
        'ColumnMappingListView
        '
        Me.ColumnMappingListView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColumnMappingListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ColumnMappingListView.Font = New System.Drawing.Font(ReportStrings.ListViewFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ColumnMappingListView.FullRowSelect = True
        Me.ColumnMappingListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
        Me.ColumnMappingListView.Location = New System.Drawing.Point(173, 165)
        Me.ColumnMappingListView.Name = "ColumnMappingListView"
        Me.ColumnMappingListView.Size = New System.Drawing.Size(335, 95)
        Me.ColumnMappingListView.TabIndex = 10
        Me.ColumnMappingListView.UseCompatibleStateImageBehavior = False
        Me.ColumnMappingListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "List Column Name"
        Me.ColumnHeader1.Width = 160
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Metadata Alternate Name"
        Me.ColumnHeader2.Width = 171
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(510, 165)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 11
        Me.Button1.Text = "..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CreateLMFCCheckBox
        '
        Me.CreateLMFCCheckBox.AutoSize = True
        Me.CreateLMFCCheckBox.Location = New System.Drawing.Point(173, 130)
        Me.CreateLMFCCheckBox.Name = "CreateLMFCCheckBox"
        Me.CreateLMFCCheckBox.Size = New System.Drawing.Size(244, 17)
        Me.CreateLMFCCheckBox.TabIndex = 8
        Me.CreateLMFCCheckBox.Text = "Create Metadata file after exporting the documents"
        Me.CreateLMFCCheckBox.UseVisualStyleBackColor = True
        '
        'ExcelMetadataSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CreateLMFCCheckBox)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ColumnMappingListView)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MetadataFileNameMaskTextBox)
        Me.Controls.Add(Me.showMacroBuilderDlgButton)
        Me.Controls.Add(Me.FileNameConventionLabel)
        Me.Controls.Add(Me.XmlFileOptions)
        Me.Controls.Add(Me.XlsFileOptions)
        Me.Controls.Add(Me.MdbFileOptions)
        Me.Controls.Add(Me.CsvFileOptions)
        Me.Controls.Add(Me.Label1)
        Me.Description = ReportStrings.PageDescription()
        Me.Name = "ExcelMetadataSettingsView"
        Me.Size = New System.Drawing.Size(600, 300)
        Me.Title = "Metadata File Options"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
