Namespace Pelvera.XPlica.UIManagement.Wizards.Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebPageSettingsView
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
        Me.components = New System.ComponentModel.Container()
        Me.chkViews = New System.Windows.Forms.CheckBox()
        Me.chkRetainDocumentID = New System.Windows.Forms.CheckBox()
        Me.chkRetainListItemID = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkListPermission = New System.Windows.Forms.CheckBox()
        Me.chkListWebPart = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TopLinksCheckBox = New System.Windows.Forms.CheckBox()
        Me.chkMasterPages = New System.Windows.Forms.CheckBox()
        Me.chkHomePage = New System.Windows.Forms.CheckBox()
        Me.chkThemes = New System.Windows.Forms.CheckBox()
        Me.chkWebparts = New System.Windows.Forms.CheckBox()
        Me.chkWorkflows = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkAlerts = New System.Windows.Forms.CheckBox()
        Me.chkPermissions = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ListQuickCheckBox = New System.Windows.Forms.CheckBox()
        Me.QuickLaunchCheckBox = New System.Windows.Forms.CheckBox()
        Me.ChkContentTypes = New System.Windows.Forms.CheckBox()
        Me.ChkFeatures = New System.Windows.Forms.CheckBox()
        Me.FeatureExclusionButton = New System.Windows.Forms.Button()
        Me.ChkColumns = New System.Windows.Forms.CheckBox()
        Me.ViewExclusionButton = New System.Windows.Forms.Button()
        Me.ColumnExclusionButton = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkListWorkflows = New System.Windows.Forms.CheckBox()
        Me.chkListRootDocuments = New System.Windows.Forms.CheckBox()
        Me.ChkSiteContentTypes = New System.Windows.Forms.CheckBox()
        Me.chkSiteRootDocuments = New System.Windows.Forms.CheckBox()
        Me.chkListWorkflowHistory = New System.Windows.Forms.CheckBox()
        Me.chkWorkflowHistory = New System.Windows.Forms.CheckBox()
        Me.SiteSelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.ListSelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.imgSelectedSite = New System.Windows.Forms.PictureBox()
        Me.ListRootPictureBox = New System.Windows.Forms.PictureBox()
        Me.TemplateToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgSelectedSite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListRootPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkViews
        '
        Me.chkViews.AutoSize = True
        Me.chkViews.Checked = True
        Me.chkViews.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkViews.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkViews.Location = New System.Drawing.Point(12, 271)
        Me.chkViews.Name = ba.avw
        Me.chkViews.Size = New System.Drawing.Size(73, 17)
        Me.chkViews.TabIndex = 54
        Me.chkViews.Text = ba.avx
        Me.chkViews.UseVisualStyleBackColor = True
        '
        'chkRetainDocumentID
        '
        Me.chkRetainDocumentID.AutoSize = True
        Me.chkRetainDocumentID.Checked = True
        Me.chkRetainDocumentID.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRetainDocumentID.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRetainDocumentID.Location = New System.Drawing.Point(364, 271)
        Me.chkRetainDocumentID.Name = ba.avy
        Me.chkRetainDocumentID.Size = New System.Drawing.Size(223, 17)
        Me.chkRetainDocumentID.TabIndex = 66
        Me.chkRetainDocumentID.Text = ba.avz
        Me.chkRetainDocumentID.UseVisualStyleBackColor = True
        '
        'chkRetainListItemID
        '
        Me.chkRetainListItemID.AutoSize = True
        Me.chkRetainListItemID.Checked = True
        Me.chkRetainListItemID.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRetainListItemID.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRetainListItemID.Location = New System.Drawing.Point(12, 354)
        Me.chkRetainListItemID.Name = ba.awa
        Me.chkRetainListItemID.Size = New System.Drawing.Size(213, 17)
        Me.chkRetainListItemID.TabIndex = 58
        Me.chkRetainListItemID.Text = ba.awb
        Me.chkRetainListItemID.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(ba.acf(), 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(235, 352)
        Me.Label1.Name = ba.М
        Me.Label1.Size = New System.Drawing.Size(22, 9)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = ba.awc
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(7, 415)
        Me.Label4.Name = ba.abx
        Me.Label4.Size = New System.Drawing.Size(42, 13)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = ba.awd
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(52, 415)
        Me.Label5.Name = ba.anx
        Me.Label5.Size = New System.Drawing.Size(337, 13)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = ba.awe
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(52, 434)
        Me.Label6.Name = ba.awf
        Me.Label6.Size = New System.Drawing.Size(490, 13)
        Me.Label6.TabIndex = 49
        Me.Label6.Text = ba.awg
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font(ba.acf(), 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(120, 291)
        Me.Label8.Name = ba.awh
        Me.Label8.Size = New System.Drawing.Size(22, 9)
        Me.Label8.TabIndex = 47
        Me.Label8.Text = ba.awi
        '
        'chkListPermission
        '
        Me.chkListPermission.AutoSize = True
        Me.chkListPermission.Checked = True
        Me.chkListPermission.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkListPermission.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkListPermission.Location = New System.Drawing.Point(12, 291)
        Me.chkListPermission.Name = ba.awj
        Me.chkListPermission.Size = New System.Drawing.Size(100, 17)
        Me.chkListPermission.TabIndex = 55
        Me.chkListPermission.Text = ba.awk
        Me.chkListPermission.UseVisualStyleBackColor = True
        '
        'chkListWebPart
        '
        Me.chkListWebPart.AutoSize = True
        Me.chkListWebPart.Checked = True
        Me.chkListWebPart.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkListWebPart.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkListWebPart.Location = New System.Drawing.Point(12, 250)
        Me.chkListWebPart.Name = ba.awl
        Me.chkListWebPart.Size = New System.Drawing.Size(125, 17)
        Me.chkListWebPart.TabIndex = 53
        Me.chkListWebPart.Text = ba.awm
        Me.chkListWebPart.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(89, 12)
        Me.GroupBox3.Name = ba.ty
        Me.GroupBox3.Size = New System.Drawing.Size(620, 2)
        Me.GroupBox3.TabIndex = 53
        Me.GroupBox3.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(4, 5)
        Me.Label9.Name = ba.awn
        Me.Label9.Size = New System.Drawing.Size(84, 13)
        Me.Label9.TabIndex = 54
        Me.Label9.Text = ba.awo
        '
        'TopLinksCheckBox
        '
        Me.TopLinksCheckBox.AutoSize = True
        Me.TopLinksCheckBox.Checked = True
        Me.TopLinksCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TopLinksCheckBox.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TopLinksCheckBox.Location = New System.Drawing.Point(364, 78)
        Me.TopLinksCheckBox.Name = ba.awp
        Me.TopLinksCheckBox.Size = New System.Drawing.Size(239, 17)
        Me.TopLinksCheckBox.TabIndex = 51
        Me.TopLinksCheckBox.Text = ba.awq
        Me.TopLinksCheckBox.UseVisualStyleBackColor = True
        '
        'chkMasterPages
        '
        Me.chkMasterPages.AutoSize = True
        Me.chkMasterPages.Checked = True
        Me.chkMasterPages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMasterPages.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMasterPages.Location = New System.Drawing.Point(10, 36)
        Me.chkMasterPages.Name = ba.awr
        Me.chkMasterPages.Size = New System.Drawing.Size(195, 17)
        Me.chkMasterPages.TabIndex = 40
        Me.chkMasterPages.Text = ba.aws
        Me.chkMasterPages.UseVisualStyleBackColor = True
        '
        'chkHomePage
        '
        Me.chkHomePage.AutoSize = True
        Me.chkHomePage.Checked = True
        Me.chkHomePage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHomePage.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHomePage.Location = New System.Drawing.Point(10, 57)
        Me.chkHomePage.Name = ba.awt
        Me.chkHomePage.Size = New System.Drawing.Size(265, 17)
        Me.chkHomePage.TabIndex = 42
        Me.chkHomePage.Text = ba.awu
        Me.chkHomePage.UseVisualStyleBackColor = True
        '
        'chkThemes
        '
        Me.chkThemes.AutoSize = True
        Me.chkThemes.Checked = True
        Me.chkThemes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkThemes.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkThemes.Location = New System.Drawing.Point(10, 78)
        Me.chkThemes.Name = ba.awv
        Me.chkThemes.Size = New System.Drawing.Size(168, 17)
        Me.chkThemes.TabIndex = 43
        Me.chkThemes.Text = ba.aww
        Me.chkThemes.UseVisualStyleBackColor = True
        '
        'chkWebparts
        '
        Me.chkWebparts.AutoSize = True
        Me.chkWebparts.Checked = True
        Me.chkWebparts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWebparts.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWebparts.Location = New System.Drawing.Point(10, 99)
        Me.chkWebparts.Name = ba.awx
        Me.chkWebparts.Size = New System.Drawing.Size(125, 17)
        Me.chkWebparts.TabIndex = 44
        Me.chkWebparts.Text = ba.awm
        Me.chkWebparts.UseVisualStyleBackColor = True
        '
        'chkWorkflows
        '
        Me.chkWorkflows.AutoSize = True
        Me.chkWorkflows.Checked = True
        Me.chkWorkflows.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWorkflows.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWorkflows.Location = New System.Drawing.Point(364, 121)
        Me.chkWorkflows.Name = ba.awy
        Me.chkWorkflows.Size = New System.Drawing.Size(76, 17)
        Me.chkWorkflows.TabIndex = 45
        Me.chkWorkflows.Text = ba.awz
        Me.chkWorkflows.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(ba.acf(), 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(118, 142)
        Me.Label2.Name = ba.П
        Me.Label2.Size = New System.Drawing.Size(22, 9)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = ba.awi
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font(ba.acf(), 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(94, 121)
        Me.Label3.Name = ba.ahk
        Me.Label3.Size = New System.Drawing.Size(22, 9)
        Me.Label3.TabIndex = 63
        Me.Label3.Text = ba.awc
        '
        'chkAlerts
        '
        Me.chkAlerts.AutoSize = True
        Me.chkAlerts.Checked = True
        Me.chkAlerts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAlerts.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlerts.Location = New System.Drawing.Point(10, 120)
        Me.chkAlerts.Name = ba.axa
        Me.chkAlerts.Size = New System.Drawing.Size(77, 17)
        Me.chkAlerts.TabIndex = 46
        Me.chkAlerts.Text = ba.axb
        Me.chkAlerts.UseVisualStyleBackColor = True
        '
        'chkPermissions
        '
        Me.chkPermissions.AutoSize = True
        Me.chkPermissions.Checked = True
        Me.chkPermissions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPermissions.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPermissions.Location = New System.Drawing.Point(10, 141)
        Me.chkPermissions.Name = ba.axc
        Me.chkPermissions.Size = New System.Drawing.Size(102, 17)
        Me.chkPermissions.TabIndex = 47
        Me.chkPermissions.Text = ba.axd
        Me.chkPermissions.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 220)
        Me.Label10.Name = ba.axe
        Me.Label10.Size = New System.Drawing.Size(82, 13)
        Me.Label10.TabIndex = 66
        Me.Label10.Text = ba.axf
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(89, 227)
        Me.GroupBox1.Name = ba.θ
        Me.GroupBox1.Size = New System.Drawing.Size(620, 2)
        Me.GroupBox1.TabIndex = 65
        Me.GroupBox1.TabStop = False
        '
        'ListQuickCheckBox
        '
        Me.ListQuickCheckBox.AutoSize = True
        Me.ListQuickCheckBox.Checked = True
        Me.ListQuickCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ListQuickCheckBox.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListQuickCheckBox.Location = New System.Drawing.Point(364, 291)
        Me.ListQuickCheckBox.Name = ba.axg
        Me.ListQuickCheckBox.Size = New System.Drawing.Size(281, 17)
        Me.ListQuickCheckBox.TabIndex = 67
        Me.ListQuickCheckBox.Text = ba.axh
        Me.ListQuickCheckBox.UseVisualStyleBackColor = True
        '
        'QuickLaunchCheckBox
        '
        Me.QuickLaunchCheckBox.AutoSize = True
        Me.QuickLaunchCheckBox.Checked = True
        Me.QuickLaunchCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.QuickLaunchCheckBox.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QuickLaunchCheckBox.Location = New System.Drawing.Point(364, 98)
        Me.QuickLaunchCheckBox.Name = ba.axi
        Me.QuickLaunchCheckBox.Size = New System.Drawing.Size(225, 17)
        Me.QuickLaunchCheckBox.TabIndex = 52
        Me.QuickLaunchCheckBox.Text = ba.axj
        Me.QuickLaunchCheckBox.UseVisualStyleBackColor = True
        '
        'ChkContentTypes
        '
        Me.ChkContentTypes.AutoSize = True
        Me.ChkContentTypes.Checked = True
        Me.ChkContentTypes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkContentTypes.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkContentTypes.Location = New System.Drawing.Point(12, 333)
        Me.ChkContentTypes.Name = ba.axk
        Me.ChkContentTypes.Size = New System.Drawing.Size(95, 17)
        Me.ChkContentTypes.TabIndex = 57
        Me.ChkContentTypes.Text = ba.axl
        Me.ChkContentTypes.UseVisualStyleBackColor = True
        '
        'ChkFeatures
        '
        Me.ChkFeatures.AutoSize = True
        Me.ChkFeatures.Checked = True
        Me.ChkFeatures.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkFeatures.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkFeatures.Location = New System.Drawing.Point(11, 162)
        Me.ChkFeatures.Name = ba.axm
        Me.ChkFeatures.Size = New System.Drawing.Size(88, 17)
        Me.ChkFeatures.TabIndex = 48
        Me.ChkFeatures.Text = ba.axn
        Me.ChkFeatures.UseVisualStyleBackColor = True
        '
        'FeatureExclusionButton
        '
        Me.FeatureExclusionButton.Location = New System.Drawing.Point(139, 158)
        Me.FeatureExclusionButton.Name = ba.axo
        Me.FeatureExclusionButton.Size = New System.Drawing.Size(154, 23)
        Me.FeatureExclusionButton.TabIndex = 69
        Me.FeatureExclusionButton.Text = ba.axp
        Me.FeatureExclusionButton.UseVisualStyleBackColor = True
        '
        'ChkColumns
        '
        Me.ChkColumns.AutoSize = True
        Me.ChkColumns.Checked = True
        Me.ChkColumns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkColumns.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkColumns.Location = New System.Drawing.Point(12, 312)
        Me.ChkColumns.Name = ba.axq
        Me.ChkColumns.Size = New System.Drawing.Size(66, 17)
        Me.ChkColumns.TabIndex = 56
        Me.ChkColumns.Text = ba.axr
        Me.ChkColumns.UseVisualStyleBackColor = True
        '
        'ViewExclusionButton
        '
        Me.ViewExclusionButton.Location = New System.Drawing.Point(139, 264)
        Me.ViewExclusionButton.Name = ba.axs
        Me.ViewExclusionButton.Size = New System.Drawing.Size(154, 25)
        Me.ViewExclusionButton.TabIndex = 73
        Me.ViewExclusionButton.Text = ba.axp
        Me.ViewExclusionButton.UseVisualStyleBackColor = True
        '
        'ColumnExclusionButton
        '
        Me.ColumnExclusionButton.Location = New System.Drawing.Point(139, 306)
        Me.ColumnExclusionButton.Name = ba.axt
        Me.ColumnExclusionButton.Size = New System.Drawing.Size(154, 25)
        Me.ColumnExclusionButton.TabIndex = 74
        Me.ColumnExclusionButton.Text = ba.axp
        Me.ColumnExclusionButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(347, 24)
        Me.GroupBox2.Name = ba.Ы
        Me.GroupBox2.Size = New System.Drawing.Size(2, 185)
        Me.GroupBox2.TabIndex = 76
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = ba.Ы
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(347, 236)
        Me.GroupBox4.Name = ba.axu
        Me.GroupBox4.Size = New System.Drawing.Size(2, 140)
        Me.GroupBox4.TabIndex = 77
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = ba.axu
        '
        'chkListWorkflows
        '
        Me.chkListWorkflows.AutoSize = True
        Me.chkListWorkflows.Checked = True
        Me.chkListWorkflows.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkListWorkflows.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkListWorkflows.Location = New System.Drawing.Point(364, 312)
        Me.chkListWorkflows.Name = ba.axv
        Me.chkListWorkflows.Size = New System.Drawing.Size(76, 17)
        Me.chkListWorkflows.TabIndex = 59
        Me.chkListWorkflows.Text = ba.awz
        Me.chkListWorkflows.UseVisualStyleBackColor = True
        '
        'chkListRootDocuments
        '
        Me.chkListRootDocuments.AutoSize = True
        Me.chkListRootDocuments.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkListRootDocuments.Location = New System.Drawing.Point(364, 250)
        Me.chkListRootDocuments.Name = ba.axw
        Me.chkListRootDocuments.Size = New System.Drawing.Size(129, 17)
        Me.chkListRootDocuments.TabIndex = 60
        Me.chkListRootDocuments.Text = ba.axx
        Me.chkListRootDocuments.UseVisualStyleBackColor = True
        '
        'ChkSiteContentTypes
        '
        Me.ChkSiteContentTypes.AutoSize = True
        Me.ChkSiteContentTypes.Checked = True
        Me.ChkSiteContentTypes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkSiteContentTypes.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkSiteContentTypes.Location = New System.Drawing.Point(364, 36)
        Me.ChkSiteContentTypes.Name = ba.axy
        Me.ChkSiteContentTypes.Size = New System.Drawing.Size(95, 17)
        Me.ChkSiteContentTypes.TabIndex = 49
        Me.ChkSiteContentTypes.Text = ba.axl
        Me.ChkSiteContentTypes.UseVisualStyleBackColor = True
        '
        'chkSiteRootDocuments
        '
        Me.chkSiteRootDocuments.AutoSize = True
        Me.chkSiteRootDocuments.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSiteRootDocuments.Location = New System.Drawing.Point(364, 57)
        Me.chkSiteRootDocuments.Name = ba.axz
        Me.chkSiteRootDocuments.Size = New System.Drawing.Size(129, 17)
        Me.chkSiteRootDocuments.TabIndex = 50
        Me.chkSiteRootDocuments.Text = ba.axx
        Me.chkSiteRootDocuments.UseVisualStyleBackColor = True
        '
        'chkListWorkflowHistory
        '
        Me.chkListWorkflowHistory.AutoSize = True
        Me.chkListWorkflowHistory.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkListWorkflowHistory.Location = New System.Drawing.Point(383, 335)
        Me.chkListWorkflowHistory.Name = ba.aya
        Me.chkListWorkflowHistory.Size = New System.Drawing.Size(104, 17)
        Me.chkListWorkflowHistory.TabIndex = 82
        Me.chkListWorkflowHistory.Text = ba.ayb
        Me.chkListWorkflowHistory.UseVisualStyleBackColor = True
        '
        'chkWorkflowHistory
        '
        Me.chkWorkflowHistory.AutoSize = True
        Me.chkWorkflowHistory.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWorkflowHistory.Location = New System.Drawing.Point(383, 144)
        Me.chkWorkflowHistory.Name = ba.ayc
        Me.chkWorkflowHistory.Size = New System.Drawing.Size(104, 17)
        Me.chkWorkflowHistory.TabIndex = 83
        Me.chkWorkflowHistory.Text = ba.ayb
        Me.chkWorkflowHistory.UseVisualStyleBackColor = True
        '
        'SiteSelectAllCheckBox
        '
        Me.SiteSelectAllCheckBox.AutoSize = True
        Me.SiteSelectAllCheckBox.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SiteSelectAllCheckBox.Location = New System.Drawing.Point(624, 204)
        Me.SiteSelectAllCheckBox.Name = ba.ayd
        Me.SiteSelectAllCheckBox.Size = New System.Drawing.Size(70, 17)
        Me.SiteSelectAllCheckBox.TabIndex = 84
        Me.SiteSelectAllCheckBox.Text = ba.aye
        Me.SiteSelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'ListSelectAllCheckBox
        '
        Me.ListSelectAllCheckBox.AutoSize = True
        Me.ListSelectAllCheckBox.Font = New System.Drawing.Font(ba.acf(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListSelectAllCheckBox.Location = New System.Drawing.Point(624, 359)
        Me.ListSelectAllCheckBox.Name = ba.ayf
        Me.ListSelectAllCheckBox.Size = New System.Drawing.Size(70, 17)
        Me.ListSelectAllCheckBox.TabIndex = 85
        Me.ListSelectAllCheckBox.Text = ba.aye
        Me.ListSelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'imgSelectedSite
        '
        Me.imgSelectedSite.Location = New System.Drawing.Point(493, 56)
        Me.imgSelectedSite.Name = ba.ayg
        Me.imgSelectedSite.Size = New System.Drawing.Size(16, 16)
        Me.imgSelectedSite.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgSelectedSite.TabIndex = 86
        Me.imgSelectedSite.TabStop = False
        Me.TemplateToolTip.SetToolTip(Me.imgSelectedSite, ba.ayh)
        '
        'ListRootPictureBox
        '
        Me.ListRootPictureBox.Location = New System.Drawing.Point(493, 249)
        Me.ListRootPictureBox.Name = ba.ayi
        Me.ListRootPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.ListRootPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ListRootPictureBox.TabIndex = 87
        Me.ListRootPictureBox.TabStop = False
        Me.TemplateToolTip.SetToolTip(Me.ListRootPictureBox, ba.ayj)
        '
        'TemplateToolTip
        '
        Me.TemplateToolTip.IsBalloon = True
        '
        'WebPageSettingsView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListRootPictureBox)
        Me.Controls.Add(Me.imgSelectedSite)
        Me.Controls.Add(Me.ListSelectAllCheckBox)
        Me.Controls.Add(Me.SiteSelectAllCheckBox)
        Me.Controls.Add(Me.chkWorkflowHistory)
        Me.Controls.Add(Me.chkListWorkflowHistory)
        Me.Controls.Add(Me.chkSiteRootDocuments)
        Me.Controls.Add(Me.ChkSiteContentTypes)
        Me.Controls.Add(Me.chkListRootDocuments)
        Me.Controls.Add(Me.chkListWorkflows)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ColumnExclusionButton)
        Me.Controls.Add(Me.ViewExclusionButton)
        Me.Controls.Add(Me.ChkColumns)
        Me.Controls.Add(Me.FeatureExclusionButton)
        Me.Controls.Add(Me.ChkFeatures)
        Me.Controls.Add(Me.ChkContentTypes)
        Me.Controls.Add(Me.QuickLaunchCheckBox)
        Me.Controls.Add(Me.ListQuickCheckBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.chkListPermission)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkListWebPart)
        Me.Controls.Add(Me.chkViews)
        Me.Controls.Add(Me.TopLinksCheckBox)
        Me.Controls.Add(Me.chkRetainDocumentID)
        Me.Controls.Add(Me.chkMasterPages)
        Me.Controls.Add(Me.chkRetainListItemID)
        Me.Controls.Add(Me.chkHomePage)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkThemes)
        Me.Controls.Add(Me.chkWebparts)
        Me.Controls.Add(Me.chkWorkflows)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.chkAlerts)
        Me.Controls.Add(Me.chkPermissions)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Description = ba.ayk
        Me.Name = ba.avv
        Me.Size = New System.Drawing.Size(697, 482)
        Me.Title = ba.ayl
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgSelectedSite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListRootPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkViews As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetainDocumentID As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetainListItemID As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkListWebPart As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkListPermission As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TopLinksCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkMasterPages As System.Windows.Forms.CheckBox
    Friend WithEvents chkHomePage As System.Windows.Forms.CheckBox
    Friend WithEvents chkThemes As System.Windows.Forms.CheckBox
    Friend WithEvents chkWebparts As System.Windows.Forms.CheckBox
    Friend WithEvents chkWorkflows As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkAlerts As System.Windows.Forms.CheckBox
    Friend WithEvents chkPermissions As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ListQuickCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents QuickLaunchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ChkContentTypes As System.Windows.Forms.CheckBox
    Friend WithEvents ChkFeatures As System.Windows.Forms.CheckBox
    Friend WithEvents FeatureExclusionButton As System.Windows.Forms.Button
    Friend WithEvents ChkColumns As System.Windows.Forms.CheckBox
    Friend WithEvents ViewExclusionButton As System.Windows.Forms.Button
    Friend WithEvents ColumnExclusionButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkListWorkflows As System.Windows.Forms.CheckBox
    Friend WithEvents chkListRootDocuments As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSiteContentTypes As System.Windows.Forms.CheckBox
    Friend WithEvents chkSiteRootDocuments As System.Windows.Forms.CheckBox
    Friend WithEvents chkListWorkflowHistory As System.Windows.Forms.CheckBox
    Friend WithEvents chkWorkflowHistory As System.Windows.Forms.CheckBox
    Friend WithEvents SiteSelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ListSelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents imgSelectedSite As System.Windows.Forms.PictureBox
    Friend WithEvents ListRootPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TemplateToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
