' The designer-managed half of a Windows Forms dialog: it declares the controls and the form's
' private state fields, and disposes of the designer's component container when the form closes.
' The controls are a folder URL box with an explore button and toolstrip buttons for refreshing,
' going up and going home to the connected or root site. There are also three mutually named
' source filters and the columns of the item grids.
Imports Pelvera.RibbonLibrary
Imports Pelvera.SharePoint.ServerBrowsing
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Dockit.AllList.Updating.Model.TaskSettings
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.SharePoint.Remoting.Connection
Imports Pelvera.SharePoint.Remoting.Utils
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Office
Imports Pelvera.Dockit.AllList.UIManagement
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.SharePoint.Remoting.SharePointServices
Imports Pelvera.SharePoint.Remoting.SharePointServices.ServiceReference
Imports System.Collections.Concurrent

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectItemsDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when disposing is True. On the finalizer path, other
        ' managed objects must not be touched. It stays Nothing if the designer never created one.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both paths, so the form always releases its window handle and its
        ' inherited resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the other part of this partial class bind to these
    ''' controls. Assigning a new instance to a field moves those handlers onto it.
    ''' </summary>
    Friend WithEvents RefreshSourceButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ExploreButton As System.Windows.Forms.Button
    Friend WithEvents FolderUrlTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' These three menu items choose between folders only, files only, or both as the source items.
    ''' </summary>
    Friend WithEvents SourceFoldersOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceFilesOnlyOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SourceFoldersAndFilesOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BaloonTip As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HomeDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ConnectedSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RootSiteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' These column fields belong to the item grids, where each column maps one displayed value of
    ''' a row.
    ''' </summary>
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TitleDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Action As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnListRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SNoDelete As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Dim at class level declares a Private field in Visual Basic, the same as the fields marked
    ''' Private below.
    ''' </summary>
    Dim _taskSettings As TaskSettings
    Dim _credentials As System.Net.NetworkCredential
    Private _urlTag As String
    Private _isAddItemsToUpdate As Boolean
    Private _canEnumerateNodes As Boolean 'To check whether node has to be expanded in TV
    Private _objectType As RemoteObjectType
    Private _remoteObject As Object
    Private _destinationUrl As String
    Dim _listDetails As Dictionary(Of String, String)   'To remember listurl & its corresponding title for remembering the tag settings
    Dim _updateView As DataView
    Dim _deleteView As DataView
    Dim _password As String
    Dim _listName As String


    Dim isExplorerViewSelectedPreviously As Boolean

    ''' <summary>
    ''' Being WithEvents, this field's events reach handlers in this form. Setting it to Nothing or
    ''' another instance detaches those handlers from the previous updater.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater

    ''' <summary>
    ''' The form's own changed-state flag. It starts False for every new dialog.
    ''' </summary>
    Private _isDirty As Boolean

    Private _connectProcessorError As String
    Private _destinationListUrl As String
End Class
End Namespace
