Namespace SharePointConnection
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class TaskProgressForm
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If (disposing) Then
                    If Not (components Is Nothing) Then
                        components.Dispose()
                    End If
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
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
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
            Me.ItemstoPrepareLabel = New System.Windows.Forms.Label
            Me.Panel18 = New System.Windows.Forms.Panel
            Me.ItemsLabel = New System.Windows.Forms.Label
            Me.Panel31 = New System.Windows.Forms.Panel
            Me.PreparationDateLabel = New System.Windows.Forms.Label
            Me.Panel20 = New System.Windows.Forms.Panel
            Me.RemainingLabel = New System.Windows.Forms.Label
            Me.Panel10 = New System.Windows.Forms.Panel
            Me.ItemsProcessedLabel = New System.Windows.Forms.Label
            Me.Panel19 = New System.Windows.Forms.Panel
            Me.OptionalLabel = New System.Windows.Forms.Label
            Me.Panel9 = New System.Windows.Forms.Panel
            Me.ProcessedItemsLabel = New System.Windows.Forms.Label
            Me.Panel12 = New System.Windows.Forms.Panel
            Me.ErrorsLabel = New System.Windows.Forms.Label
            Me.cmdEndTask = New System.Windows.Forms.Button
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
            Me.Panel20.SuspendLayout()
            Me.Panel10.SuspendLayout()
            Me.Panel19.SuspendLayout()
            Me.Panel9.SuspendLayout()
            Me.Panel12.SuspendLayout()
            Me.SuspendLayout()
            '
            'Panel1
            '
            Me.Panel1.Controls.Add(Me.ContainerPanel)
            Me.Panel1.Controls.Add(Me.OverallProgressPanel)
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel1.Location = New System.Drawing.Point(5, 0)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(544, 386)
            Me.Panel1.TabIndex = 2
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
            Me.ContainerPanel.Size = New System.Drawing.Size(544, 115)
            Me.ContainerPanel.TabIndex = 15
            '
            'PreparationProgress
            '
            Me.PreparationProgress.Location = New System.Drawing.Point(54, 60)
            Me.PreparationProgress.Name = "PreparationProgress"
            Me.PreparationProgress.Size = New System.Drawing.Size(210, 11)
            Me.PreparationProgress.TabIndex = 29
            '
            'MigrationProgress
            '
            Me.MigrationProgress.Location = New System.Drawing.Point(296, 60)
            Me.MigrationProgress.Name = "MigrationProgress"
            Me.MigrationProgress.Size = New System.Drawing.Size(210, 11)
            Me.MigrationProgress.TabIndex = 30
            '
            'Panel2
            '
            Me.Panel2.Location = New System.Drawing.Point(495, 45)
            Me.Panel2.Name = "Panel2"
            Me.Panel2.Size = New System.Drawing.Size(42, 42)
            Me.Panel2.TabIndex = 37
            '
            'Panel3
            '
            Me.Panel3.Location = New System.Drawing.Point(253, 45)
            Me.Panel3.Name = "Panel3"
            Me.Panel3.Size = New System.Drawing.Size(42, 42)
            Me.Panel3.TabIndex = 36
            '
            'MigProgressLabel
            '
            Me.MigProgressLabel.AutoSize = True
            Me.MigProgressLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.MigProgressLabel.Location = New System.Drawing.Point(391, 73)
            Me.MigProgressLabel.Name = "MigProgressLabel"
            Me.MigProgressLabel.Size = New System.Drawing.Size(24, 11)
            Me.MigProgressLabel.TabIndex = 35
            Me.MigProgressLabel.Text = "0%"
            '
            'PrepProgressLabel
            '
            Me.PrepProgressLabel.AutoSize = True
            Me.PrepProgressLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.PrepProgressLabel.Location = New System.Drawing.Point(129, 73)
            Me.PrepProgressLabel.Name = "PrepProgressLabel"
            Me.PrepProgressLabel.Size = New System.Drawing.Size(24, 11)
            Me.PrepProgressLabel.TabIndex = 34
            Me.PrepProgressLabel.Text = "0%"
            '
            'Label2
            '
            Me.Label2.AutoSize = True
            Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.Location = New System.Drawing.Point(491, 89)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(27, 13)
            Me.Label2.TabIndex = 33
            Me.Label2.Text = "Stop"
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(10, 89)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(36, 13)
            Me.Label1.TabIndex = 32
            Me.Label1.Text = "Start"
            '
            'Panel30
            '
            Me.Panel30.Location = New System.Drawing.Point(11, 45)
            Me.Panel30.Name = "Panel30"
            Me.Panel30.Size = New System.Drawing.Size(42, 42)
            Me.Panel30.TabIndex = 31
            '
            'MigrationPanel
            '
            Me.MigrationPanel.Controls.Add(Me.MigrationLabel)
            Me.MigrationPanel.Location = New System.Drawing.Point(319, 12)
            Me.MigrationPanel.Name = "MigrationPanel"
            Me.MigrationPanel.Size = New System.Drawing.Size(155, 23)
            Me.MigrationPanel.TabIndex = 19
            '
            'MigrationLabel
            '
            Me.MigrationLabel.AutoSize = True
            Me.MigrationLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.MigrationLabel.Location = New System.Drawing.Point(33, 5)
            Me.MigrationLabel.Name = "MigrationLabel"
            Me.MigrationLabel.Size = New System.Drawing.Size(92, 13)
            Me.MigrationLabel.TabIndex = 6
            Me.MigrationLabel.Text = "Checking Cycle"
            '
            'PreparingPanel
            '
            Me.PreparingPanel.Controls.Add(Me.PreparationLabel)
            Me.PreparingPanel.Location = New System.Drawing.Point(67, 12)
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
            Me.PreparationLabel.Text = "Preparation Cycle"
            '
            'OverallProgressPanel
            '
            Me.OverallProgressPanel.Controls.Add(Me.TableLayoutPanel1)
            Me.OverallProgressPanel.Controls.Add(Me.cmdEndTask)
            Me.OverallProgressPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.OverallProgressPanel.Location = New System.Drawing.Point(0, 115)
            Me.OverallProgressPanel.Name = "OverallProgressPanel"
            Me.OverallProgressPanel.Size = New System.Drawing.Size(544, 271)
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
            Me.TableLayoutPanel1.Controls.Add(Me.Panel33, 0, 6)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel11, 0, 3)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel8, 0, 0)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel7, 1, 0)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel17, 1, 1)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel18, 0, 1)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel31, 1, 6)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel20, 1, 5)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel10, 1, 4)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel19, 0, 5)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel9, 0, 4)
            Me.TableLayoutPanel1.Controls.Add(Me.Panel12, 1, 3)
            Me.TableLayoutPanel1.Location = New System.Drawing.Point(7, 11)
            Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
            Me.TableLayoutPanel1.RowCount = 7
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
            Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
            Me.TableLayoutPanel1.Size = New System.Drawing.Size(530, 225)
            Me.TableLayoutPanel1.TabIndex = 11
            '
            'Panel5
            '
            Me.Panel5.Controls.Add(Me.ItemsIgnoredLabel)
            Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel5.Location = New System.Drawing.Point(212, 67)
            Me.Panel5.Name = "Panel5"
            Me.Panel5.Size = New System.Drawing.Size(314, 24)
            Me.Panel5.TabIndex = 21
            '
            'ItemsIgnoredLabel
            '
            Me.ItemsIgnoredLabel.AutoSize = True
            Me.ItemsIgnoredLabel.Location = New System.Drawing.Point(22, 7)
            Me.ItemsIgnoredLabel.Name = "ItemsIgnoredLabel"
            Me.ItemsIgnoredLabel.Size = New System.Drawing.Size(111, 13)
            Me.ItemsIgnoredLabel.TabIndex = 3
            Me.ItemsIgnoredLabel.Text = "SharePoint Processed"
            '
            'Panel4
            '
            Me.Panel4.Controls.Add(Me.IgnoredLabel)
            Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel4.Location = New System.Drawing.Point(4, 67)
            Me.Panel4.Name = "Panel4"
            Me.Panel4.Size = New System.Drawing.Size(201, 24)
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
            Me.IgnoredLabel.Text = "SharePoint List"
            '
            'Panel33
            '
            Me.Panel33.Controls.Add(Me.Label28)
            Me.Panel33.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel33.Location = New System.Drawing.Point(4, 191)
            Me.Panel33.Name = "Panel33"
            Me.Panel33.Size = New System.Drawing.Size(201, 30)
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
            Me.Label28.Text = "Remaining"
            '
            'Panel11
            '
            Me.Panel11.Controls.Add(Me.ErrorLabel)
            Me.Panel11.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel11.Location = New System.Drawing.Point(4, 98)
            Me.Panel11.Name = "Panel11"
            Me.Panel11.Size = New System.Drawing.Size(201, 24)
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
            Me.ErrorLabel.Text = "Errors"
            '
            'Panel8
            '
            Me.Panel8.Controls.Add(Me.Label9)
            Me.Panel8.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel8.Location = New System.Drawing.Point(4, 4)
            Me.Panel8.Name = "Panel8"
            Me.Panel8.Size = New System.Drawing.Size(201, 24)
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
            Me.Label9.Text = "Status"
            '
            'Panel7
            '
            Me.Panel7.Controls.Add(Me.StatusLabel)
            Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel7.Location = New System.Drawing.Point(212, 4)
            Me.Panel7.Name = "Panel7"
            Me.Panel7.Size = New System.Drawing.Size(314, 24)
            Me.Panel7.TabIndex = 0
            '
            'StatusLabel
            '
            Me.StatusLabel.AutoSize = True
            Me.StatusLabel.Location = New System.Drawing.Point(22, 6)
            Me.StatusLabel.Name = "StatusLabel"
            Me.StatusLabel.Size = New System.Drawing.Size(56, 13)
            Me.StatusLabel.TabIndex = 1
            Me.StatusLabel.Text = "Initializing"
            '
            'Panel17
            '
            Me.Panel17.Controls.Add(Me.ItemstoPrepareLabel)
            Me.Panel17.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel17.Location = New System.Drawing.Point(212, 35)
            Me.Panel17.Name = "Panel17"
            Me.Panel17.Size = New System.Drawing.Size(314, 25)
            Me.Panel17.TabIndex = 10
            '
            'ItemstoPrepareLabel
            '
            Me.ItemstoPrepareLabel.AutoSize = True
            Me.ItemstoPrepareLabel.Location = New System.Drawing.Point(22, 6)
            Me.ItemstoPrepareLabel.Name = "ItemstoPrepareLabel"
            Me.ItemstoPrepareLabel.Size = New System.Drawing.Size(111, 13)
            Me.ItemstoPrepareLabel.TabIndex = 2
            Me.ItemstoPrepareLabel.Text = "Documents Processed"
            '
            'Panel18
            '
            Me.Panel18.Controls.Add(Me.ItemsLabel)
            Me.Panel18.Location = New System.Drawing.Point(4, 35)
            Me.Panel18.Name = "Panel18"
            Me.Panel18.Size = New System.Drawing.Size(201, 25)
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
            Me.ItemsLabel.Text = "Documents Scan"
            '
            'Panel31
            '
            Me.Panel31.Controls.Add(Me.PreparationDateLabel)
            Me.Panel31.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel31.Location = New System.Drawing.Point(212, 191)
            Me.Panel31.Name = "Panel31"
            Me.Panel31.Size = New System.Drawing.Size(314, 30)
            Me.Panel31.TabIndex = 17
            '
            'PreparationDateLabel
            '
            Me.PreparationDateLabel.AutoSize = True
            Me.PreparationDateLabel.Location = New System.Drawing.Point(22, 6)
            Me.PreparationDateLabel.Name = "PreparationDateLabel"
            Me.PreparationDateLabel.Size = New System.Drawing.Size(45, 13)
            Me.PreparationDateLabel.TabIndex = 4
            Me.PreparationDateLabel.Text = "Started"
            '
            'Panel20
            '
            Me.Panel20.Controls.Add(Me.RemainingLabel)
            Me.Panel20.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel20.Location = New System.Drawing.Point(212, 160)
            Me.Panel20.Name = "Panel20"
            Me.Panel20.Size = New System.Drawing.Size(314, 24)
            Me.Panel20.TabIndex = 16
            '
            'RemainingLabel
            '
            Me.RemainingLabel.AutoSize = True
            Me.RemainingLabel.Location = New System.Drawing.Point(22, 5)
            Me.RemainingLabel.Name = "RemainingLabel"
            Me.RemainingLabel.Size = New System.Drawing.Size(49, 13)
            Me.RemainingLabel.TabIndex = 4
            Me.RemainingLabel.Text = "Remaing"
            '
            'Panel10
            '
            Me.Panel10.Controls.Add(Me.ItemsProcessedLabel)
            Me.Panel10.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel10.Location = New System.Drawing.Point(212, 129)
            Me.Panel10.Name = "Panel10"
            Me.Panel10.Size = New System.Drawing.Size(314, 24)
            Me.Panel10.TabIndex = 3
            '
            'ItemsProcessedLabel
            '
            Me.ItemsProcessedLabel.AutoSize = True
            Me.ItemsProcessedLabel.Location = New System.Drawing.Point(22, 6)
            Me.ItemsProcessedLabel.Name = "ItemsProcessedLabel"
            Me.ItemsProcessedLabel.Size = New System.Drawing.Size(108, 13)
            Me.ItemsProcessedLabel.TabIndex = 2
            Me.ItemsProcessedLabel.Text = "Documents Imported"
            '
            'Panel19
            '
            Me.Panel19.Controls.Add(Me.OptionalLabel)
            Me.Panel19.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel19.Location = New System.Drawing.Point(4, 160)
            Me.Panel19.Name = "Panel19"
            Me.Panel19.Size = New System.Drawing.Size(201, 24)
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
            Me.OptionalLabel.Text = "Optional"
            '
            'Panel9
            '
            Me.Panel9.Controls.Add(Me.ProcessedItemsLabel)
            Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel9.Location = New System.Drawing.Point(4, 129)
            Me.Panel9.Name = "Panel9"
            Me.Panel9.Size = New System.Drawing.Size(201, 24)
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
            Me.ProcessedItemsLabel.Text = "Documents Index"
            '
            'Panel12
            '
            Me.Panel12.Controls.Add(Me.ErrorsLabel)
            Me.Panel12.Location = New System.Drawing.Point(212, 98)
            Me.Panel12.Name = "Panel12"
            Me.Panel12.Size = New System.Drawing.Size(314, 24)
            Me.Panel12.TabIndex = 5
            '
            'ErrorsLabel
            '
            Me.ErrorsLabel.AutoSize = True
            Me.ErrorsLabel.Location = New System.Drawing.Point(22, 7)
            Me.ErrorsLabel.Name = "ErrorsLabel"
            Me.ErrorsLabel.Size = New System.Drawing.Size(111, 13)
            Me.ErrorsLabel.TabIndex = 3
            Me.ErrorsLabel.Text = "SharePoint Processed"
            '
            'cmdEndTask
            '
            Me.cmdEndTask.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdEndTask.Enabled = False
            Me.cmdEndTask.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.cmdEndTask.Location = New System.Drawing.Point(462, 242)
            Me.cmdEndTask.Name = "cmdEndTask"
            Me.cmdEndTask.Size = New System.Drawing.Size(75, 23)
            Me.cmdEndTask.TabIndex = 0
            Me.cmdEndTask.Text = "Stop"
            '
            'ProgressForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(554, 396)
            Me.Controls.Add(Me.Panel1)
            Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ProgressForm"
            Me.Padding = New System.Windows.Forms.Padding(5, 0, 5, 10)
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "Document Scan"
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
            Me.Panel20.ResumeLayout(False)
            Me.Panel20.PerformLayout()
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

        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
        Friend WithEvents MigrationPanel As System.Windows.Forms.Panel
        Friend WithEvents MigrationLabel As System.Windows.Forms.Label
        Friend WithEvents PreparingPanel As System.Windows.Forms.Panel
        Friend WithEvents PreparationLabel As System.Windows.Forms.Label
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
        Friend WithEvents ItemstoPrepareLabel As System.Windows.Forms.Label
        Friend WithEvents Panel18 As System.Windows.Forms.Panel
        Friend WithEvents ItemsLabel As System.Windows.Forms.Label
        Friend WithEvents Panel31 As System.Windows.Forms.Panel
        Friend WithEvents PreparationDateLabel As System.Windows.Forms.Label
        Friend WithEvents Panel20 As System.Windows.Forms.Panel
        Friend WithEvents RemainingLabel As System.Windows.Forms.Label
        Friend WithEvents Panel10 As System.Windows.Forms.Panel
        Friend WithEvents ItemsProcessedLabel As System.Windows.Forms.Label
        Friend WithEvents Panel19 As System.Windows.Forms.Panel
        Friend WithEvents OptionalLabel As System.Windows.Forms.Label
        Friend WithEvents Panel9 As System.Windows.Forms.Panel
        Friend WithEvents ProcessedItemsLabel As System.Windows.Forms.Label
        Friend WithEvents Panel12 As System.Windows.Forms.Panel
        Friend WithEvents ErrorsLabel As System.Windows.Forms.Label
        Friend WithEvents cmdEndTask As System.Windows.Forms.Button
        Friend WithEvents PreparationProgress As System.Windows.Forms.ProgressBar
        Friend WithEvents MigrationProgress As System.Windows.Forms.ProgressBar
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents MigProgressLabel As System.Windows.Forms.Label
        Friend WithEvents PrepProgressLabel As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Panel30 As System.Windows.Forms.Panel
    End Class
End Namespace
