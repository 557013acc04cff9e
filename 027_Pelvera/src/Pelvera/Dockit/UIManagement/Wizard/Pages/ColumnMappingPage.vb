' Lays out a column-mapping wizard page and releases its designer-owned components.
' InitializeComponent creates every control and suspends layout on each container first. It then
' sets sizes, positions, tooltips and resource images, and resumes layout on the containers at the
' end, so the controls are arranged only once. The page has three parts: a strip with a
' saved-mapping combo and Save and Load buttons, a header toolstrip above an empty scrolling
' panel, and a bottom group with document and folder content-type combos. Settings fields and four
' unparented controls sit below the designer fields, and InitializeComponent never creates those
' four controls.
Imports Pelvera.Dockit.UIManagement.Wizard
Imports Pelvera.Windows.Application.UI
Imports System.Text
Imports Pelvera.Dockit.Importing.Model
Imports System.Web
Imports System.Security.Permissions

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class ColumnMappingPage
        Inherits Pelvera.Windows.Application.UI.FormView
        Implements Pelvera.Windows.Application.UI.IWizardViewTransition

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The Finally makes sure the base class is always disposed, even when disposing the
            ' component container throws.
            Try
                ' When disposing is False this call comes from the finalizer, and managed objects
                ' must not be touched then. Components is Nothing if InitializeComponent never
                ' ran.
                If disposing AndAlso components IsNot Nothing Then
                    ' This disposes the error provider, image list and both tooltips, because they
                    ' were created with this container as their owner.
                    components.Dispose()
                End If
            Finally
                ' Passing the same flag on lets the base class tell an explicit dispose from a
                ' finalizer call.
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
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ColumnMappingPage))
            Me.SavePanel = New System.Windows.Forms.Panel()
            Me.columnMappingCombo = New System.Windows.Forms.ComboBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.btnRestoreMapping = New System.Windows.Forms.Button()
            Me.btnSaveNewColumnTemplate = New System.Windows.Forms.Button()
            Me.ColumnMappingPanel = New System.Windows.Forms.Panel()
            Me.ControlPanel = New System.Windows.Forms.FlowLayoutPanel()
            Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
            Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
            Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
            Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
            Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
            Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
            Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
            Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
            Me.ilButtonImages = New System.Windows.Forms.ImageList(Me.components)
            Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
            Me.AboutStoredCredentialBaloonTip = New System.Windows.Forms.ToolTip(Me.components)
            Me.ColumnMappingContainer = New System.Windows.Forms.Panel()
            Me.BasePanel = New System.Windows.Forms.Panel()
            Me.ContentPanel = New System.Windows.Forms.Panel()
            Me.ContenttypeGroupBox = New System.Windows.Forms.GroupBox()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.cboFolderContentType = New Pelvera.DocKIT.Controls.GroupingCombobox()
            Me.CboDocumentContentType = New Pelvera.DocKIT.Controls.GroupingCombobox()
            Me.DocumentLabel = New System.Windows.Forms.Label()
            Me.FolderLabel = New System.Windows.Forms.Label()
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SavePanel.SuspendLayout()
            Me.ColumnMappingPanel.SuspendLayout()
            Me.ToolStrip1.SuspendLayout()
            CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.ColumnMappingContainer.SuspendLayout()
            Me.BasePanel.SuspendLayout()
            Me.ContentPanel.SuspendLayout()
            Me.ContenttypeGroupBox.SuspendLayout()
            Me.SuspendLayout()
            '
            'SavePanel
            '
            Me.SavePanel.Controls.Add(Me.columnMappingCombo)
            Me.SavePanel.Controls.Add(Me.Label1)
            Me.SavePanel.Controls.Add(Me.btnRestoreMapping)
            Me.SavePanel.Controls.Add(Me.btnSaveNewColumnTemplate)
            Me.SavePanel.Location = New System.Drawing.Point(3, 3)
            Me.SavePanel.Name = "SavePanel"
            Me.SavePanel.Size = New System.Drawing.Size(628, 52)
            Me.SavePanel.TabIndex = 1
            '
            'columnMappingCombo
            '
            Me.columnMappingCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.columnMappingCombo.FormattingEnabled = True
            Me.columnMappingCombo.Location = New System.Drawing.Point(223, 15)
            Me.columnMappingCombo.Name = "columnMappingCombo"
            Me.columnMappingCombo.Size = New System.Drawing.Size(174, 21)
            Me.columnMappingCombo.TabIndex = 3
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(81, 18)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(136, 13)
            Me.Label1.TabIndex = 4
            Me.Label1.Text = "Available Saved Mappings"
            '
            'btnRestoreMapping
            '
            Me.btnRestoreMapping.BackColor = System.Drawing.Color.Transparent
            Me.btnRestoreMapping.Image = CType(resources.GetObject("btnRestoreMapping.Image"), System.Drawing.Image)
            Me.btnRestoreMapping.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.btnRestoreMapping.Location = New System.Drawing.Point(537, 11)
            Me.btnRestoreMapping.Name = "btnRestoreMapping"
            Me.btnRestoreMapping.Size = New System.Drawing.Size(75, 26)
            Me.btnRestoreMapping.TabIndex = 5
            Me.btnRestoreMapping.Text = "Load"
            Me.btnRestoreMapping.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.AboutStoredCredentialBaloonTip.SetToolTip(Me.btnRestoreMapping, "Load the Saved Column Mappings")
            Me.btnRestoreMapping.UseVisualStyleBackColor = False
            '
            'btnSaveNewColumnTemplate
            '
            Me.btnSaveNewColumnTemplate.BackColor = System.Drawing.Color.Transparent
            Me.btnSaveNewColumnTemplate.Image = My.Resources.Resources.Save_icon
            Me.btnSaveNewColumnTemplate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.btnSaveNewColumnTemplate.Location = New System.Drawing.Point(456, 11)
            Me.btnSaveNewColumnTemplate.Name = "btnSaveNewColumnTemplate"
            Me.btnSaveNewColumnTemplate.Size = New System.Drawing.Size(75, 26)
            Me.btnSaveNewColumnTemplate.TabIndex = 4
            Me.btnSaveNewColumnTemplate.Text = "Save"
            Me.btnSaveNewColumnTemplate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.ToolTip1.SetToolTip(Me.btnSaveNewColumnTemplate, "Save the Column Mappings")
            Me.btnSaveNewColumnTemplate.UseVisualStyleBackColor = True
            '
            'ColumnMappingPanel
            '
            Me.ColumnMappingPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.ColumnMappingPanel.Controls.Add(Me.ControlPanel)
            Me.ColumnMappingPanel.Controls.Add(Me.ToolStrip1)
            Me.ColumnMappingPanel.Location = New System.Drawing.Point(0, 0)
            Me.ColumnMappingPanel.Name = "ColumnMappingPanel"
            Me.ColumnMappingPanel.Size = New System.Drawing.Size(606, 204)
            Me.ColumnMappingPanel.TabIndex = 7
            '
            'ControlPanel
            '
            Me.ControlPanel.AutoScroll = True
            Me.ControlPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.ControlPanel.Location = New System.Drawing.Point(0, 25)
            Me.ControlPanel.Name = "ControlPanel"
            Me.ControlPanel.Size = New System.Drawing.Size(604, 177)
            Me.ControlPanel.TabIndex = 8
            '
            'ToolStrip1
            '
            Me.ToolStrip1.AutoSize = False
            Me.ToolStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
            Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolStripSeparator2, Me.ToolStripLabel5, Me.ToolStripSeparator5, Me.ToolStripLabel2, Me.ToolStripSeparator3})
            Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
            Me.ToolStrip1.Name = "ToolStrip1"
            Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
            Me.ToolStrip1.Size = New System.Drawing.Size(604, 25)
            Me.ToolStrip1.TabIndex = 9
            '
            'ToolStripLabel1
            '
            Me.ToolStripLabel1.AutoSize = False
            Me.ToolStripLabel1.Name = "ToolStripLabel1"
            Me.ToolStripLabel1.Size = New System.Drawing.Size(200, 22)
            Me.ToolStripLabel1.Text = "SharePoint Column Name"
            '
            'ToolStripSeparator2
            '
            Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
            Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
            '
            'ToolStripLabel5
            '
            Me.ToolStripLabel5.AutoSize = False
            Me.ToolStripLabel5.Name = "ToolStripLabel5"
            Me.ToolStripLabel5.Size = New System.Drawing.Size(190, 22)
            Me.ToolStripLabel5.Text = "Source Column Name"
            '
            'ToolStripSeparator5
            '
            Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
            Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
            '
            'ToolStripLabel2
            '
            Me.ToolStripLabel2.AutoSize = False
            Me.ToolStripLabel2.Name = "ToolStripLabel2"
            Me.ToolStripLabel2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
            Me.ToolStripLabel2.Size = New System.Drawing.Size(150, 22)
            Me.ToolStripLabel2.Text = "Alternate Value"
            '
            'ToolStripSeparator3
            '
            Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
            Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
            '
            'ErrorProvider1
            '
            Me.ErrorProvider1.ContainerControl = Me
            '
            'ilButtonImages
            '
            Me.ilButtonImages.ImageStream = CType(resources.GetObject("ilButtonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ilButtonImages.TransparentColor = System.Drawing.Color.Transparent
            Me.ilButtonImages.Images.SetKeyName(0, "resultset_previous.gif")
            Me.ilButtonImages.Images.SetKeyName(1, "resultset_next.gif")
            '
            'ToolTip1
            '
            Me.ToolTip1.IsBalloon = True
            '
            'AboutStoredCredentialBaloonTip
            '
            Me.AboutStoredCredentialBaloonTip.IsBalloon = True
            '
            'ColumnMappingContainer
            '
            Me.ColumnMappingContainer.Controls.Add(Me.ColumnMappingPanel)
            Me.ColumnMappingContainer.Location = New System.Drawing.Point(10, 56)
            Me.ColumnMappingContainer.Name = "ColumnMappingContainer"
            Me.ColumnMappingContainer.Size = New System.Drawing.Size(606, 203)
            Me.ColumnMappingContainer.TabIndex = 6
            '
            'BasePanel
            '
            Me.BasePanel.Controls.Add(Me.SavePanel)
            Me.BasePanel.Controls.Add(Me.ColumnMappingContainer)
            Me.BasePanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.BasePanel.Location = New System.Drawing.Point(0, 0)
            Me.BasePanel.Name = "BasePanel"
            Me.BasePanel.Size = New System.Drawing.Size(634, 357)
            Me.BasePanel.TabIndex = 0
            '
            'ContentPanel
            '
            Me.ContentPanel.Controls.Add(Me.ContenttypeGroupBox)
            Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.ContentPanel.Location = New System.Drawing.Point(0, 259)
            Me.ContentPanel.Name = "ContentPanel"
            Me.ContentPanel.Size = New System.Drawing.Size(634, 98)
            Me.ContentPanel.TabIndex = 1
            '
            'ContenttypeGroupBox
            '
            Me.ContenttypeGroupBox.Controls.Add(Me.GroupBox1)
            Me.ContenttypeGroupBox.Controls.Add(Me.Label2)
            Me.ContenttypeGroupBox.Controls.Add(Me.cboFolderContentType)
            Me.ContenttypeGroupBox.Controls.Add(Me.CboDocumentContentType)
            Me.ContenttypeGroupBox.Controls.Add(Me.DocumentLabel)
            Me.ContenttypeGroupBox.Controls.Add(Me.FolderLabel)
            Me.ContenttypeGroupBox.Location = New System.Drawing.Point(7, 3)
            Me.ContenttypeGroupBox.Name = "ContenttypeGroupBox"
            Me.ContenttypeGroupBox.Size = New System.Drawing.Size(624, 92)
            Me.ContenttypeGroupBox.TabIndex = 12
            Me.ContenttypeGroupBox.TabStop = False
            Me.ContenttypeGroupBox.Text = "Content Type"
            '
            'GroupBox1
            '
            Me.GroupBox1.Location = New System.Drawing.Point(319, 6)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(2, 80)
            Me.GroupBox1.TabIndex = 13
            Me.GroupBox1.TabStop = False
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(325, 13)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(292, 73)
            Me.Label2.TabIndex = 12
            Me.Label2.Text = resources.GetString("Label2.Text")
            '
            'cboFolderContentType
            '
            Me.cboFolderContentType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
            Me.cboFolderContentType.FormattingEnabled = True
            Me.cboFolderContentType.GroupMember = ""
            Me.cboFolderContentType.HighlightIndex = 0
            Me.cboFolderContentType.Location = New System.Drawing.Point(138, 60)
            Me.cboFolderContentType.Name = "cboFolderContentType"
            Me.cboFolderContentType.Size = New System.Drawing.Size(174, 21)
            Me.cboFolderContentType.TabIndex = 11
            '
            'CboDocumentContentType
            '
            Me.CboDocumentContentType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
            Me.CboDocumentContentType.FormattingEnabled = True
            Me.CboDocumentContentType.GroupMember = ""
            Me.CboDocumentContentType.HighlightIndex = 0
            Me.CboDocumentContentType.Location = New System.Drawing.Point(138, 22)
            Me.CboDocumentContentType.Name = "CboDocumentContentType"
            Me.CboDocumentContentType.Size = New System.Drawing.Size(174, 21)
            Me.CboDocumentContentType.TabIndex = 10
            '
            'DocumentLabel
            '
            Me.DocumentLabel.AutoSize = True
            Me.DocumentLabel.Location = New System.Drawing.Point(10, 25)
            Me.DocumentLabel.Name = "DocumentLabel"
            Me.DocumentLabel.Size = New System.Drawing.Size(123, 13)
            Me.DocumentLabel.TabIndex = 6
            Me.DocumentLabel.Text = "Document Content Type"
            '
            'FolderLabel
            '
            Me.FolderLabel.AutoSize = True
            Me.FolderLabel.Location = New System.Drawing.Point(10, 63)
            Me.FolderLabel.Name = "FolderLabel"
            Me.FolderLabel.Size = New System.Drawing.Size(103, 13)
            Me.FolderLabel.TabIndex = 7
            Me.FolderLabel.Text = "Folder Content Type"
            '
            'ColumnMappingPage
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.ContentPanel)
            Me.Controls.Add(Me.BasePanel)
            Me.Description = "Assigns the SharePoint Columns to the Source file properties/ document attribute" & _
                "s/metadata columns."
            Me.Name = "ColumnMappingPage"
            Me.Size = New System.Drawing.Size(634, 357)
            Me.Title = "Column Mapping"
            CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
            Me.SavePanel.ResumeLayout(False)
            Me.SavePanel.PerformLayout()
            Me.ColumnMappingPanel.ResumeLayout(False)
            Me.ToolStrip1.ResumeLayout(False)
            Me.ToolStrip1.PerformLayout()
            CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ColumnMappingContainer.ResumeLayout(False)
            Me.BasePanel.ResumeLayout(False)
            Me.ContentPanel.ResumeLayout(False)
            Me.ContenttypeGroupBox.ResumeLayout(False)
            Me.ContenttypeGroupBox.PerformLayout()
            Me.ResumeLayout(False)

        End Sub
        ''' <summary>
        ''' These fields are declared WithEvents so that Handles clauses can bind to them. Assigning
        ''' a new control to one of these fields moves its handlers onto the new control.
        ''' </summary>
        Friend WithEvents SavePanel As System.Windows.Forms.Panel
        ''' <summary>
        ''' This is the "Load" button. Its image comes from the page's resource file, and its tip is
        ''' set on AboutStoredCredentialBaloonTip, not on ToolTip1.
        ''' </summary>
        Friend WithEvents btnRestoreMapping As System.Windows.Forms.Button
        ''' <summary>
        ''' This is the "Save" button. Its icon comes from the project resources rather than from
        ''' the page's resource file.
        ''' </summary>
        Friend WithEvents btnSaveNewColumnTemplate As System.Windows.Forms.Button
        Friend WithEvents ColumnMappingPanel As System.Windows.Forms.Panel
        ''' <summary>
        ''' The panel is docked Fill below the 25-pixel toolstrip, which leaves 177 pixels of
        ''' height, and AutoScroll shows a scrollbar once its content goes beyond that.
        ''' InitializeComponent adds no children to it.
        ''' </summary>
        Friend WithEvents ControlPanel As System.Windows.Forms.FlowLayoutPanel
        ''' <summary>
        ''' This toolstrip is the column header row. Its labels are 200, 190 and 150 pixels wide and
        ''' its three separators are 6 pixels each, so the headers use 558 of the 604 pixels.
        ''' </summary>
        Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
        Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
        Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
        Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
        Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
        ''' <summary>
        ''' The image list is loaded from a resource stream and keys "resultset_previous.gif" at
        ''' index 0 and "resultset_next.gif" at index 1.
        ''' </summary>
        Friend WithEvents ilButtonImages As System.Windows.Forms.ImageList
        Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
        Friend WithEvents AboutStoredCredentialBaloonTip As System.Windows.Forms.ToolTip
        Friend WithEvents ColumnMappingContainer As System.Windows.Forms.Panel
        Friend WithEvents BasePanel As System.Windows.Forms.Panel
        Friend WithEvents Label1 As System.Windows.Forms.Label
        ''' <summary>
        ''' DropDownList lets the user pick only an existing entry and not type a new name.
        ''' </summary>
        Friend WithEvents columnMappingCombo As System.Windows.Forms.ComboBox
        Friend WithEvents ContentPanel As System.Windows.Forms.Panel
        Friend WithEvents ContenttypeGroupBox As System.Windows.Forms.GroupBox
        Friend WithEvents DocumentLabel As System.Windows.Forms.Label
        Friend WithEvents FolderLabel As System.Windows.Forms.Label
        ''' <summary>
        ''' Both grouping combos sit at x=138 and are 174 pixels wide, with the document combo at
        ''' y=22 and the folder combo at y=60. They use variable owner-draw with an empty
        ''' GroupMember.
        ''' </summary>
        Friend WithEvents cboFolderContentType As Pelvera.DocKIT.Controls.GroupingCombobox
        Friend WithEvents CboDocumentContentType As Pelvera.DocKIT.Controls.GroupingCombobox
        Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
        ''' <summary>
        ''' This groupbox is 2 pixels wide and 80 pixels tall. It draws a vertical line between the
        ''' content-type combos and the explanatory text in Label2.
        ''' </summary>
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        ''' <summary>
        ''' Its text is read from the page's resource file, not set inline.
        ''' </summary>
        Friend WithEvents Label2 As System.Windows.Forms.Label

#Region "Class Level Declarations"

        Private m_TaskSettings As Pelvera.Dockit.Importing.Model.TaskSettings
        Private _mappingSettings As Pelvera.DocKIT.Controls.MappingSettings
        Private _templateManager As Pelvera.DocKIT.Controls.MappingSettings
        Private _columnmanager As Pelvera.DocKIT.Controls.ColumnManagerSettings
        Private _ResetMode As Boolean
        Private Const METADATA_FILE As String = "Metadata File"
        ''' <summary>
        ''' This holds the same text as SHAREPOINT_DEFAULT, so a string comparison cannot tell the
        ''' two apart.
        ''' </summary>
        Private Const SPECIFIC_VALUE As String = "None"
        Private Const SHAREPOINT_DEFAULT As String = "None"
        Private Const FILE_PROPERTIES As String = "File Properties"
        Private Const USE_FUNCTION As String = "Use Function"
        Private Const FUNCTION_BUILDER As String = "Function Builder"
        Private Const NEW_FUNCTION As String = "<new function>"
        Private Const CUSTOM_PROPERTIES As String = "Custom Properties"
        ''' <summary>
        ''' These four fields are not WithEvents, so Handles clauses cannot bind to them. Their
        ''' events must be wired with AddHandler for each instance created.
        ''' </summary>
        Private cboSourceColumns As Pelvera.DocKIT.Controls.GroupingCombobox
        Private cboTargetColumns As ComboBox
        Private txtAlternateValue As TextBox
        Private btnUpdater As Button
#End Region

    End Class

End Namespace
