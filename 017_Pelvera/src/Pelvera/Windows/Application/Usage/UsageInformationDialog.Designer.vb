Namespace Pelvera.Windows.Application.Usage
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UsageInformationDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UsageInformationDialog))
        Me.OverAllPanel = New System.Windows.Forms.Panel
        Me.LicenseTablePanel = New System.Windows.Forms.TableLayoutPanel
        Me.TotalItemProcessedValue = New System.Windows.Forms.Panel
        Me.ItemsProcessedLabel = New System.Windows.Forms.Label
        Me.TotalItemProcessedText = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblTotalItemsProcessed = New System.Windows.Forms.Label
        Me.TotalDataTransferredValue = New System.Windows.Forms.Panel
        Me.DataTransferredLabel = New System.Windows.Forms.Label
        Me.TotalDataTransferredText = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTotalDataTransferred = New System.Windows.Forms.Label
        Me.ElapsedDateValue = New System.Windows.Forms.Panel
        Me.DaysLabel = New System.Windows.Forms.Label
        Me.ElaspsedDateText = New System.Windows.Forms.Panel
        Me.lblElapsedDays = New System.Windows.Forms.Label
        Me.InstalledDateValue = New System.Windows.Forms.Panel
        Me.InstalledDateValueLabel = New System.Windows.Forms.Label
        Me.InstalledDateText = New System.Windows.Forms.Panel
        Me.InstaledDateLabel = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.lblUsageStatistics = New System.Windows.Forms.Label
        Me.LicenseTypeLabel = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LabelFromInstalled = New System.Windows.Forms.Label
        Me.OverAllPanel.SuspendLayout()
        Me.LicenseTablePanel.SuspendLayout()
        Me.TotalItemProcessedValue.SuspendLayout()
        Me.TotalItemProcessedText.SuspendLayout()
        Me.TotalDataTransferredValue.SuspendLayout()
        Me.TotalDataTransferredText.SuspendLayout()
        Me.ElapsedDateValue.SuspendLayout()
        Me.ElaspsedDateText.SuspendLayout()
        Me.InstalledDateValue.SuspendLayout()
        Me.InstalledDateText.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'OverAllPanel
        '
        Me.OverAllPanel.BackColor = System.Drawing.Color.Transparent
        Me.OverAllPanel.Controls.Add(Me.LicenseTablePanel)
        Me.OverAllPanel.Controls.Add(Me.Panel3)
        resources.ApplyResources(Me.OverAllPanel, Global.My.Resources.Resource.OverAllPanel)
        Me.OverAllPanel.Name = Global.My.Resources.Resource.OverAllPanel
        '
        'LicenseTablePanel
        '
        resources.ApplyResources(Me.LicenseTablePanel, Global.My.Resources.Resource.LicenseTablePanel)
        Me.LicenseTablePanel.Controls.Add(Me.TotalItemProcessedValue, 1, 3)
        Me.LicenseTablePanel.Controls.Add(Me.TotalItemProcessedText, 0, 3)
        Me.LicenseTablePanel.Controls.Add(Me.TotalDataTransferredValue, 1, 2)
        Me.LicenseTablePanel.Controls.Add(Me.TotalDataTransferredText, 0, 2)
        Me.LicenseTablePanel.Controls.Add(Me.ElapsedDateValue, 1, 1)
        Me.LicenseTablePanel.Controls.Add(Me.ElaspsedDateText, 0, 1)
        Me.LicenseTablePanel.Controls.Add(Me.InstalledDateValue, 1, 0)
        Me.LicenseTablePanel.Controls.Add(Me.InstalledDateText, 0, 0)
        Me.LicenseTablePanel.Name = Global.My.Resources.Resource.LicenseTablePanel
        '
        'TotalItemProcessedValue
        '
        Me.TotalItemProcessedValue.Controls.Add(Me.ItemsProcessedLabel)
        resources.ApplyResources(Me.TotalItemProcessedValue, Global.My.Resources.Resource.TotalItemProcessedValue)
        Me.TotalItemProcessedValue.Name = Global.My.Resources.Resource.TotalItemProcessedValue
        '
        'ItemsProcessedLabel
        '
        resources.ApplyResources(Me.ItemsProcessedLabel, Global.My.Resources.Resource.ItemsProcessedLabel)
        Me.ItemsProcessedLabel.Name = Global.My.Resources.Resource.ItemsProcessedLabel
        '
        'TotalItemProcessedText
        '
        Me.TotalItemProcessedText.Controls.Add(Me.Label2)
        Me.TotalItemProcessedText.Controls.Add(Me.lblTotalItemsProcessed)
        resources.ApplyResources(Me.TotalItemProcessedText, Global.My.Resources.Resource.TotalItemProcessedText)
        Me.TotalItemProcessedText.Name = Global.My.Resources.Resource.TotalItemProcessedText
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, Global.My.Resources.Resource.Label2)
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Name = Global.My.Resources.Resource.Label2
        '
        'lblTotalItemsProcessed
        '
        resources.ApplyResources(Me.lblTotalItemsProcessed, Global.My.Resources.Resource.lblTotalItemsProcessed)
        Me.lblTotalItemsProcessed.Name = Global.My.Resources.Resource.lblTotalItemsProcessed
        '
        'TotalDataTransferredValue
        '
        Me.TotalDataTransferredValue.Controls.Add(Me.DataTransferredLabel)
        resources.ApplyResources(Me.TotalDataTransferredValue, Global.My.Resources.Resource.TotalDataTransferredValue)
        Me.TotalDataTransferredValue.Name = Global.My.Resources.Resource.TotalDataTransferredValue
        '
        'DataTransferredLabel
        '
        resources.ApplyResources(Me.DataTransferredLabel, Global.My.Resources.Resource.DataTransferredLabel)
        Me.DataTransferredLabel.Name = Global.My.Resources.Resource.DataTransferredLabel
        '
        'TotalDataTransferredText
        '
        Me.TotalDataTransferredText.Controls.Add(Me.Label1)
        Me.TotalDataTransferredText.Controls.Add(Me.lblTotalDataTransferred)
        resources.ApplyResources(Me.TotalDataTransferredText, Global.My.Resources.Resource.TotalDataTransferredText)
        Me.TotalDataTransferredText.Name = Global.My.Resources.Resource.TotalDataTransferredText
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, Global.My.Resources.Resource.Label1)
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Name = Global.My.Resources.Resource.Label1
        '
        'lblTotalDataTransferred
        '
        resources.ApplyResources(Me.lblTotalDataTransferred, Global.My.Resources.Resource.lblTotalDataTransferred)
        Me.lblTotalDataTransferred.Name = Global.My.Resources.Resource.lblTotalDataTransferred
        '
        'ElapsedDateValue
        '
        Me.ElapsedDateValue.Controls.Add(Me.DaysLabel)
        resources.ApplyResources(Me.ElapsedDateValue, Global.My.Resources.Resource.ElapsedDateValue)
        Me.ElapsedDateValue.Name = Global.My.Resources.Resource.ElapsedDateValue
        '
        'DaysLabel
        '
        resources.ApplyResources(Me.DaysLabel, Global.My.Resources.Resource.DaysLabel)
        Me.DaysLabel.Name = Global.My.Resources.Resource.DaysLabel
        '
        'ElaspsedDateText
        '
        Me.ElaspsedDateText.Controls.Add(Me.lblElapsedDays)
        resources.ApplyResources(Me.ElaspsedDateText, Global.My.Resources.Resource.ElaspsedDateText)
        Me.ElaspsedDateText.Name = Global.My.Resources.Resource.ElaspsedDateText
        '
        'lblElapsedDays
        '
        resources.ApplyResources(Me.lblElapsedDays, Global.My.Resources.Resource.lblElapsedDays)
        Me.lblElapsedDays.Name = Global.My.Resources.Resource.lblElapsedDays
        '
        'InstalledDateValue
        '
        Me.InstalledDateValue.Controls.Add(Me.InstalledDateValueLabel)
        resources.ApplyResources(Me.InstalledDateValue, Global.My.Resources.Resource.InstalledDateValue)
        Me.InstalledDateValue.Name = Global.My.Resources.Resource.InstalledDateValue
        '
        'InstalledDateValueLabel
        '
        resources.ApplyResources(Me.InstalledDateValueLabel, Global.My.Resources.Resource.InstalledDateValueLabel)
        Me.InstalledDateValueLabel.Name = Global.My.Resources.Resource.InstalledDateValueLabel
        '
        'InstalledDateText
        '
        Me.InstalledDateText.Controls.Add(Me.InstaledDateLabel)
        resources.ApplyResources(Me.InstalledDateText, Global.My.Resources.Resource.InstalledDateText)
        Me.InstalledDateText.Name = Global.My.Resources.Resource.InstalledDateText
        '
        'InstaledDateLabel
        '
        resources.ApplyResources(Me.InstaledDateLabel, Global.My.Resources.Resource.InstaledDateLabel)
        Me.InstaledDateLabel.Name = Global.My.Resources.Resource.InstaledDateLabel
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.LinkLabel1)
        Me.Panel3.Controls.Add(Me.lblUsageStatistics)
        resources.ApplyResources(Me.Panel3, Global.My.Resources.Resource.Panel3)
        Me.Panel3.Name = Global.My.Resources.Resource.Panel3
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, Global.My.Resources.Resource.LinkLabel1)
        Me.LinkLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel1.LinkColor = System.Drawing.Color.Red
        Me.LinkLabel1.Name = Global.My.Resources.Resource.LinkLabel1
        Me.LinkLabel1.TabStop = True
        '
        'lblUsageStatistics
        '
        resources.ApplyResources(Me.lblUsageStatistics, Global.My.Resources.Resource.lblUsageStatistics)
        Me.lblUsageStatistics.ForeColor = System.Drawing.Color.Blue
        Me.lblUsageStatistics.Name = Global.My.Resources.Resource.lblUsageStatistics
        '
        'LicenseTypeLabel
        '
        resources.ApplyResources(Me.LicenseTypeLabel, Global.My.Resources.Resource.LicenseTypeLabel)
        Me.LicenseTypeLabel.Name = Global.My.Resources.Resource.LicenseTypeLabel
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, Global.My.Resources.Resource.Label3)
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Name = Global.My.Resources.Resource.Label3
        '
        'LabelFromInstalled
        '
        resources.ApplyResources(Me.LabelFromInstalled, Global.My.Resources.Resource.LabelFromInstalled)
        Me.LabelFromInstalled.Name = Global.My.Resources.Resource.LabelFromInstalled
        '
        'UsageInformationDialog
        '
        Me.AcceptButton = Me.LinkLabel1
        resources.ApplyResources(Me, Global.My.Resources.Resource.UsageInformationDialog1)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.CancelButton = Me.LinkLabel1
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelFromInstalled)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.OverAllPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Global.My.Resources.Resource.UsageInformationDialogClassName
        Me.ShowInTaskbar = False
        Me.OverAllPanel.ResumeLayout(False)
        Me.LicenseTablePanel.ResumeLayout(False)
        Me.TotalItemProcessedValue.ResumeLayout(False)
        Me.TotalItemProcessedValue.PerformLayout()
        Me.TotalItemProcessedText.ResumeLayout(False)
        Me.TotalItemProcessedText.PerformLayout()
        Me.TotalDataTransferredValue.ResumeLayout(False)
        Me.TotalDataTransferredValue.PerformLayout()
        Me.TotalDataTransferredText.ResumeLayout(False)
        Me.TotalDataTransferredText.PerformLayout()
        Me.ElapsedDateValue.ResumeLayout(False)
        Me.ElapsedDateValue.PerformLayout()
        Me.ElaspsedDateText.ResumeLayout(False)
        Me.ElaspsedDateText.PerformLayout()
        Me.InstalledDateValue.ResumeLayout(False)
        Me.InstalledDateValue.PerformLayout()
        Me.InstalledDateText.ResumeLayout(False)
        Me.InstalledDateText.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OverAllPanel As System.Windows.Forms.Panel
    Friend WithEvents DaysLabel As System.Windows.Forms.Label
    Friend WithEvents lblElapsedDays As System.Windows.Forms.Label
    Friend WithEvents InstalledDateValue As System.Windows.Forms.Panel
    Friend WithEvents ItemsProcessedLabel As System.Windows.Forms.Label
    Friend WithEvents lblTotalItemsProcessed As System.Windows.Forms.Label
    Friend WithEvents ElapsedDateValue As System.Windows.Forms.Panel
    Friend WithEvents ElaspsedDateText As System.Windows.Forms.Panel
    Friend WithEvents TotalDataTransferredText As System.Windows.Forms.Panel
    Friend WithEvents TotalDataTransferredValue As System.Windows.Forms.Panel
    Friend WithEvents TotalItemProcessedValue As System.Windows.Forms.Panel
    Friend WithEvents TotalItemProcessedText As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblUsageStatistics As System.Windows.Forms.Label
    Friend WithEvents InstalledDateValueLabel As System.Windows.Forms.Label
    Friend WithEvents lblTotalDataTransferred As System.Windows.Forms.Label
    Friend WithEvents DataTransferredLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseStatusValue As System.Windows.Forms.Label
    Friend WithEvents LicenseTypeValue As System.Windows.Forms.Label
    Friend WithEvents DataTransferredValue As System.Windows.Forms.Label
    Friend WithEvents UsageStatsValue As System.Windows.Forms.Label
    Friend WithEvents LicenseTablePanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents InstalledDateText As System.Windows.Forms.Panel
    Friend WithEvents InstaledDateLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseTypeLabel As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelFromInstalled As System.Windows.Forms.Label
End Class
End Namespace
