Imports System.Text
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports TaskWizard

' MappingWizard.MappingWizardForm (the other version's mapping-templates window): the form's state that its files read and
' write but that no file declares, written from their uses; its string tables (DocKITStringConstants, Common) and process
' names, which the first commit holds nowhere: placeholders, their own names.
Namespace MappingWizard

    Partial Public Class MappingWizardForm

        ' The template being edited (its metadata settings and column mapping: 020's MappingSettings).
        Private DocumentMetadata As Pelvera.DocKIT.Controls.MappingSettings = New Pelvera.DocKIT.Controls.MappingSettings()
        Private mapSets As Pelvera.DocKIT.Controls.MappingSettings
        Private generalMappingSettings As Pelvera.DocKIT.Controls.MappingSettings
        Private columnMappingProperties As Pelvera.DocKIT.Controls.MappingSettings
        Private defaultMappingSettings As Pelvera.DocKIT.Controls.MappingSettings
        Private permissionsSettings As Pelvera.DocKIT.Controls.PermissionsMappingSettings
        Private permissionMappingSettings As Pelvera.DocKIT.Controls.PermissionsMappingSettings
        Private permissionsMappingProperties As Pelvera.DocKIT.Controls.PermissionsMappingSettings
        Private charSettings As Contracts.CharacterMapper
        Private characterMappingSettings As Contracts.CharacterMapper
        Private objcharactermapping As Contracts.CharacterMapper

        ' The templates summary page (HTML) and the loading log.
        Private LogDetailHtml As StringBuilder = New StringBuilder()
        Private strMessage As StringBuilder = New StringBuilder()
        Private chkFileslenght As Integer
        Private _progressValue As Integer
        Private UsermappingDirectoryList As List(Of String) = New List(Of String)
        Private PermissionsmappingDirectoryList As List(Of String) = New List(Of String)
        Private PrmappingDirectoryList As List(Of String) = New List(Of String)
        Private FieldMappingFilenameList As List(Of String) = New List(Of String)
        Private userMappingNames As List(Of String) = New List(Of String)
        Private defaultProperties As List(Of String) = New List(Of String)
        Private listOfDomainId As List(Of String) = New List(Of String)
        Private mSharePointColumnList As List(Of String) = New List(Of String)
        Private mMetadataColumnList As List(Of String) = New List(Of String)
        Private mFilePropertyColumnList As List(Of String) = New List(Of String)

        Private profileDomainTable As DataTable = New DataTable()

        ' The selected mapping row (the value dialog's host values) and the row walk.
        Private mDestination As String = String.Empty
        Private mSourceType As String = String.Empty
        Private mSource As String = String.Empty
        Private mAlternateValue As String = String.Empty
        Private mDestinationTag As String = String.Empty
        Private mAlternateValueIndex As Integer
        Private mIsFile As Boolean
        Private MaxDGColumnsCount As Integer
        Private IsAutoloadSourceTextbox As Integer
        Private IsAutoOnLoad As Integer

        ' The destination the users and permissions are read from.
        Private DestinationURL As String = String.Empty
        Private _logFilesPath As String = String.Empty
        Private DestinationAuthenticationMode As SPAuthenticationMode
        Private DestinationProvider As StsProvider
        Private DestinationCredentials As System.Net.ICredentials
        Private ExistingTemplate As String = String.Empty

        ' State flags.
        Private CopyOnCreate As Boolean
        Private IsLoading As Boolean
        Private IsCancel As Boolean
        Private IsCheckedProgramatically As Boolean
        Private isSelected As Boolean
        Private isDirty As Boolean
        Private isLoaded As Boolean
        Private isLoadingSettings As Boolean
        Private isSourceDomainEnabled As Boolean
        Private isMappingModified As Boolean
        Private isMappingDeleted As Boolean
        Private isUserModified As Boolean
        Private isDomainModified As Boolean
        Private isPermissionModified As Boolean
        Private isSaveButtonClicked As Boolean
        Private isFoldersUnsaved As Boolean
        Private isDomainsUnsaved As Boolean
        Private isUsersUnsaved As Boolean
        Private isPermissionsUnsaved As Boolean
        Private isCharacterMappingSaved As Boolean
        Private isPermissionSourceListProgammaticallyInvoked As Boolean
        Private mIsLoadingColumns As Boolean
        Private chkTreeviewEvent As Boolean
        Private dgIsEditOption As Boolean
        Private saveOnClose As Boolean = True
        Private mappingChanged As Boolean
        Private importOptionsChanged As Boolean
        Private generalMappingChanged As Boolean
        Private domainMappingChanged As Boolean
        Private userMappingChanged As Boolean
        Private permissionMappingChanged As Boolean
        Private characterMappingChanged As Boolean

        ' The wizard's nine steps (the pages of WizardPages, in order).
        Private _stepPage1 As TabPage
        Private _stepPage2 As TabPage
        Private _stepPage3 As TabPage
        Private _stepPage4 As TabPage
        Private _stepPage5 As TabPage
        Private _stepPage6 As TabPage
        Private _stepPage7 As TabPage
        Private _stepPage8 As TabPage
        Private _stepPage9 As TabPage

        Private Delegate Function AddNodeDelegate(ByVal node As TreeNode) As Integer
        Private Delegate Function ResultCallback(Of T)() As T

        ''' <summary>The pages SetWizardPage shows.</summary>
        Private Enum MappingConfigPages
            Root
            FoldersMapping
            DomainMapping
            UserMapping
            PermissionsMapping
            CharacterMapping
            List
            ReportPage
            Start
        End Enum

        ''' <summary>
        ''' The background processes HandleProcessStart runs, under the names their starters start them by: the template
        ''' tree and summary page (OpenNewMappingProcess), the destination's users (UserMap_TargetLoginProcess) and
        ''' permission levels (PermissionMap_TargetLoginProcess), the directory's users (LoadingDomainInfoMsg), the login
        ''' profiles' removal (RemoveProfilesTask); LoadWebs is started by its own name, LoadStsProviders by none.
        ''' </summary>
        Private NotInheritable Class ProcessNames
            Private Sub New()
            End Sub
            Public Const LoadStsProviders As String = NameOf(LoadStsProviders)
            Public Const LoadWebs As String = NameOf(LoadWebs)
            Public Shared ReadOnly ShowMessage As String = ResourceStrings.RemoveProfilesTask()
            Public Shared ReadOnly LoadToolStripProgressBar As String = ResourceStrings.OpenNewMappingProcess()
            Public Shared ReadOnly LoadSourceUsers As String = ResourceStrings.LoadingDomainInfoMsg()
            Public Shared ReadOnly LoadActualSourceUsers As String = ResourceStrings.UserMap_TargetLoginProcess()
            Public Shared ReadOnly LoadSourcePermissions As String = ResourceStrings.PermissionMap_TargetLoginProcess()
        End Class

        ''' <summary>The form's string table (placeholders: their own names).</summary>
        Private NotInheritable Class DocKITStringConstants
            Private Sub New()
            End Sub
            Public Const tagSampleMapping As String = NameOf(tagSampleMapping)
            Public Const tagError As String = NameOf(tagError)
            Public Const tagWarning As String = NameOf(tagWarning)
            Public Const tagMappingName As String = NameOf(tagMappingName)
            Public Const tagUSER As String = NameOf(tagUSER)
            Public Const processTemplateTreeView As String = NameOf(processTemplateTreeView)
            Public Const processLoadingStsProviders As String = NameOf(processLoadingStsProviders)
            Public Const processLoadWebs As String = NameOf(processLoadWebs)
            Public Const processLoadSourceUsers As String = NameOf(processLoadSourceUsers)
            Public Const processGettingSourceUsers As String = NameOf(processGettingSourceUsers)
            Public Const processGettingSourcePermissions As String = NameOf(processGettingSourcePermissions)
            Public Const template As String = NameOf(template)
            Public Const root As String = NameOf(root)
            Public Const characterMapping As String = NameOf(characterMapping)
            Public Const PermissionMapping As String = NameOf(PermissionMapping)
        End Class

        ''' <summary>The form's column and option names (placeholders: their own names).</summary>
        Private NotInheritable Class Common
            Private Sub New()
            End Sub
            Public Const ImportField As String = NameOf(ImportField)
            Public Const ImportEmpty As String = NameOf(ImportEmpty)
            Public Const ImportTodayDate As String = NameOf(ImportTodayDate)
            Public Const ImportFolderCorrespondingMetadataValue As String = NameOf(ImportFolderCorrespondingMetadataValue)
            Public Const UseFolderNameDisplayName As String = NameOf(UseFolderNameDisplayName)
            Public Const UseFileNameDisplayName As String = NameOf(UseFileNameDisplayName)
            Public Const UseFolderCorrespondingMetadataValue As String = NameOf(UseFolderCorrespondingMetadataValue)
            Public Const UseFileCreatedDateDisplayName As String = NameOf(UseFileCreatedDateDisplayName)
            Public Const UseFileModifiedDateDisplayName As String = NameOf(UseFileModifiedDateDisplayName)
            Public Const CharacterOptionDisplayName As String = NameOf(CharacterOptionDisplayName)
            Public Const FileNameField As String = NameOf(FileNameField)
            Public Const SystemDateListTitle As String = NameOf(SystemDateListTitle)
            Public Const SystemUserListTitle As String = NameOf(SystemUserListTitle)
            Public Const SystemDateTypeListTitle As String = NameOf(SystemDateTypeListTitle)
            Public Const SystemUserTypeListTitle As String = NameOf(SystemUserTypeListTitle)
            Public Const CurrentUser As String = NameOf(CurrentUser)
            Public Const Checkin As String = NameOf(Checkin)
            Public Const CheckInDisplayName As String = NameOf(CheckInDisplayName)
        End Class

    End Class

End Namespace

' Contracts.CharacterMapper: the mapping wizard's character-mapping templates (MappingWizardForm's charSettings,
' characterMappingSettings): 020's CharacterMapping (the profiles store) under the names the other version calls it by.
Namespace Contracts

    Public Class CharacterMapper
        Inherits Pelvera.DocKIT.CharacterMapping

        Public Function GetDictionaryNames() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return Profiles()
        End Function

        Public Function GetMappingNames() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return Profiles()
        End Function

        Public Sub AddMapping(ByVal name As String)
            Add(name)
        End Sub

        Public Sub AddMapping(ByVal name As String, ByVal findChars As String, ByVal replaceChars As String)
            Add(name, findChars, replaceChars)
        End Sub

        Public Function GetMappingRows(ByVal name As String) As DataRow()
            Return Mappings(name)
        End Function

        Public Function GetWebsList(ByVal name As String) As DataRow()
            Return Mappings(name)
        End Function

        Public Sub ClearDictionary(ByVal name As String)
            Clear(name)
        End Sub

        Public Function RemoveDictionary(ByVal name As String) As Boolean
            Return Delete(name)
        End Function

        Public Sub AddPolicytoInstance()
            Save()
        End Sub

    End Class

End Namespace

' Controls2.WizardControl and Controls2.CharacterMappingControl (MappingWizardForm's page control and character-mapping
' editor): 020's WizardPages (the tab control whose strip is hidden) and 020's CharacterMappingControl (the find/replace
' grid of one profile), with the members the other version calls them by.
Namespace Controls2

    Public Class WizardControl
        Inherits Pelvera.DocKIT.Controls.WizardPages
    End Class

    Partial Public Class CharacterMappingControl
        Inherits Pelvera.DocKIT.Controls.CharacterMappingControl

        Private savedFlag As Boolean

        ''' <summary>Shows the rows of a profile.</summary>
        Public Sub LoadTree(ByVal rows As DataRow())
            Me.Rows = rows
            Me.IsDirty = False
        End Sub

        Public Sub EnableTreeview(ByVal value As Boolean)
            Me.Enabled = value
        End Sub

        Public Sub EnableButton(ByVal value As Boolean)
            Me.Editable = value
        End Sub

        ''' <summary>Sets the find text of the input row.</summary>
        Public Sub updateDatatable(ByVal findText As String)
            Me.FindTextValue = findText
        End Sub

        Public Sub CharacterMappingLoaded()
            Me.IsDirty = False
        End Sub

        ''' <summary>Starts a new profile: no rows.</summary>
        Public Sub LoadCharacterMapping()
            Me.Clear()
            Me.IsDirty = False
        End Sub

        Public Sub RefreshMappings()
            Me.Rows = Me.Rows
        End Sub

        Public Function GetMappingGrid() As DataGridView
            Return Me.MappingGridView
        End Function

        Public Function GetMappingRows() As DataRow()
            Return Me.Rows
        End Function

        Public Function IsModified() As Boolean
            Return Me.IsDirty
        End Function

        Public Sub SetModified(ByVal value As Boolean)
            Me.IsDirty = value
        End Sub

        Public Function getCharacterMappingSaved() As Boolean
            Return savedFlag
        End Function

        Public Sub setCharacterMappingSaved(ByVal value As Boolean)
            savedFlag = value
        End Sub

    End Class

