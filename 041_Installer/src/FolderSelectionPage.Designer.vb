Option Strict On

Imports System.ComponentModel

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class FolderSelectionPage
    Inherits WizardPageBase

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(FolderSelectionPage))
        Me.BrowseDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.DetailLabel = New System.Windows.Forms.Label()
        Me.HighlightLabel = New System.Windows.Forms.Label()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DescriptionLabel.Location = New System.Drawing.Point(6, 56)
        Me.DescriptionLabel.Name = ResourceStrings.DescriptionLabelName()
        Me.DescriptionLabel.Size = New System.Drawing.Size(390, 99)
        Me.DescriptionLabel.TabIndex = 3
        Me.DescriptionLabel.Text = resources.GetString(ResourceStrings.DescriptionLabelTextKey())
        '
        'WarningLabel
        '
        Me.WarningLabel.AutoSize = True
        Me.WarningLabel.Font = New System.Drawing.Font(ResourceStrings.WarningLabelFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WarningLabel.Location = New System.Drawing.Point(6, 220)
        Me.WarningLabel.Name = ResourceStrings.WarningLabelName()
        Me.WarningLabel.Size = New System.Drawing.Size(555, 13)
        Me.WarningLabel.TabIndex = 4
        Me.WarningLabel.Text = ResourceStrings.WarningLabelText()
        '
        'DetailLabel
        '
        Me.DetailLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.DetailLabel.Location = New System.Drawing.Point(6, 21)
        Me.DetailLabel.Name = ResourceStrings.DetailLabelName()
        Me.DetailLabel.Size = New System.Drawing.Size(57, 15)
        Me.DetailLabel.TabIndex = 12
        Me.DetailLabel.Text = ResourceStrings.DetailLabelText()
        '
        'HighlightLabel
        '
        Me.HighlightLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HighlightLabel.Font = New System.Drawing.Font(ResourceStrings.HighlightLabelFontName(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HighlightLabel.Location = New System.Drawing.Point(409, 6)
        Me.HighlightLabel.Name = ResourceStrings.HighlightLabelName()
        Me.HighlightLabel.Size = New System.Drawing.Size(172, 15)
        Me.HighlightLabel.TabIndex = 11
        Me.HighlightLabel.Text = ResourceStrings.HighlightLabelText()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.AutoSize = True
        Me.HeaderLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.HeaderLabel.Location = New System.Drawing.Point(6, 6)
        Me.HeaderLabel.Name = ResourceStrings.HeaderLabelName()
        Me.HeaderLabel.Size = New System.Drawing.Size(398, 13)
        Me.HeaderLabel.TabIndex = 10
        Me.HeaderLabel.Text = ResourceStrings.HeaderLabelText()
        '
        'FolderSelectionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DetailLabel)
        Me.Controls.Add(Me.HighlightLabel)
        Me.Controls.Add(Me.HeaderLabel)
        Me.Controls.Add(Me.WarningLabel)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.SetPageHeading(ResourceStrings.PageHeading())
        Me.Name = ResourceStrings.PageName()
        Me.Padding = New System.Windows.Forms.Padding(6)
        Me.Size = New System.Drawing.Size(582, 247)
        Me.SetPageSubHeading(ResourceStrings.PageSubHeading())
        CType(Me.FormViewError, ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents BrowseDialog As System.Windows.Forms.FolderBrowserDialog
    Private WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents WarningLabel As System.Windows.Forms.Label
    Private WithEvents DetailLabel As System.Windows.Forms.Label
    Private WithEvents HighlightLabel As System.Windows.Forms.Label
    Private WithEvents HeaderLabel As System.Windows.Forms.Label
End Class
