<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MigrationProgressForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MigrationProgressForm))
        Me.ElapsedTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.PreparationProgress = New System.Windows.Forms.ProgressBar
        Me.MigrationProgress = New System.Windows.Forms.ProgressBar
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.MigProgressLabel = New System.Windows.Forms.Label
        Me.PrepProgressLabel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel30 = New System.Windows.Forms.Panel
        Me.MigrationPanel = New System.Windows.Forms.Panel
        Me.MigrationLabel = New System.Windows.Forms.Label
        Me.PreparingPanel = New System.Windows.Forms.Panel
        Me.PreparationLabel = New System.Windows.Forms.Label
        Me.OverallProgressPanel = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.ItemsIgnoredLabel = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.IgnoredLabel = New System.Windows.Forms.Label
        Me.Panel33 = New System.Windows.Forms.Panel
        Me.Label28 = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.ErrorLabel = New System.Windows.Forms.Label
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.StatusLabel = New System.Windows.Forms.Label
        Me.Panel17 = New System.Windows.Forms.Panel
        Me.ItemsToPrepareLabel = New System.Windows.Forms.Label
        Me.Panel18 = New System.Windows.Forms.Panel
        Me.ItemsLabel = New System.Windows.Forms.Label
        Me.Panel31 = New System.Windows.Forms.Panel
        Me.PreparationDateLabel = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.PreparationElapsedTimeLabel = New System.Windows.Forms.Label
        Me.Panel20 = New System.Windows.Forms.Panel
        Me.RemainingLabel = New System.Windows.Forms.Label
        Me.Panel15 = New System.Windows.Forms.Panel
        Me.Label12 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.ItemsProcessedLabel = New System.Windows.Forms.Label
        Me.Panel19 = New System.Windows.Forms.Panel
        Me.OptionalLabel = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.ProcessedItemsLabel = New System.Windows.Forms.Label
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.ErrorsLabel = New System.Windows.Forms.Label
        Me.CmdEndTask = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.MigrationPanel.SuspendLayout()
        Me.PreparingPanel.SuspendLayout()
        Me.OverallProgressPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel33.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.Panel18.SuspendLayout()
        Me.Panel31.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel20.SuspendLayout()
        Me.Panel15.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel19.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.SuspendLayout()
        '
        'ElapsedTimer
        '
        Me.ElapsedTimer.Enabled = True
        Me.ElapsedTimer.Interval = 1000
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ContainerPanel)
        Me.Panel1.Controls.Add(Me.OverallProgressPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(5, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(551, 411)
        Me.Panel1.TabIndex = 1
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.PreparationProgress)
        Me.ContainerPanel.Controls.Add(Me.MigrationProgress)
        Me.ContainerPanel.Controls.Add(Me.Panel2)
        Me.ContainerPanel.Controls.Add(Me.Panel3)
        Me.ContainerPanel.Controls.Add(Me.MigProgressLabel)
        Me.ContainerPanel.Controls.Add(Me.PrepProgressLabel)
        Me.ContainerPanel.Controls.Add(Me.Label2)
        Me.ContainerPanel.Controls.Add(Me.Label1)
        Me.ContainerPanel.Controls.Add(Me.Panel30)
        Me.ContainerPanel.Controls.Add(Me.MigrationPanel)
        Me.ContainerPanel.Controls.Add(Me.PreparingPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.ContainerPanel.Size = New System.Drawing.Size(551, 109)
        Me.ContainerPanel.TabIndex = 15
        '
        'PreparationProgress
        '
        Me.PreparationProgress.Location = New System.Drawing.Point(58, 55)
        Me.PreparationProgress.Name = "PreparationProgress"
        Me.PreparationProgress.Size = New System.Drawing.Size(210, 11)
        Me.PreparationProgress.TabIndex = 16
        '
        'MigrationProgress
        '
        Me.MigrationProgress.Location = New System.Drawing.Point(300, 55)
        Me.MigrationProgress.Name = "MigrationProgress"
        Me.MigrationProgress.Size = New System.Drawing.Size(210, 11)
        Me.MigrationProgress.TabIndex = 17
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(499, 40)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(42, 42)
        Me.Panel2.TabIndex = 28
        '
        'Panel3
        '
        Me.Panel3.Location = New System.Drawing.Point(257, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(42, 42)
        Me.Panel3.TabIndex = 27
        '
        'MigProgressLabel
        '
        Me.MigProgressLabel.AutoSize = True
        Me.MigProgressLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MigProgressLabel.Location = New System.Drawing.Point(395, 68)
        Me.MigProgressLabel.Name = "MigProgressLabel"
        Me.MigProgressLabel.Size = New System.Drawing.Size(24, 11)
        Me.MigProgressLabel.TabIndex = 26
        Me.MigProgressLabel.Text = "+$"
        '
        'PrepProgressLabel
        '
        Me.PrepProgressLabel.AutoSize = True
        Me.PrepProgressLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PrepProgressLabel.Location = New System.Drawing.Point(133, 68)
        Me.PrepProgressLabel.Name = "PrepProgressLabel"
        Me.PrepProgressLabel.Size = New System.Drawing.Size(24, 11)
        Me.PrepProgressLabel.TabIndex = 25
        Me.PrepProgressLabel.Text = "+$"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(495, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "$$$"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 84)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "100%"
        '
        'Panel30
        '
        Me.Panel30.Location = New System.Drawing.Point(15, 40)
        Me.Panel30.Name = "Panel30"
        Me.Panel30.Size = New System.Drawing.Size(42, 42)
        Me.Panel30.TabIndex = 22
        '
        'MigrationPanel
        '
        Me.MigrationPanel.Controls.Add(Me.MigrationLabel)
        Me.MigrationPanel.Location = New System.Drawing.Point(324, 12)
        Me.MigrationPanel.Name = "MigrationPanel"
        Me.MigrationPanel.Size = New System.Drawing.Size(155, 23)
        Me.MigrationPanel.TabIndex = 19
        '
        'MigrationLabel
        '
        Me.MigrationLabel.AutoSize = True
        Me.MigrationLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MigrationLabel.Location = New System.Drawing.Point(16, 5)
        Me.MigrationLabel.Name = "MigrationLabel"
        Me.MigrationLabel.Size = New System.Drawing.Size(106, 13)
        Me.MigrationLabel.TabIndex = 6
        Me.MigrationLabel.Text = "Migrate Results:"
        '
        'PreparingPanel
        '
        Me.PreparingPanel.Controls.Add(Me.PreparationLabel)
        Me.PreparingPanel.Location = New System.Drawing.Point(77, 12)
        Me.PreparingPanel.Name = "PreparingPanel"
        Me.PreparingPanel.Size = New System.Drawing.Size(155, 23)
        Me.PreparingPanel.TabIndex = 18
        '
        'PreparationLabel
        '
        Me.PreparationLabel.AutoSize = True
        Me.PreparationLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PreparationLabel.Location = New System.Drawing.Point(17, 5)
        Me.PreparationLabel.Name = "PreparationLabel"
        Me.PreparationLabel.Size = New System.Drawing.Size(115, 13)
        Me.PreparationLabel.TabIndex = 6
        Me.PreparationLabel.Text = "Prepare Results:"
        '
        'OverallProgressPanel
        '
        Me.OverallProgressPanel.Controls.Add(Me.TableLayoutPanel1)
        Me.OverallProgressPanel.Controls.Add(Me.CmdEndTask)
        Me.OverallProgressPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OverallProgressPanel.Location = New System.Drawing.Point(0, 109)
        Me.OverallProgressPanel.Name = "OverallProgressPanel"
        Me.OverallProgressPanel.Size = New System.Drawing.Size(551, 302)
        Me.OverallProgressPanel.TabIndex = 14
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 39.34741!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.65259!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel33, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel11, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel8, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel7, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel17, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel18, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel31, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel6, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel20, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel15, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel10, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel19, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel9, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel12, 1, 3)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 11)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(537, 259)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.ItemsIgnoredLabel)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(215, 67)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(318, 24)
        Me.Panel5.TabIndex = 21
        '
        'ItemsIgnoredLabel
        '
        Me.ItemsIgnoredLabel.AutoSize = True
        Me.ItemsIgnoredLabel.Location = New System.Drawing.Point(22, 7)
        Me.ItemsIgnoredLabel.Name = "ItemsIgnoredLabel"
        Me.ItemsIgnoredLabel.Size = New System.Drawing.Size(111, 13)
        Me.ItemsIgnoredLabel.TabIndex = 3
        Me.ItemsIgnoredLabel.Text = "md:mm:ss:tt"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.IgnoredLabel)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(4, 67)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(204, 24)
        Me.Panel4.TabIndex = 20
        '
        'IgnoredLabel
        '
        Me.IgnoredLabel.AutoSize = True
        Me.IgnoredLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IgnoredLabel.Location = New System.Drawing.Point(19, 6)
        Me.IgnoredLabel.Name = "IgnoredLabel"
        Me.IgnoredLabel.Size = New System.Drawing.Size(89, 13)
        Me.IgnoredLabel.TabIndex = 2
        Me.IgnoredLabel.Text = "Current Date:"
        '
        'Panel33
        '
        Me.Panel33.Controls.Add(Me.Label28)
        Me.Panel33.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel33.Location = New System.Drawing.Point(4, 225)
        Me.Panel33.Name = "Panel33"
        Me.Panel33.Size = New System.Drawing.Size(204, 30)
        Me.Panel33.TabIndex = 19
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.Location = New System.Drawing.Point(19, 6)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(67, 13)
        Me.Label28.TabIndex = 0
        Me.Label28.Text = "Other Info:"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.ErrorLabel)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel11.Location = New System.Drawing.Point(4, 98)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(204, 24)
        Me.Panel11.TabIndex = 4
        '
        'ErrorLabel
        '
        Me.ErrorLabel.AutoSize = True
        Me.ErrorLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ErrorLabel.Location = New System.Drawing.Point(19, 6)
        Me.ErrorLabel.Name = "ErrorLabel"
        Me.ErrorLabel.Size = New System.Drawing.Size(41, 13)
        Me.ErrorLabel.TabIndex = 2
        Me.ErrorLabel.Text = "Errors:"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label9)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel8.Location = New System.Drawing.Point(4, 4)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(204, 24)
        Me.Panel8.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(19, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Status:"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.StatusLabel)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(215, 4)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(318, 24)
        Me.Panel7.TabIndex = 0
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(22, 6)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(56, 13)
        Me.StatusLabel.TabIndex = 1
        Me.StatusLabel.Text = "Progress"
        '
        'Panel17
        '
        Me.Panel17.Controls.Add(Me.ItemsToPrepareLabel)
        Me.Panel17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel17.Location = New System.Drawing.Point(215, 35)
        Me.Panel17.Name = "Panel17"
        Me.Panel17.Size = New System.Drawing.Size(318, 25)
        Me.Panel17.TabIndex = 10
        '
        'ItemsToPrepareLabel
        '
        Me.ItemsToPrepareLabel.AutoSize = True
        Me.ItemsToPrepareLabel.Location = New System.Drawing.Point(22, 6)
        Me.ItemsToPrepareLabel.Name = "ItemsToPrepareLabel"
        Me.ItemsToPrepareLabel.Size = New System.Drawing.Size(111, 13)
        Me.ItemsToPrepareLabel.TabIndex = 2
        Me.ItemsToPrepareLabel.Text = "md:mm:ss:tt"
        '
        'Panel18
        '
        Me.Panel18.Controls.Add(Me.ItemsLabel)
        Me.Panel18.Location = New System.Drawing.Point(4, 35)
        Me.Panel18.Name = "Panel18"
        Me.Panel18.Size = New System.Drawing.Size(204, 25)
        Me.Panel18.TabIndex = 11
        '
        'ItemsLabel
        '
        Me.ItemsLabel.AutoSize = True
        Me.ItemsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ItemsLabel.Location = New System.Drawing.Point(21, 6)
        Me.ItemsLabel.Name = "ItemsLabel"
        Me.ItemsLabel.Size = New System.Drawing.Size(103, 13)
        Me.ItemsLabel.TabIndex = 1
        Me.ItemsLabel.Text = "Processed Date:"
        '
        'Panel31
        '
        Me.Panel31.Controls.Add(Me.PreparationDateLabel)
        Me.Panel31.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel31.Location = New System.Drawing.Point(215, 225)
        Me.Panel31.Name = "Panel31"
        Me.Panel31.Size = New System.Drawing.Size(318, 30)
        Me.Panel31.TabIndex = 17
        '
        'PreparationDateLabel
        '
        Me.PreparationDateLabel.AutoSize = True
        Me.PreparationDateLabel.Location = New System.Drawing.Point(22, 6)
        Me.PreparationDateLabel.Name = "PreparationDateLabel"
        Me.PreparationDateLabel.Size = New System.Drawing.Size(45, 13)
        Me.PreparationDateLabel.TabIndex = 4
        Me.PreparationDateLabel.Text = "Label6"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.PreparationElapsedTimeLabel)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(215, 191)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(318, 27)
        Me.Panel6.TabIndex = 12
        '
        'PreparationElapsedTimeLabel
        '
        Me.PreparationElapsedTimeLabel.AutoSize = True
        Me.PreparationElapsedTimeLabel.Location = New System.Drawing.Point(22, 6)
        Me.PreparationElapsedTimeLabel.Name = "PreparationElapsedTimeLabel"
        Me.PreparationElapsedTimeLabel.Size = New System.Drawing.Size(45, 13)
        Me.PreparationElapsedTimeLabel.TabIndex = 4
        Me.PreparationElapsedTimeLabel.Text = "Label6"
        '
        'Panel20
        '
        Me.Panel20.Controls.Add(Me.RemainingLabel)
        Me.Panel20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel20.Location = New System.Drawing.Point(215, 160)
        Me.Panel20.Name = "Panel20"
        Me.Panel20.Size = New System.Drawing.Size(318, 24)
        Me.Panel20.TabIndex = 16
        '
        'RemainingLabel
        '
        Me.RemainingLabel.AutoSize = True
        Me.RemainingLabel.Location = New System.Drawing.Point(22, 5)
        Me.RemainingLabel.Name = "RemainingLabel"
        Me.RemainingLabel.Size = New System.Drawing.Size(49, 13)
        Me.RemainingLabel.TabIndex = 4
        Me.RemainingLabel.Text = "value 5"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.Label12)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel15.Location = New System.Drawing.Point(4, 191)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(204, 27)
        Me.Panel15.TabIndex = 13
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(19, 6)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(81, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = StringTable.Label12Caption()
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.ItemsProcessedLabel)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel10.Location = New System.Drawing.Point(215, 129)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(318, 24)
        Me.Panel10.TabIndex = 3
        '
        'ItemsProcessedLabel
        '
        Me.ItemsProcessedLabel.AutoSize = True
        Me.ItemsProcessedLabel.Location = New System.Drawing.Point(22, 6)
        Me.ItemsProcessedLabel.Name = "ItemsProcessedLabel"
        Me.ItemsProcessedLabel.Size = New System.Drawing.Size(108, 13)
        Me.ItemsProcessedLabel.TabIndex = 2
        Me.ItemsProcessedLabel.Text = StringTable.ItemsProcessedCaption()
        '
        'Panel19
        '
        Me.Panel19.Controls.Add(Me.OptionalLabel)
        Me.Panel19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel19.Location = New System.Drawing.Point(4, 160)
        Me.Panel19.Name = "Panel19"
        Me.Panel19.Size = New System.Drawing.Size(204, 24)
        Me.Panel19.TabIndex = 15
        '
        'OptionalLabel
        '
        Me.OptionalLabel.AutoSize = True
        Me.OptionalLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionalLabel.Location = New System.Drawing.Point(19, 5)
        Me.OptionalLabel.Name = "OptionalLabel"
        Me.OptionalLabel.Size = New System.Drawing.Size(67, 13)
        Me.OptionalLabel.TabIndex = 3
        Me.OptionalLabel.Text = StringTable.OptionalCaption()
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.ProcessedItemsLabel)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(4, 129)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(204, 24)
        Me.Panel9.TabIndex = 2
        '
        'ProcessedItemsLabel
        '
        Me.ProcessedItemsLabel.AutoSize = True
        Me.ProcessedItemsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProcessedItemsLabel.Location = New System.Drawing.Point(19, 6)
        Me.ProcessedItemsLabel.Name = "ProcessedItemsLabel"
        Me.ProcessedItemsLabel.Size = New System.Drawing.Size(102, 13)
        Me.ProcessedItemsLabel.TabIndex = 1
        Me.ProcessedItemsLabel.Text = StringTable.ProcessedItemsCaption()
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.ErrorsLabel)
        Me.Panel12.Location = New System.Drawing.Point(215, 98)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(318, 24)
        Me.Panel12.TabIndex = 5
        '
        'ErrorsLabel
        '
        Me.ErrorsLabel.AutoSize = True
        Me.ErrorsLabel.Location = New System.Drawing.Point(22, 7)
        Me.ErrorsLabel.Name = "ErrorsLabel"
        Me.ErrorsLabel.Size = New System.Drawing.Size(111, 13)
        Me.ErrorsLabel.TabIndex = 3
        Me.ErrorsLabel.Text = "md:mm:ss:tt"
        '
        'CmdEndTask
        '
        Me.CmdEndTask.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdEndTask.Enabled = False
        Me.CmdEndTask.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CmdEndTask.Location = New System.Drawing.Point(469, 276)
        Me.CmdEndTask.Name = "CmdEndTask"
        Me.CmdEndTask.Size = New System.Drawing.Size(75, 23)
        Me.CmdEndTask.TabIndex = 0
        Me.CmdEndTask.Text = "Cancel"
        '
        'MigrationProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(561, 416)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MigrationProgressForm"
        Me.Padding = New System.Windows.Forms.Padding(5, 0, 5, 5)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DocKIT TaskRunner Console"
        Me.Panel1.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.ContainerPanel.PerformLayout()
        Me.MigrationPanel.ResumeLayout(False)
        Me.MigrationPanel.PerformLayout()
        Me.PreparingPanel.ResumeLayout(False)
        Me.PreparingPanel.PerformLayout()
        Me.OverallProgressPanel.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel33.ResumeLayout(False)
        Me.Panel33.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel17.ResumeLayout(False)
        Me.Panel17.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ElapsedTimer As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents MigrationPanel As System.Windows.Forms.Panel
    Friend WithEvents MigrationLabel As System.Windows.Forms.Label
    Friend WithEvents PreparingPanel As System.Windows.Forms.Panel
    Friend WithEvents PreparationLabel As System.Windows.Forms.Label
    Friend WithEvents MigrationProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents PreparationProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents Panel30 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MigProgressLabel As System.Windows.Forms.Label
    Friend WithEvents PrepProgressLabel As System.Windows.Forms.Label
    Friend WithEvents OverallProgressPanel As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ItemsIgnoredLabel As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents IgnoredLabel As System.Windows.Forms.Label
    Friend WithEvents Panel33 As System.Windows.Forms.Panel
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents ErrorLabel As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents Panel17 As System.Windows.Forms.Panel
    Friend WithEvents ItemsToPrepareLabel As System.Windows.Forms.Label
    Friend WithEvents Panel18 As System.Windows.Forms.Panel
    Friend WithEvents ItemsLabel As System.Windows.Forms.Label
    Friend WithEvents Panel31 As System.Windows.Forms.Panel
    Friend WithEvents PreparationDateLabel As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents PreparationElapsedTimeLabel As System.Windows.Forms.Label
    Friend WithEvents Panel20 As System.Windows.Forms.Panel
    Friend WithEvents RemainingLabel As System.Windows.Forms.Label
    Friend WithEvents Panel15 As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents ItemsProcessedLabel As System.Windows.Forms.Label
    Friend WithEvents Panel19 As System.Windows.Forms.Panel
    Friend WithEvents OptionalLabel As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents ProcessedItemsLabel As System.Windows.Forms.Label
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents ErrorsLabel As System.Windows.Forms.Label
    Friend WithEvents CmdEndTask As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
End Class