End Namespace

' MappingWizard.MappingWizardForm: the names its files give to one thing, joined to it. The domain, user and permission
' mapping tables are the three tables the constructor builds and binds to DomainGridView, UserGridView and
' permissionsGridview; the nine page names SetWizardPage shows are the nine pages of WizardPages; the row walk's
' position (mItemQueueNum, selectedItemIndex) is one index into ItemsToMapListView, and ProcessItem selects that row.
Namespace MappingWizard

    Partial Public Class MappingWizardForm

        Private Property mDomainDictionaryTable As DataTable
            Get
                Return _domainTable
            End Get
            Set(ByVal value As DataTable)
                _domainTable = value
            End Set
        End Property

        Private Property mUserMappingTable As DataTable
            Get
                Return _userTable
            End Get
            Set(ByVal value As DataTable)
                _userTable = value
            End Set
        End Property

        Private Property mPermissionMappingTable As DataTable
            Get
                Return _permissionTable
            End Get
            Set(ByVal value As DataTable)
                _permissionTable = value
            End Set
        End Property

        Private ReadOnly Property mColumnMappingTable As DataTable
            Get
                Return _domainTable
            End Get
        End Property

        Private ReadOnly Property mFileMappingTable As DataTable
            Get
                Return _userTable
            End Get
        End Property

        Private ReadOnly Property mPropertyMappingTable As DataTable
            Get
                Return _permissionTable
            End Get
        End Property

        Private ReadOnly Property DomainsTable As DataTable
            Get
                Return _domainTable
            End Get
        End Property

        Private ReadOnly Property UsersTable As DataTable
            Get
                Return _userTable
            End Get
        End Property

        Private ReadOnly Property PermissionsTable As DataTable
            Get
                Return _permissionTable
            End Get
        End Property

        Private ReadOnly Property DomainSettingsDataGrid As DataGridView
            Get
                Return DomainGridView
            End Get
        End Property

        Private ReadOnly Property UserSettingsDataGrid As DataGridView
            Get
                Return UserGridView
            End Get
        End Property

        Private ReadOnly Property permissionSettingsDataGrid As DataGridView
            Get
                Return permissionsGridview
            End Get
        End Property

        Private ReadOnly Property RootPage As TabPage
            Get
                Return _stepPage1
            End Get
        End Property

        Private ReadOnly Property FolderMappingPage As TabPage
            Get
                Return _stepPage2
            End Get
        End Property

        Private ReadOnly Property DomainMappingPage As TabPage
            Get
                Return _stepPage3
            End Get
        End Property

        Private ReadOnly Property UserMappingPage As TabPage
            Get
                Return _stepPage4
            End Get
        End Property

        Private ReadOnly Property PermissionMappingPage As TabPage
            Get
                Return _stepPage5
            End Get
        End Property

        Private ReadOnly Property CharacterMappingPage As TabPage
            Get
                Return _stepPage6
            End Get
        End Property

        Private ReadOnly Property StartPage As TabPage
            Get
                Return _stepPage7
            End Get
        End Property

        Private ReadOnly Property ImportList As TabPage
            Get
                Return _stepPage8
            End Get
        End Property

        Private ReadOnly Property ReportSettingsPage As TabPage
            Get
                Return _stepPage9
            End Get
        End Property

        Private mItemQueueNum As Integer

        Private Property selectedItemIndex As Integer
            Get
                Return mItemQueueNum
            End Get
            Set(ByVal value As Integer)
                mItemQueueNum = value
            End Set
        End Property

        Private ReadOnly Property mItemCount As Integer
            Get
                Return ItemsToMapListView.Items.Count
            End Get
        End Property

        Private Function ProcessItem() As Boolean
            Return NavigateToSelectedItem()
        End Function

    End Class

