' What the other version's items page (App/Filters/MoveFilesPage: the task's items, picked in ImportForm through its
' Add/Edit button, and the move of the source files after the run; MainTaskPage's third page) calls and no file holds,
' joined to 010's task model as its built twins (SelectItemsDialog's items, PostMigrationSettingsPage's move) read it:
' - the page's GetWizardObject = the navigator that added it (INavigatorPage), which holds the task
'   (ImportModel.ImportTaskSettings, a base of ITaskSettingsOwner) and the connected web (ActivityExport.IImportView);
' - the task (ContentSource): GetSiteSettings = its site's connection parameters (GetSiteUrl = URL, GetServerVersion = the
'   sign-in provider the connection takes), GetMoveSettings = 010's SourceMoveItem (MoveOption by its value,
'   TargetLocation, DeleteExistingFile), GetMoveMappings().GetItems() = the task's items (ItemsToImport's table);
' - FileMoveConstants.MoveOptions.FilesShortcutsCurrentFolder = the first move option (the page's default);
' - SharePointConnection2.OpenWeb = Connect (the web as IImportView, which ImportForm takes as its Web);
'   IImportView is disposable (the page disposes the web it opened); SiteServices.SiteDataResult is its own view;
' - CredentialLookup.GetDefaultTargetLocation = 010's default move target;
' - GridNativeHelper.ClearWindowHandle = the painting lock (IntPtr.Zero releases it), ClientIdentity.GetClientName
'   (placeholder), the page's UpdateMoveItems (the items grid read again from the task, on the form's thread).
' Mends in the page (two declarations typed by names no file holds): its task field is the task (ContentSource, what
' the navigator's Tasksettings holds), its credential the form's (Net.ICredentials, what TaskWizardForm.Credential holds).
Namespace ImportModel

    ''' <summary>The navigator holding the task, as the items page reads it.</summary>
    Public Interface ImportTaskSettings
        Inherits ITaskSettingsReceiver
    End Interface

    Partial Public Interface ITaskSettingsOwner
        Inherits ImportTaskSettings
    End Interface

    Partial Public Class ConnectionParameters
        Public Function GetSiteUrl() As String
            Return _site.URL
        End Function

        ''' <summary>The sign-in provider the site's connection takes.</summary>
        Public Function GetServerVersion() As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
            Return _site.Provider
        End Function
    End Class

    ''' <summary>The move of the source files after the run (010's SourceMoveItem) under the page's names.</summary>
    Public Class SourceMoveSettings
        Private ReadOnly _move As Pelvera.Dockit.Importing.Model.SourceMoveItem

        Public Sub New(ByVal move As Pelvera.Dockit.Importing.Model.SourceMoveItem)
            _move = move
        End Sub

        Public Function GetMoveOption() As FileMoveConstants.MoveOptions
            Return CType(_move.MoveOption, FileMoveConstants.MoveOptions)
        End Function

        Public Sub SetMoveOption(ByVal value As FileMoveConstants.MoveOptions)
            _move.MoveOption = CType(value, Pelvera.Dockit.Importing.Model.SourceMoveItem.MoveOptions)
        End Sub

        Public Function GetTargetLocation() As String
            Return _move.TargetLocation
        End Function

        Public Sub SetTargetLocation(ByVal value As String)
            _move.TargetLocation = value
        End Sub

        Public Function GetDeleteIfExists() As Boolean
            Return _move.DeleteExistingFile
        End Function

        Public Sub SetDeleteIfExists(ByVal value As Boolean)
            _move.DeleteExistingFile = value
        End Sub
    End Class

    ''' <summary>The task's items (what ImportForm adds).</summary>
    Public Class ItemMappings
        Private ReadOnly _items As Pelvera.Dockit.Importing.Model.ItemsToImport

        Public Sub New(ByVal items As Pelvera.Dockit.Importing.Model.ItemsToImport)
            _items = items
        End Sub

        Public Function GetItems() As DataTable
            Return _items.ContentTable
        End Function
    End Class

    Partial Public Class ContentSource
        Public Function GetSiteSettings() As ConnectionParameters
            Return GetParameters()
        End Function

        Public Function GetMoveSettings() As SourceMoveSettings
            Return New SourceMoveSettings(SourceMoveItem)
        End Function

        Public Function GetMoveMappings() As ItemMappings
            Return New ItemMappings(ItemsToImport)
        End Function
    End Class

End Namespace

Namespace ActivityExport

    Partial Public Interface IImportView
        Inherits IDisposable
    End Interface

    Partial Public NotInheritable Class ClientIdentity
        ''' <summary>The client's name the connection sends (hidden: a placeholder, its own name).</summary>
        Public Shared Function GetClientName() As String
            Return NameOf(GetClientName)
        End Function
    End Class

End Namespace

Namespace SiteServices

    Partial Public Class SiteDataResult
        Implements ActivityExport.IImportView

        ''' <summary>The web is its own view (the items page holds it as the view ImportForm takes).</summary>
        Private Property View As Global.RemoteSiteModel.SiteDataResult Implements ActivityExport.IImportView.Web
            Get
                Return Me
            End Get
            Set(ByVal value As Global.RemoteSiteModel.SiteDataResult)
            End Set
        End Property
    End Class

End Namespace

Namespace SharePointClientHost

    Partial Public Class SharePointConnection2
        ''' <summary>Connects to the site's web (as GetTargetWebURLDescription).</summary>
        Public Function OpenWeb(ByVal url As String, ByVal fileUrl As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As SiteServices.SiteDataResult
            Return GetTargetWebURLDescription(url, fileUrl, updater)
        End Function
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>Where the source files go when the task moves none (010's default move target).</summary>
        Public Shared Function GetDefaultTargetLocation() As String
            Return Global.Contracts.AppPaths.DefaultTargetLocation()
        End Function
    End Class

    Partial Public NotInheritable Class GridNativeHelper
        ''' <summary>Releases (IntPtr.Zero) or sets the painting lock of a window.</summary>
        Public Shared Sub ClearWindowHandle(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub
    End Class

End Namespace

Namespace App.Filters

    Partial Class MoveFilesPage
        Implements AppEnvironmentHost.INavigatorPage

        Public Property TaskItem As AppEnvironmentHost.IWizardPageNavigator Implements AppEnvironmentHost.INavigatorPage.TaskItem

        Private Function GetWizardObject() As AppEnvironmentHost.IWizardPageNavigator
            Return TaskItem
        End Function

        ''' <summary>Reads the items grid again from the task (on the form's thread).</summary>
        Private Sub UpdateMoveItems(ByVal reload As Boolean)
            If ItemsDataGridView.InvokeRequired Then
                ItemsDataGridView.Invoke(New Action(Of Boolean)(AddressOf UpdateMoveItems), reload)
                Return
            End If
            If reload Then ItemsDataGridView.DataSource = Nothing
            ItemsDataGridView.DataSource = tasksettings.GetMoveMappings().GetItems()
        End Sub
    End Class

End Namespace
