' Designer-generated part of a Windows Forms form that holds its cleanup logic, its control and
' grid-column fields, and the plain fields for its connection, paging and search state.
Imports Pelvera.Windows.Application
Imports Pelvera.Common.Utilities
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Common.ComponentModel
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.Common.Logging
Imports Pelvera.Win32
Imports Pelvera.Common.Threading
Imports Pelvera.SPListX.UIManagement
Imports Pelvera.SPListX.UIManagement.Sources
Imports Pelvera.Common.Security
Imports Pelvera.SharePoint.Remoting.UserProfileService
Imports Pelvera.SharePoint.Remoting.SiteManagement
Imports System.ComponentModel

Namespace ItemImport
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ItemImportForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only when called with disposing set to True, and only if the
        ' container was ever created. A finalizer-driven call, with disposing False, leaves
        ' managed objects alone.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' The base form's disposal runs on every call, whether or not the component container
        ' exists.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets event handlers attach to these controls through Handles clauses, and Friend
    ''' exposes them to other code in the same assembly.
    ''' </summary>
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents DestinationTitleLabel As System.Windows.Forms.Label
    Friend WithEvents DestinationURLComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DestinationURLTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SearchCountItemLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The grid mixes column kinds: a check box column and a button column sit among the text
    ''' columns.
    ''' </summary>
    Friend WithEvents MultiSelectCheckBoxColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TitleColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DestinationDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderTraversalDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderTraversalButtonColumn As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ItemTypeDataGridViewColumn As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Per-form state sits beside the controls, and each field keeps its type default until
    ''' assigned. Strings and the settings object start as Nothing, numbers as zero.
    ''' </summary>
    Private _taskSettings As Pelvera.SPListX.Exporting.Model.TaskSettings
    Private _sourceSiteUrl As String
    Private _destinationSiteUrl As String
    Private _connectedSiteUrl As String
    ''' <summary>
    ''' Long gives the count a 64-bit range, unlike the Integer used for the page field.
    ''' </summary>
    Private _itemCount As Long
    Private _currentFolderPath As String
    Private _currentPage As Integer
    Private _searchQuery As String
    Private _refinerText As String

    ''' <summary>
    ''' Both flags start as False when the form is created.
    ''' </summary>
    Private _isConnected As Boolean
    Private _isSearchResultsVisible As Boolean

End Class

End Namespace