End Namespace

' The dialogs MappingWizard.MappingWizardForm opens under the other version's ActivityDialogs names: the built dialogs
' that do the same work (a new template's name; a copy's name; a new template's name and group; users and groups from
' the domain controller; a SharePoint site to connect to).
Namespace ActivityDialogs

    Public Class DestinationDialog
        Inherits SharePointConnection.DestinationNameDialog
    End Class

    Public Class MappingNameDialog
        Inherits Pelvera.Dockit.UIManagement.Dialogs.CopyTemplateDialog

        Public Sub New(ByVal sourceName As String, ByVal isColumnMappingTemplate As Boolean, ByVal index As Integer)
            MyBase.New(sourceName, isColumnMappingTemplate, index)
        End Sub
    End Class

    Public Class GroupSelectionDialog
        Inherits SharePointConnection.DestinationNameForm

        Public Sub New(ByVal selectedGroup As Integer)
            MyBase.New(selectedGroup)
        End Sub
    End Class

    Public Class UserPickerDialog
        Inherits Pelvera.Dockit.UIManagement.Dialogs.LoadFromDCDialog
    End Class

    Public Class CredentialsDialog
        Inherits SharePointConnection.SharePointConnectDialog

        Public Sub New(ByVal importFile As Boolean, ByVal importContent As Boolean)
            MyBase.New(importFile, importContent)
        End Sub
    End Class

