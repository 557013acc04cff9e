' Sets up the built-in file destination pane of DataStorageForm by taking the caption, the header
' title, description and image, and the labels for the location field and browse button from
' resources. It also disables the view options button and hides the help link.
Imports System
Imports System.Drawing
Imports System.IO
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Common
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Dockit.AllList.Global.Logging.Model
Imports Pelvera.Dockit.AllList.Updating.Common
Imports Pelvera.Dockit.AllList.Updating.Logging


Namespace Pelvera.Dockit.AllList.UIManagement.ProjectSettingsManagement.DataStoring
	Partial Class DataStorageForm
		Inherits WizardForm

#Region "BuiltIn File Destination Pane"

#Region "Methods"
		''' <summary>
		''' Sets only captions, labels and visibility, and reads or stores no location value.
		''' </summary>
		Private Sub SetupBuiltinFilePane()
			Text = AllListResources.Label_DataStore_FileSettings
			HeaderTitle = AllListResources.BuiltinFile_Label_HeaderTitle
			HeaderDescription = AllListResources.BuiltinFile_Label_HeaderDescription
			Me.HeaderImage = Global.My.Resources.Available_Database_0201
			Me.EnableViewOptionsButton = False


			Me.LocationDescriptionLabel.Text = AllListResources.BuiltinFile_Label_Location
			Me.OpenDialogButton.Text = AllListResources.Label_Browse
			Me.FeatureExplanationLinkLabel.Text = AllListResources.BuiltinFile_Label_HelpContent
			' The link is given its text but is hidden, so nothing it shows can be clicked.
			Me.FeatureExplanationLinkLabel.Visible = False
		End Sub

#End Region

#End Region
	End Class
End Namespace
