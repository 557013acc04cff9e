Namespace Pelvera.Dockit.AllList.UIManagement.ProjectSettingsManagement.DataStoring
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class DataStorageForm
		Inherits Pelvera.Windows.Application.UI.WizardForm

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
			Me.components = New System.ComponentModel.Container()
			Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataStorageForm))
			Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
			Me.MainPanel = New System.Windows.Forms.Panel()
			Me.LocationGroupBox = New System.Windows.Forms.GroupBox()
			Me.SelectedLocationTextBox = New System.Windows.Forms.TextBox()
			Me.OpenDialogButton = New System.Windows.Forms.Button()
			Me.LocationDescriptionLabel = New System.Windows.Forms.Label()
			Me.FeatureExplanationLinkLabel = New System.Windows.Forms.LinkLabel()
			Me.SettingsImageList = New System.Windows.Forms.ImageList(Me.components)
			Me.MainPanel.SuspendLayout()
			Me.LocationGroupBox.SuspendLayout()
			Me.SuspendLayout()
			'
			'SaveFileDialog
			'
			Me.SaveFileDialog.DefaultExt = "pnl"
			resources.ApplyResources(Me.SaveFileDialog, "SaveFileDialog")
			'
			'MainPanel
			'
			resources.ApplyResources(Me.MainPanel, "MainPanel")
			Me.MainPanel.Controls.Add(Me.LocationGroupBox)
			Me.MainPanel.Controls.Add(Me.FeatureExplanationLinkLabel)
			Me.MainPanel.Name = "MainPanel"
			'
			'LocationGroupBox
			'
			resources.ApplyResources(Me.LocationGroupBox, "LocationGroupBox")
			Me.LocationGroupBox.Controls.Add(Me.SelectedLocationTextBox)
			Me.LocationGroupBox.Controls.Add(Me.OpenDialogButton)
			Me.LocationGroupBox.Controls.Add(Me.LocationDescriptionLabel)
			Me.LocationGroupBox.Name = "LocationGroupBox"
			Me.LocationGroupBox.TabStop = False
			'
			'SelectedLocationTextBox
			'
			resources.ApplyResources(Me.SelectedLocationTextBox, "SelectedLocationTextBox")
			Me.SelectedLocationTextBox.Name = "SelectedLocationTextBox"
			Me.SelectedLocationTextBox.ReadOnly = True
			'
			'OpenDialogButton
			'
			resources.ApplyResources(Me.OpenDialogButton, "OpenDialogButton")
			Me.OpenDialogButton.Name = "OpenDialogButton"
			Me.OpenDialogButton.UseVisualStyleBackColor = True
			'
			'LocationDescriptionLabel
			'
			resources.ApplyResources(Me.LocationDescriptionLabel, "LocationDescriptionLabel")
			Me.LocationDescriptionLabel.Name = "LocationDescriptionLabel"
			'
			'FeatureExplanationLinkLabel
			'
			resources.ApplyResources(Me.FeatureExplanationLinkLabel, "FeatureExplanationLinkLabel")
			Me.FeatureExplanationLinkLabel.Name = "FeatureExplanationLinkLabel"
			Me.FeatureExplanationLinkLabel.TabStop = True
			'
			'SettingsImageList
			'
			Me.SettingsImageList.ImageStream = CType(resources.GetObject("SettingsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
			Me.SettingsImageList.TransparentColor = System.Drawing.Color.White
			Me.SettingsImageList.Images.SetKeyName(0, "Sharepoint.gif")
			Me.SettingsImageList.Images.SetKeyName(1, "SimpleHTMLTable.gif")
			Me.SettingsImageList.Images.SetKeyName(2, "Xplica.gif")
			Me.SettingsImageList.Images.SetKeyName(3, "Excel.gif")
			Me.SettingsImageList.Images.SetKeyName(4, "Html.gif")
			Me.SettingsImageList.Images.SetKeyName(5, "Xml.gif")
			'
			'DataStorageForm
			'
			Me.AcceptButton = Nothing
			resources.ApplyResources(Me, "$this")
			Me.Controls.Add(Me.MainPanel)
			Me.FinishButtonEnabled = False
			Me.KeyPreview = True
			Me.MaximumSize = New System.Drawing.Size(592, 321)
			Me.MinimumSize = New System.Drawing.Size(592, 321)
			Me.Name = "DataStorageForm"
			Me.NextButtonOnFinishVisible = False
			Me.MainPanel.ResumeLayout(False)
			Me.LocationGroupBox.ResumeLayout(False)
			Me.LocationGroupBox.PerformLayout()
			Me.ResumeLayout(False)

		End Sub

		Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
		Friend WithEvents MainPanel As System.Windows.Forms.Panel
		Friend WithEvents LocationGroupBox As System.Windows.Forms.GroupBox
		Friend WithEvents SelectedLocationTextBox As System.Windows.Forms.TextBox
		Friend WithEvents OpenDialogButton As System.Windows.Forms.Button
		Friend WithEvents LocationDescriptionLabel As System.Windows.Forms.Label
		Friend WithEvents FeatureExplanationLinkLabel As System.Windows.Forms.LinkLabel
		Friend WithEvents SettingsImageList As System.Windows.Forms.ImageList
	End Class
End Namespace