End Namespace

' MappingWizard.MappingWizardForm: the tables a new domain, user or permission template starts from (emptied when the
' template is created: the three mapping tables), and the tables the grid editor edits.
Namespace MappingWizard

    Partial Public Class MappingWizardForm

        Private ReadOnly Property _oThreadLst As DataTable
            Get
                Return _domainTable
            End Get
        End Property

        Private ReadOnly Property AdUsersToPropertyDictionary As DataTable
            Get
                Return _userTable
            End Get
        End Property

        Private ReadOnly Property permissions As DataTable
            Get
                Return _permissionTable
            End Get
        End Property

        Private ReadOnly Property primaryMappings As DataTable
            Get
                Return _userTable
            End Get
        End Property

        Private ReadOnly Property secondaryMappings As DataTable
            Get
                Return _permissionTable
            End Get
        End Property

    End Class

End Namespace

' ListingNamespace: the other version's listing of a SharePoint web's members (MappingWizardForm's destination users and
' permission levels). The form's ListLoadRequest collects them (ListingCollectorBase); the request manager connects to
' the web (032's HttpRequestManager.Connect) and hands each site user (a ListingItem) or permission level (a
' FileListingItem) to the collector.
Namespace ListingNamespace

    Public Interface ListingCollectorBase
        Sub OnCollect(ByVal result As CollectResult)
        ReadOnly Property Name As String
        ReadOnly Property Type As Definitions.DefinitionType
        ReadOnly Property Family As Pelvera.SharePoint.Remoting.SPVersionFamily
        ReadOnly Property Url As String
    End Interface

    ''' <summary>One member the listing hands on.</summary>
    Public Class CollectResult
    End Class

    ''' <summary>A member with an id and a title (a site user).</summary>
    Public Class ListingItem
        Inherits CollectResult

        Public Enum MemberType
            List
            Document
            Other
        End Enum

        Public Sub New(ByVal id As String, ByVal title As String, ByVal itemType As MemberType)
            Me.Id = id
            Me.Title = title
            Me.ItemType = itemType
        End Sub

        Public ReadOnly Property Id As String
        Public ReadOnly Property Title As String
        Public ReadOnly Property ItemType As MemberType
    End Class

    ''' <summary>A member known by its name only (a permission level).</summary>
    Public Class FileListingItem
        Inherits CollectResult

        Public Sub New(ByVal fileName As String)
            Me.FileName = fileName
        End Sub

        Public ReadOnly Property FileName As String
    End Class

    Namespace Definitions
        Public Enum DefinitionType
            [None]
        End Enum
    End Namespace

    Partial Public Class IRequestManager

        Private ReadOnly webUrl As String
        Private connectedWeb As Pelvera.SharePoint.Remoting.SPWeb

        ''' <summary>A connection to the web at url, as the mapping wizard makes it (the log folder is not used here).</summary>
        Public Sub New(ByVal url As String, ByVal credentials As System.Net.ICredentials, ByVal logFilesPath As String, ByVal provider As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider, ByVal parentWindow As System.Windows.Forms.Form)
            MyBase.New(credentials, String.Empty, Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Windows, provider, parentWindow)
            webUrl = url
        End Sub

        ''' <summary>Connects to the web; its users and permission levels are then listed by GettingUsernames.</summary>
        Public Function GetUserProfiles(ByVal templateName As String, ByRef statusInfo As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Pelvera.SharePoint.Remoting.SPWeb
            Dim fileUrl As String = String.Empty
            connectedWeb = Connect(webUrl, fileUrl, updater)
            Return connectedWeb
        End Function

        ''' <summary>Hands the connected web's site users (GettingSPUsers) or permission levels (GettingSPPermissions) to the collector.</summary>
        Public Sub GettingUsernames(ByVal requestType As Pelvera.SharePoint.Remoting.RequestManagement.RequestType, ByVal collector As ListingCollectorBase, ByVal includeAll As Boolean, ByVal filter As String)
            If connectedWeb Is Nothing Then Return
            If requestType = Pelvera.SharePoint.Remoting.RequestManagement.RequestType.GettingSPUsers Then
                For Each user As Pelvera.SharePoint.Remoting.SharePointUser In connectedWeb.AllUsers
                    collector.OnCollect(New ListingItem(user.ID, user.LoginName, ListingItem.MemberType.List))
                Next
            ElseIf requestType = Pelvera.SharePoint.Remoting.RequestManagement.RequestType.GettingSPPermissions Then
                For Each role As Pelvera.SharePoint.Remoting.SPRoleDefinition In connectedWeb.RoleDefinitions
                    collector.OnCollect(New FileListingItem(role.Name))
                Next
            End If
        End Sub

    End Class

End Namespace

' The connected web as the mapping wizard's listing reads it: its address, and its version family (GetSources,
' GetSourceCollection().GetChildSources()).
Namespace MappingWizard

    Public Module SiteListingNames

        <System.Runtime.CompilerServices.Extension()>
        Public Function GetSources(ByVal web As Pelvera.SharePoint.Remoting.SPWeb) As String
            Return web.Url
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function GetSourceCollection(ByVal web As Pelvera.SharePoint.Remoting.SPWeb) As Pelvera.SharePoint.Remoting.SPWeb
            Return web
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function GetChildSources(ByVal web As Pelvera.SharePoint.Remoting.SPWeb) As Pelvera.SharePoint.Remoting.SPVersionFamily
            Return web.SPVersion
        End Function

    End Module

End Namespace

' MappingWizard.MappingWizardForm: the rest of what its files call and no file holds. The column lists (SharePoint,
' metadata and file-property columns) are 020's column manager settings; the destination's address and provider are
' read under a second name each (_destinationWebUrl, DestinationStsProvider); the credentials store hands on the
' credentials the user gave in the connect dialog; ErrorCheckHelper names the tree entries that are not templates (a
' group's "new" entry, the "nothing available" entry, the read-only sample template); MessageDialog shows an error;
' GlobalConstants holds the directory root the source users are read from (placeholder: its own name).
Namespace MappingWizard

    Partial Public Class MappingWizardForm

        Private ColumnMetadata As Pelvera.DocKIT.Controls.ColumnManagerSettings = Pelvera.DocKIT.Controls.ColumnManagerSettings.LoadOrCreate()

        Private ReadOnly Property importSettings As Pelvera.DocKIT.Controls.ColumnManagerSettings
            Get
                Return ColumnMetadata
            End Get
        End Property

        Private Property _destinationWebUrl As String
            Get
                Return DestinationURL
            End Get
            Set(ByVal value As String)
                DestinationURL = value
            End Set
        End Property

        Private Property DestinationStsProvider As StsProvider
            Get
                Return DestinationProvider
            End Get
            Set(ByVal value As StsProvider)
                DestinationProvider = value
            End Set
        End Property

        Private ReadOnly Property CredentialsStore As MappingWizardForm
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The credentials given for the destination in the connect dialog.</summary>
        Private Function GetCredentialsManager() As System.Net.ICredentials
            Return DestinationCredentials
        End Function

        Private mappingDefaultsProvider As MappingDefaults = New MappingDefaults()

        ''' <summary>A template's defaults: a new, unnamed column mapping template.</summary>
        Private NotInheritable Class MappingDefaults
            Public Function CreateDefaults() As Pelvera.DocKIT.Controls.MappingSettings
                Return Pelvera.DocKIT.Controls.MappingSettings.LoadTemplate(String.Empty)
            End Function
        End Class

        Private NotInheritable Class ErrorCheckHelper
            Private Sub New()
            End Sub

            ''' <summary>The group's "new" entry (its own title, any group).</summary>
            Public Shared Function CheckNewMappingClicked(ByVal title As String, ByVal groupIndex As Integer) As Boolean
                Return String.Equals(title, ResourceStrings.NewTemplateName(), StringComparison.InvariantCultureIgnoreCase)
            End Function

            ''' <summary>The "nothing available" entry of an empty group.</summary>
            Public Shared Function CheckEmptyNodeClicked(ByVal title As String) As Boolean
                Return String.Equals(title, ResourceStrings.NothingAvailable(), StringComparison.InvariantCultureIgnoreCase)
            End Function

            ''' <summary>The read-only sample template.</summary>
            Public Shared Function CheckNewMappingName(ByVal title As String) As Boolean
                Return String.Equals(title, DocKITStringConstants.tagSampleMapping, StringComparison.InvariantCultureIgnoreCase)
            End Function
        End Class

        Private Enum MessageDialogIcon
            Localhost
        End Enum

        Private NotInheritable Class MessageDialog
            Private Sub New()
            End Sub

            Public Shared Function Show(ByVal ex As Exception, ByVal caption As String, ByVal buttons As MsgBoxStyle, ByVal icon As MessageDialogIcon) As DialogResult
                Return CType(MsgBox(ex.Message, buttons Or MsgBoxStyle.Exclamation, caption), DialogResult)
            End Function
        End Class

        Private NotInheritable Class GlobalConstants
            Private Sub New()
            End Sub
            Public Const rootLDAPPATH As String = NameOf(rootLDAPPATH)
        End Class

    End Class

End Namespace

Namespace Contracts

    Partial Public NotInheritable Class AccountValidator
        ''' <summary>The saved login profiles' names (MappingWizardForm's profile list).</summary>
        Public Shared Function GetProfiles(ByVal sortAsListed As Boolean) As String()
            Return GetProfileNames(sortAsListed)
        End Function
    End Class

End Namespace

Namespace ActivityDialogs

    ''' <summary>The users or permission sources picker the mapping wizard opens: the built source browser.</summary>
    Public Class ItemPickerDialog
        Inherits SharePointConnection.SourceBrowserForm

        Public Sub New(ByVal itemsListView As ListView, ByVal sharePermission As Boolean)
            MyBase.New(itemsListView, sharePermission)
        End Sub
    End Class

End Namespace

' MappingWizard.MappingWizardForm's option names: the other version's choices for a template's file and folder name,
' content type, approval status and comments, check-in comment, dates and users (the form writes them into the
' template's metadata settings and reads them back to show the mapping list; this version's 020 option enums hold
' other choices). Written from the form's uses, only the members it names; the first (0) is the one a new template's
' settings hold: keep the item's own value.
Namespace MappingWizard

    Public Interface IDesignerSupport
    End Interface

    Public Interface IDesignerLayout
    End Interface

    Public Interface IDesignerBinding
    End Interface

    Public Interface IMappingCommands
    End Interface

    ''' <summary>The template groups of the tree, by their position (a summary page link ends with the digit).</summary>
    Public Enum GroupId
        ColumnMapping
        DomainMapping
        UserMapping
        PermissionMapping
        RenamingMapping
    End Enum

    Public Enum MetadataNameOptions
        UseOriginal
        FileName
        FileName_Picture
        None
        SharePointValue
        UseCharacterValue
        UseDatabaseValue
        UseFileName
        UseFolderCorrespondingMetadataValue
        UseFolderName
        UseValueInCSVFile
        ValueOfCamlField
    End Enum

    Public Enum MetadataSystemDateUpdateOptions
        UseOriginal
        CurrentDate
        CurrentMonth
        CurrentYear
        LastTwentyFourHours
        MapColumn
        None
        OneWeekFromNow
        SetToToday
        SystemDate_MM_dd_yyyy
        SystemDate_dd_MM_yyyy
        SystemDate_yyyy_MM_dd
        UseDatabaseValue
        UseFileCreatedDate
        UseFileModifiedDate
        UseFolderCorresponding
        UseValuesInCSVFile
    End Enum

    Public Enum MetadataSystemUserUpdateOptions
        UseOriginal
        Department
        DisplayName
        Email
        None
        Organization
        SamAccountName
        SetToCurrentUser
        UseDatabaseValue
        UseFolderCorresponding
        UseValueInCSVFile
        User_Displayname
        User_EmailName
        User_Fullname
        User_Loginname
    End Enum

    Public Enum MetadataContentTypeOptions
        UseOriginal
        ApplicationName
        ContentType
        ContentType_Document
        ContentType_Picture
        ContentType_SharePointValue
        ContentType_ValueInCamlfield
        FileExtension
        MIMEType
        None
        UTI
        UseCharacterValue
        UseDatabaseValue
        UseFileName
        UseFolderCorrespondingMetadataValue
        UseFolderName
        UseValueInCSVFile
    End Enum

    Public Enum MetadataContentApprovalStatusOptions
        UseOriginal
        ApprovedBy
        ContentApprovalsStatus_Document_SharePointValue
        ContentApprovalsStatus_Picture_SharePointValue
        ContentApprovalsStatus_SharePointValue
        CreatedBy
        CurrentDate
        ModifiedBy
        No_Change
        Standard
        UseFileName
        UseFolderCorrespondingMetadataValue
        UseFolderName
        ContentApprovalsStatus_ValueInCamlField
    End Enum

    Public Enum MetadataCheckInCommentOptions
        UseOriginal
        None
        SharePointValue
        SharePointValueInCamlField
        SystemValue
        SystemValue_Picture
        UseCharacterValue
        UseFileName
        UseFolderCorrespondingMetadataValue
        UseFolderName
        UseValueInCSVFile
    End Enum

    Public Enum MetadataApproverCommentOptions
        UseOriginal
        ApprovalComments
        ApprovedBy
        ContentApprovalsStatus_Document_SharePointValue
        ContentApprovalsStatus_Picture_SharePointValue
        CreatedBy
        CurrentDate
        ModifiedBy
        None
        SharePointValue
        UseFileName
        UseFolderCorrespondingMetadataValue
        UseFolderName
        UseValueInCSVFile
        ValueInCamlField
    End Enum

End Namespace
