Namespace Pelvera.XPlica.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebSettings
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
        Me.components = New System.ComponentModel.Container()
        Me.chkSiteRootDocuments = New System.Windows.Forms.CheckBox()
        Me.ChkSiteContentTypes = New System.Windows.Forms.CheckBox()
        Me.chkListRootDocuments = New System.Windows.Forms.CheckBox()
        Me.chkListWorkflows = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ChkColumns = New System.Windows.Forms.CheckBox()
        Me.ChkFeatures = New System.Windows.Forms.CheckBox()
        Me.ChkContentTypes = New System.Windows.Forms.CheckBox()
        Me.QuickLaunchCheckBox = New System.Windows.Forms.CheckBox()
        Me.ListQuickCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkListPermission = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkListWebPart = New System.Windows.Forms.CheckBox()
        Me.chkViews = New System.Windows.Forms.CheckBox()
        Me.TopLinksCheckBox = New System.Windows.Forms.CheckBox()
        Me.chkRetainDocumentID = New System.Windows.Forms.CheckBox()
        Me.chkMasterPages = New System.Windows.Forms.CheckBox()
        Me.chkRetainListItemID = New System.Windows.Forms.CheckBox()
        Me.chkHomePage = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkThemes = New System.Windows.Forms.CheckBox()
        Me.chkWebparts = New System.Windows.Forms.CheckBox()
        Me.chkWorkflows = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkAlerts = New System.Windows.Forms.CheckBox()
        Me.chkPermissions = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.chkWorkflowHistory = New System.Windows.Forms.CheckBox()
        Me.chkListWorkflowHistory = New System.Windows.Forms.CheckBox()
        Me.SitePanel = New System.Windows.Forms.Panel()
        Me.imgSelectedSite = New System.Windows.Forms.PictureBox()
        Me.SiteSelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ListRootPictureBox = New System.Windows.Forms.PictureBox()
        Me.ListSelectAllCheckBox = New System.Windows.Forms.CheckBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TemplateToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SitePanel.SuspendLayout()
        CType(Me.imgSelectedSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.ListRootPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkSiteRootDocuments
        '
        Me.chkSiteRootDocuments.AutoSize = True
        Me.chkSiteRootDocuments.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkSiteRootDocuments.Location = New System.Drawing.Point(424, 56)
        Me.chkSiteRootDocuments.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkSiteRootDocuments.Name = ba.axz()
        Me.chkSiteRootDocuments.Size = New System.Drawing.Size(153, 21)
        Me.chkSiteRootDocuments.TabIndex = 96
        Me.chkSiteRootDocuments.Text = ba.axx()
        Me.chkSiteRootDocuments.UseVisualStyleBackColor = True
        '
        'ChkSiteContentTypes
        '
        Me.ChkSiteContentTypes.AutoSize = True
        Me.ChkSiteContentTypes.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.ChkSiteContentTypes.Location = New System.Drawing.Point(424, 28)
        Me.ChkSiteContentTypes.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ChkSiteContentTypes.Name = ba.axy()
        Me.ChkSiteContentTypes.Size = New System.Drawing.Size(110, 21)
        Me.ChkSiteContentTypes.TabIndex = 94
        Me.ChkSiteContentTypes.Text = ba.axl()
        Me.ChkSiteContentTypes.UseVisualStyleBackColor = True
        '
        'chkListRootDocuments
        '
        Me.chkListRootDocuments.AutoSize = True
        Me.chkListRootDocuments.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkListRootDocuments.Location = New System.Drawing.Point(424, 35)
        Me.chkListRootDocuments.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkListRootDocuments.Name = ba.axw()
        Me.chkListRootDocuments.Size = New System.Drawing.Size(153, 21)
        Me.chkListRootDocuments.TabIndex = 108
        Me.chkListRootDocuments.Text = ba.axx()
        Me.chkListRootDocuments.UseVisualStyleBackColor = True
        '
        'chkListWorkflows
        '
        Me.chkListWorkflows.AutoSize = True
        Me.chkListWorkflows.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkListWorkflows.Location = New System.Drawing.Point(424, 116)
        Me.chkListWorkflows.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkListWorkflows.Name = ba.axv()
        Me.chkListWorkflows.Size = New System.Drawing.Size(88, 21)
        Me.chkListWorkflows.TabIndex = 107
        Me.chkListWorkflows.Text = ba.awz()
        Me.chkListWorkflows.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(399, 21)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox4.Name = ba.axu()
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox4.Size = New System.Drawing.Size(2, 183)
        Me.GroupBox4.TabIndex = 119
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = ba.axu()
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(400, 11)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Name = ba.Ы()
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(2, 200)
        Me.GroupBox2.TabIndex = 118
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = ba.Ы()
        '
        'ChkColumns
        '
        Me.ChkColumns.AutoSize = True
        Me.ChkColumns.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.ChkColumns.Location = New System.Drawing.Point(13, 116)
        Me.ChkColumns.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ChkColumns.Name = ba.axq()
        Me.ChkColumns.Size = New System.Drawing.Size(77, 21)
        Me.ChkColumns.TabIndex = 104
        Me.ChkColumns.Text = ba.axr()
        Me.ChkColumns.UseVisualStyleBackColor = True
        '
        'ChkFeatures
        '
        Me.ChkFeatures.AutoSize = True
        Me.ChkFeatures.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.ChkFeatures.Location = New System.Drawing.Point(14, 188)
        Me.ChkFeatures.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ChkFeatures.Name = ba.axm()
        Me.ChkFeatures.Size = New System.Drawing.Size(101, 21)
        Me.ChkFeatures.TabIndex = 92
        Me.ChkFeatures.Text = ba.axn()
        Me.ChkFeatures.UseVisualStyleBackColor = True
        '
        'ChkContentTypes
        '
        Me.ChkContentTypes.AutoSize = True
        Me.ChkContentTypes.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.ChkContentTypes.Location = New System.Drawing.Point(13, 144)
        Me.ChkContentTypes.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ChkContentTypes.Name = ba.axk()
        Me.ChkContentTypes.Size = New System.Drawing.Size(110, 21)
        Me.ChkContentTypes.TabIndex = 105
        Me.ChkContentTypes.Text = ba.axl()
        Me.ChkContentTypes.UseVisualStyleBackColor = True
        '
        'QuickLaunchCheckBox
        '
        Me.QuickLaunchCheckBox.AutoSize = True
        Me.QuickLaunchCheckBox.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.QuickLaunchCheckBox.Location = New System.Drawing.Point(424, 109)
        Me.QuickLaunchCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.QuickLaunchCheckBox.Name = ba.axi()
        Me.QuickLaunchCheckBox.Size = New System.Drawing.Size(259, 21)
        Me.QuickLaunchCheckBox.TabIndex = 98
        Me.QuickLaunchCheckBox.Text = ba.axj()
        Me.QuickLaunchCheckBox.UseVisualStyleBackColor = True
        '
        'ListQuickCheckBox
        '
        Me.ListQuickCheckBox.AutoSize = True
        Me.ListQuickCheckBox.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.ListQuickCheckBox.Location = New System.Drawing.Point(424, 89)
        Me.ListQuickCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ListQuickCheckBox.Name = ba.axg()
        Me.ListQuickCheckBox.Size = New System.Drawing.Size(330, 21)
        Me.ListQuickCheckBox.TabIndex = 114
        Me.ListQuickCheckBox.Text = ba.axh()
        Me.ListQuickCheckBox.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font(ba.acf(), 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(128, 89)
        Me.Label8.Name = ba.awh()
        Me.Label8.Size = New System.Drawing.Size(22, 9)
        Me.Label8.TabIndex = 89
        Me.Label8.Text = ba.awi()
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font(ba.dtx(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 7)
        Me.Label10.Name = ba.axe()
        Me.Label10.Size = New System.Drawing.Size(90, 17)
        Me.Label10.TabIndex = 112
        Me.Label10.Text = ba.axf()
        '
        'chkListPermission
        '
        Me.chkListPermission.AutoSize = True
        Me.chkListPermission.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkListPermission.Location = New System.Drawing.Point(13, 89)
        Me.chkListPermission.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkListPermission.Name = ba.awj()
        Me.chkListPermission.Size = New System.Drawing.Size(119, 21)
        Me.chkListPermission.TabIndex = 103
        Me.chkListPermission.Text = ba.awk()
        Me.chkListPermission.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(103, 16)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Name = ba.θ()
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox1.Size = New System.Drawing.Size(723, 3)
        Me.GroupBox1.TabIndex = 111
        Me.GroupBox1.TabStop = False
        '
        'chkListWebPart
        '
        Me.chkListWebPart.AutoSize = True
        Me.chkListWebPart.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkListWebPart.Location = New System.Drawing.Point(13, 35)
        Me.chkListWebPart.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkListWebPart.Name = ba.awl()
        Me.chkListWebPart.Size = New System.Drawing.Size(146, 21)
        Me.chkListWebPart.TabIndex = 99
        Me.chkListWebPart.Text = ba.awm()
        Me.chkListWebPart.UseVisualStyleBackColor = True
        '
        'chkViews
        '
        Me.chkViews.AutoSize = True
        Me.chkViews.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkViews.Location = New System.Drawing.Point(13, 63)
        Me.chkViews.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkViews.Name = ba.avw()
        Me.chkViews.Size = New System.Drawing.Size(83, 21)
        Me.chkViews.TabIndex = 102
        Me.chkViews.Text = ba.avx()
        Me.chkViews.UseVisualStyleBackColor = True
        '
        'TopLinksCheckBox
        '
        Me.TopLinksCheckBox.AutoSize = True
        Me.TopLinksCheckBox.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.TopLinksCheckBox.Location = New System.Drawing.Point(424, 83)
        Me.TopLinksCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TopLinksCheckBox.Name = ba.awp()
        Me.TopLinksCheckBox.Size = New System.Drawing.Size(284, 21)
        Me.TopLinksCheckBox.TabIndex = 97
        Me.TopLinksCheckBox.Text = ba.awq()
        Me.TopLinksCheckBox.UseVisualStyleBackColor = True
        '
        'chkRetainDocumentID
        '
        Me.chkRetainDocumentID.AutoSize = True
        Me.chkRetainDocumentID.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkRetainDocumentID.Location = New System.Drawing.Point(424, 63)
        Me.chkRetainDocumentID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkRetainDocumentID.Name = ba.avy()
        Me.chkRetainDocumentID.Size = New System.Drawing.Size(269, 21)
        Me.chkRetainDocumentID.TabIndex = 113
        Me.chkRetainDocumentID.Text = ba.avz()
        Me.chkRetainDocumentID.UseVisualStyleBackColor = True
        '
        'chkMasterPages
        '
        Me.chkMasterPages.AutoSize = True
        Me.chkMasterPages.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkMasterPages.Location = New System.Drawing.Point(13, 28)
        Me.chkMasterPages.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkMasterPages.Name = ba.awr()
        Me.chkMasterPages.Size = New System.Drawing.Size(231, 21)
        Me.chkMasterPages.TabIndex = 82
        Me.chkMasterPages.Text = ba.aws()
        Me.chkMasterPages.UseVisualStyleBackColor = True
        '
        'chkRetainListItemID
        '
        Me.chkRetainListItemID.AutoSize = True
        Me.chkRetainListItemID.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkRetainListItemID.Location = New System.Drawing.Point(13, 171)
        Me.chkRetainListItemID.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkRetainListItemID.Name = ba.awa()
        Me.chkRetainListItemID.Size = New System.Drawing.Size(258, 21)
        Me.chkRetainListItemID.TabIndex = 106
        Me.chkRetainListItemID.Text = ba.awb()
        Me.chkRetainListItemID.UseVisualStyleBackColor = True
        '
        'chkHomePage
        '
        Me.chkHomePage.AutoSize = True
        Me.chkHomePage.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkHomePage.Location = New System.Drawing.Point(13, 56)
        Me.chkHomePage.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkHomePage.Name = ba.awt()
        Me.chkHomePage.Size = New System.Drawing.Size(317, 21)
        Me.chkHomePage.TabIndex = 83
        Me.chkHomePage.Text = ba.awu()
        Me.chkHomePage.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font(ba.acf(), 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(269, 171)
        Me.Label1.Name = ba.М()
        Me.Label1.Size = New System.Drawing.Size(22, 9)
        Me.Label1.TabIndex = 85
        Me.Label1.Text = ba.awc()
        '
        'chkThemes
        '
        Me.chkThemes.AutoSize = True
        Me.chkThemes.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkThemes.Location = New System.Drawing.Point(13, 83)
        Me.chkThemes.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkThemes.Name = ba.awv()
        Me.chkThemes.Size = New System.Drawing.Size(196, 21)
        Me.chkThemes.TabIndex = 84
        Me.chkThemes.Text = ba.aww()
        Me.chkThemes.UseVisualStyleBackColor = True
        '
        'chkWebparts
        '
        Me.chkWebparts.AutoSize = True
        Me.chkWebparts.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkWebparts.Location = New System.Drawing.Point(13, 109)
        Me.chkWebparts.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkWebparts.Name = ba.awx()
        Me.chkWebparts.Size = New System.Drawing.Size(146, 21)
        Me.chkWebparts.TabIndex = 86
        Me.chkWebparts.Text = ba.awm()
        Me.chkWebparts.UseVisualStyleBackColor = True
        '
        'chkWorkflows
        '
        Me.chkWorkflows.AutoSize = True
        Me.chkWorkflows.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkWorkflows.Location = New System.Drawing.Point(424, 135)
        Me.chkWorkflows.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkWorkflows.Name = ba.awy()
        Me.chkWorkflows.Size = New System.Drawing.Size(88, 21)
        Me.chkWorkflows.TabIndex = 87
        Me.chkWorkflows.Text = ba.awz()
        Me.chkWorkflows.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font(ba.acf(), 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(129, 163)
        Me.Label2.Name = ba.П()
        Me.Label2.Size = New System.Drawing.Size(22, 9)
        Me.Label2.TabIndex = 109
        Me.Label2.Text = ba.awi()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font(ba.acf(), 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(102, 136)
        Me.Label3.Name = ba.ahk()
        Me.Label3.Size = New System.Drawing.Size(22, 9)
        Me.Label3.TabIndex = 110
        Me.Label3.Text = ba.awc()
        '
        'chkAlerts
        '
        Me.chkAlerts.AutoSize = True
        Me.chkAlerts.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkAlerts.Location = New System.Drawing.Point(13, 135)
        Me.chkAlerts.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkAlerts.Name = ba.axa()
        Me.chkAlerts.Size = New System.Drawing.Size(91, 21)
        Me.chkAlerts.TabIndex = 88
        Me.chkAlerts.Text = ba.axb()
        Me.chkAlerts.UseVisualStyleBackColor = True
        '
        'chkPermissions
        '
        Me.chkPermissions.AutoSize = True
        Me.chkPermissions.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkPermissions.Location = New System.Drawing.Point(13, 162)
        Me.chkPermissions.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkPermissions.Name = ba.axc()
        Me.chkPermissions.Size = New System.Drawing.Size(121, 21)
        Me.chkPermissions.TabIndex = 91
        Me.chkPermissions.Text = ba.axd()
        Me.chkPermissions.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font(ba.dtx(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = ba.awn()
        Me.Label9.Size = New System.Drawing.Size(91, 17)
        Me.Label9.TabIndex = 101
        Me.Label9.Text = ba.awo()
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(94, 9)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Name = ba.ty()
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox3.Size = New System.Drawing.Size(723, 3)
        Me.GroupBox3.TabIndex = 100
        Me.GroupBox3.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.Label6.Location = New System.Drawing.Point(60, 236)
        Me.Label6.Name = ba.awf()
        Me.Label6.Size = New System.Drawing.Size(603, 17)
        Me.Label6.TabIndex = 95
        Me.Label6.Text = ba.awg()
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.Label5.Location = New System.Drawing.Point(60, 211)
        Me.Label5.Name = ba.anx()
        Me.Label5.Size = New System.Drawing.Size(415, 17)
        Me.Label5.TabIndex = 93
        Me.Label5.Text = ba.awe()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font(ba.dtx(), 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(7, 211)
        Me.Label4.Name = ba.abx()
        Me.Label4.Size = New System.Drawing.Size(46, 17)
        Me.Label4.TabIndex = 90
        Me.Label4.Text = ba.awd()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox5)
        Me.Panel1.Controls.Add(Me.CancelButton)
        Me.Panel1.Controls.Add(Me.OKButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 528)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = ba.Ь()
        Me.Panel1.Size = New System.Drawing.Size(802, 41)
        Me.Panel1.TabIndex = 124
        '
        'GroupBox5
        '
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox5.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Name = ba.ebw()
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox5.Size = New System.Drawing.Size(802, 3)
        Me.GroupBox5.TabIndex = 101
        Me.GroupBox5.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(711, 7)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.CancelButton.Name = ba.wx()
        Me.CancelButton.Size = New System.Drawing.Size(87, 30)
        Me.CancelButton.TabIndex = 7
        Me.CancelButton.Text = ba.κ()
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OKButton.Location = New System.Drawing.Point(617, 7)
        Me.OKButton.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.OKButton.Name = ba.λ()
        Me.OKButton.Size = New System.Drawing.Size(87, 30)
        Me.OKButton.TabIndex = 6
        Me.OKButton.Text = ba.μ()
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'chkWorkflowHistory
        '
        Me.chkWorkflowHistory.AutoSize = True
        Me.chkWorkflowHistory.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkWorkflowHistory.Location = New System.Drawing.Point(446, 161)
        Me.chkWorkflowHistory.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkWorkflowHistory.Name = ba.ayc()
        Me.chkWorkflowHistory.Size = New System.Drawing.Size(125, 21)
        Me.chkWorkflowHistory.TabIndex = 125
        Me.chkWorkflowHistory.Text = ba.ayb()
        Me.chkWorkflowHistory.UseVisualStyleBackColor = True
        '
        'chkListWorkflowHistory
        '
        Me.chkListWorkflowHistory.AutoSize = True
        Me.chkListWorkflowHistory.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.chkListWorkflowHistory.Location = New System.Drawing.Point(446, 142)
        Me.chkListWorkflowHistory.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.chkListWorkflowHistory.Name = ba.aya()
        Me.chkListWorkflowHistory.Size = New System.Drawing.Size(125, 21)
        Me.chkListWorkflowHistory.TabIndex = 126
        Me.chkListWorkflowHistory.Text = ba.ayb()
        Me.chkListWorkflowHistory.UseVisualStyleBackColor = True
        '
        'SitePanel
        '
        Me.SitePanel.Controls.Add(Me.imgSelectedSite)
        Me.SitePanel.Controls.Add(Me.SiteSelectAllCheckBox)
        Me.SitePanel.Controls.Add(Me.Label9)
        Me.SitePanel.Controls.Add(Me.GroupBox3)
        Me.SitePanel.Controls.Add(Me.chkWorkflowHistory)
        Me.SitePanel.Controls.Add(Me.chkPermissions)
        Me.SitePanel.Controls.Add(Me.chkAlerts)
        Me.SitePanel.Controls.Add(Me.Label3)
        Me.SitePanel.Controls.Add(Me.Label2)
        Me.SitePanel.Controls.Add(Me.chkWorkflows)
        Me.SitePanel.Controls.Add(Me.chkWebparts)
        Me.SitePanel.Controls.Add(Me.chkSiteRootDocuments)
        Me.SitePanel.Controls.Add(Me.chkThemes)
        Me.SitePanel.Controls.Add(Me.ChkSiteContentTypes)
        Me.SitePanel.Controls.Add(Me.chkHomePage)
        Me.SitePanel.Controls.Add(Me.chkMasterPages)
        Me.SitePanel.Controls.Add(Me.TopLinksCheckBox)
        Me.SitePanel.Controls.Add(Me.QuickLaunchCheckBox)
        Me.SitePanel.Controls.Add(Me.GroupBox2)
        Me.SitePanel.Controls.Add(Me.ChkFeatures)
        Me.SitePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SitePanel.Location = New System.Drawing.Point(0, 0)
        Me.SitePanel.Name = ba.dwy()
        Me.SitePanel.Size = New System.Drawing.Size(802, 219)
        Me.SitePanel.TabIndex = 127
        '
        'imgSelectedSite
        '
        Me.imgSelectedSite.Location = New System.Drawing.Point(576, 59)
        Me.imgSelectedSite.Name = ba.ayg()
        Me.imgSelectedSite.Size = New System.Drawing.Size(16, 16)
        Me.imgSelectedSite.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.imgSelectedSite.TabIndex = 127
        Me.imgSelectedSite.TabStop = False
        Me.TemplateToolTip.SetToolTip(Me.imgSelectedSite, ba.ayh())
        '
        'SiteSelectAllCheckBox
        '
        Me.SiteSelectAllCheckBox.AutoSize = True
        Me.SiteSelectAllCheckBox.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.SiteSelectAllCheckBox.Location = New System.Drawing.Point(719, 194)
        Me.SiteSelectAllCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.SiteSelectAllCheckBox.Name = ba.ayd()
        Me.SiteSelectAllCheckBox.Size = New System.Drawing.Size(79, 21)
        Me.SiteSelectAllCheckBox.TabIndex = 126
        Me.SiteSelectAllCheckBox.Text = ba.aye()
        Me.SiteSelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel6)
        Me.Panel3.Controls.Add(Me.SitePanel)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = ba.ebm()
        Me.Panel3.Size = New System.Drawing.Size(802, 489)
        Me.Panel3.TabIndex = 128
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Panel4)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(0, 219)
        Me.Panel6.Name = ba.aom()
        Me.Panel6.Size = New System.Drawing.Size(802, 270)
        Me.Panel6.TabIndex = 130
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ListRootPictureBox)
        Me.Panel4.Controls.Add(Me.ListSelectAllCheckBox)
        Me.Panel4.Controls.Add(Me.Label10)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.chkListWorkflowHistory)
        Me.Panel4.Controls.Add(Me.Label5)
        Me.Panel4.Controls.Add(Me.Label6)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Controls.Add(Me.chkRetainListItemID)
        Me.Panel4.Controls.Add(Me.chkRetainDocumentID)
        Me.Panel4.Controls.Add(Me.chkListRootDocuments)
        Me.Panel4.Controls.Add(Me.chkViews)
        Me.Panel4.Controls.Add(Me.chkListWorkflows)
        Me.Panel4.Controls.Add(Me.chkListWebPart)
        Me.Panel4.Controls.Add(Me.GroupBox4)
        Me.Panel4.Controls.Add(Me.GroupBox1)
        Me.Panel4.Controls.Add(Me.ChkColumns)
        Me.Panel4.Controls.Add(Me.chkListPermission)
        Me.Panel4.Controls.Add(Me.ChkContentTypes)
        Me.Panel4.Controls.Add(Me.Label8)
        Me.Panel4.Controls.Add(Me.ListQuickCheckBox)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = ba.qy()
        Me.Panel4.Size = New System.Drawing.Size(802, 270)
        Me.Panel4.TabIndex = 129
        '
        'ListRootPictureBox
        '
        Me.ListRootPictureBox.Location = New System.Drawing.Point(576, 37)
        Me.ListRootPictureBox.Name = ba.ayi()
        Me.ListRootPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.ListRootPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ListRootPictureBox.TabIndex = 128
        Me.ListRootPictureBox.TabStop = False
        Me.TemplateToolTip.SetToolTip(Me.ListRootPictureBox, ba.ayj())
        '
        'ListSelectAllCheckBox
        '
        Me.ListSelectAllCheckBox.AutoSize = True
        Me.ListSelectAllCheckBox.Font = New System.Drawing.Font(ba.dtx(), 9.75!)
        Me.ListSelectAllCheckBox.Location = New System.Drawing.Point(719, 183)
        Me.ListSelectAllCheckBox.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ListSelectAllCheckBox.Name = ba.ayf()
        Me.ListSelectAllCheckBox.Size = New System.Drawing.Size(79, 21)
        Me.ListSelectAllCheckBox.TabIndex = 127
        Me.ListSelectAllCheckBox.Text = ba.aye()
        Me.ListSelectAllCheckBox.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Panel7)
        Me.Panel5.Controls.Add(Me.Panel2)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = ba.baz()
        Me.Panel5.Size = New System.Drawing.Size(802, 528)
        Me.Panel5.TabIndex = 130
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel3)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(0, 39)
        Me.Panel7.Name = ba.qo()
        Me.Panel7.Size = New System.Drawing.Size(802, 489)
        Me.Panel7.TabIndex = 130
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox6)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = ba.ot()
        Me.Panel2.Size = New System.Drawing.Size(802, 39)
        Me.Panel2.TabIndex = 129
        '
        'GroupBox6
        '
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox6.Location = New System.Drawing.Point(0, 36)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox6.Name = ba.dwz()
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.GroupBox6.Size = New System.Drawing.Size(802, 3)
        Me.GroupBox6.TabIndex = 101
        Me.GroupBox6.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = ba.bhj()
        Me.Label7.Size = New System.Drawing.Size(468, 17)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = ba.dxa()
        '
        'TemplateToolTip
        '
        Me.TemplateToolTip.IsBalloon = True
        '
        'WebSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(802, 569)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font(ba.dtx(), 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ba.dxb()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = ba.dxc()
        Me.Panel1.ResumeLayout(False)
        Me.SitePanel.ResumeLayout(False)
        Me.SitePanel.PerformLayout()
        CType(Me.imgSelectedSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.ListRootPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkSiteRootDocuments As System.Windows.Forms.CheckBox
    Friend WithEvents ChkSiteContentTypes As System.Windows.Forms.CheckBox
    Friend WithEvents chkListRootDocuments As System.Windows.Forms.CheckBox
    Friend WithEvents chkListWorkflows As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkColumns As System.Windows.Forms.CheckBox
    Friend WithEvents ChkFeatures As System.Windows.Forms.CheckBox
    Friend WithEvents ChkContentTypes As System.Windows.Forms.CheckBox
    Friend WithEvents QuickLaunchCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ListQuickCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents chkListPermission As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkListWebPart As System.Windows.Forms.CheckBox
    Friend WithEvents chkViews As System.Windows.Forms.CheckBox
    Friend WithEvents TopLinksCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetainDocumentID As System.Windows.Forms.CheckBox
    Friend WithEvents chkMasterPages As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetainListItemID As System.Windows.Forms.CheckBox
    Friend WithEvents chkHomePage As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkThemes As System.Windows.Forms.CheckBox
    Friend WithEvents chkWebparts As System.Windows.Forms.CheckBox
    Friend WithEvents chkWorkflows As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkAlerts As System.Windows.Forms.CheckBox
    Friend WithEvents chkPermissions As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents chkWorkflowHistory As System.Windows.Forms.CheckBox
    Friend WithEvents chkListWorkflowHistory As System.Windows.Forms.CheckBox
    Friend WithEvents SitePanel As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents SiteSelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ListSelectAllCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents imgSelectedSite As System.Windows.Forms.PictureBox
    Friend WithEvents ListRootPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TemplateToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
End Namespace
