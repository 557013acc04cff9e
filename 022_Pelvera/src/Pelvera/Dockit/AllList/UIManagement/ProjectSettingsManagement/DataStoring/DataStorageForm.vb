' Holds the built-in database part of DataStorageForm: two private flags for whether the form is
' showing built-in file or built-in database options, and a setup routine for the database pane.
' That routine sets the header image, the caption and the header title and description from
' resources, and disables the view options button. Unlike the file pane, it sets no location or
' browse labels.
Imports System
Imports System.Drawing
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

#Region "Builtin Database Pane"
#Region "Local Variables"
       
        ''' <summary>
        ''' Both flags start False and are read and written only through the private properties
        ''' below. Nothing in this part of the class sets them.
        ''' </summary>
        Private _isBuiltinFileOptionsForm As Boolean = False
		Private _isBuiltinDatabaseOptionsForm As Boolean = False
#End Region

#Region "Properties"

		Private Property isBuiltinFileOptionsForm() As Boolean
			Get
				Return _isBuiltinFileOptionsForm
			End Get
			Set(ByVal value As Boolean)
				_isBuiltinFileOptionsForm = value
			End Set
		End Property

		Private Property isBuiltinDatabaseOptionsForm() As Boolean
			Get
				Return _isBuiltinDatabaseOptionsForm
			End Get
			Set(ByVal value As Boolean)
				_isBuiltinDatabaseOptionsForm = value
			End Set
		End Property

#End Region

#Region "Methods"

		Private Sub SetBuiltinDatabaseOptions()

		End Sub

		''' <summary>
		''' Sets the same header image and the same disabled view options button as
		''' SetupBuiltinFilePane, with database-specific caption and header text.
		''' </summary>
		Private Sub SetupBuiltinDatabasePane()
			Me.HeaderImage = Global.My.Resources.Available_Database_0201
			Me.EnableViewOptionsButton = False
			Text = AllListResources.Label_DataStore_DatabaseSettings
			HeaderTitle = AllListResources.BuiltinDataBase_Label_HeaderTitle
			HeaderDescription = AllListResources.BuiltinDataBase_Label_HeaderDescription
		End Sub

		Private Sub OnBuiltinDatabaseOptionsButtonClick()
			Try

			Catch exception As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.ShortName,
					ErrorType.Error, exception.Message)
			End Try
		End Sub
#End Region
#End Region
	End Class
End Namespace
