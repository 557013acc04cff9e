' ActivityExport.MetadataMappingForm (the other version of the mapping-templates window): the names it calls its
' character-mapping store and editor, its listing of a web's users and permission levels, and its small helpers by.
' Each joins the member of the same work that the built mapping wizard (MappingWizard.MappingWizardForm) calls under
' its own name (Contracts.CharacterMapper, Controls2.CharacterMappingControl, ListingNamespace.IRequestManager).
Namespace AppEnvironmentHost

    Partial Public Class CharacterConverter

        Public Function GetCategoryNames() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return Profiles()
        End Function

        Public Function GetCharcterGroups() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return Profiles()
        End Function

        Public Sub AddMapping(ByVal name As String)
            Add(name)
        End Sub

        Public Sub AddMapping(ByVal name As String, ByVal findChars As String, ByVal replaceChars As String)
            Add(name, findChars, replaceChars)
        End Sub

        Public Function GetCharacters(ByVal name As String) As DataRow()
            Return Mappings(name)
        End Function

        Public Function getaddCharacterMapping(ByVal name As String) As DataRow()
            Return Mappings(name)
        End Function

        Public Sub ClearMappings(ByVal name As String)
            Clear(name)
        End Sub

        Public Function RemoveCategory(ByVal name As String) As Boolean
            Return Delete(name)
        End Function

        Public Sub WriteMappingSettings()
            Save()
        End Sub

    End Class

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>The folder of the mapping templates and their files (TemplatesFolder).</summary>
        Public Shared Function GetMappingsFolder() As String
            Return TemplatesFolder
        End Function
    End Class

End Namespace

Namespace Controls2

    Partial Public Class CharacterMappingControl

        Public Sub EnableUnicode(ByVal value As Boolean)
            EnableTreeview(value)
        End Sub

        Public Sub ShowUnicodeList(ByVal value As Boolean)
            EnableButton(value)
        End Sub

        Public Sub CreateTree(ByVal rows As DataRow())
            LoadTree(rows)
        End Sub

        Public Sub GetCharacterMappingData(ByVal findText As String)
            updateDatatable(findText)
        End Sub

        Public Sub SetExportEnabledBasedonTreeView()
            CharacterMappingLoaded()
        End Sub

        ''' <summary>The profile's rows as the grid shows them (the grid's table).</summary>
        Public Function GetMappingTable() As DataTable
            Return CType(MappingGridView.DataSource, DataTable)
        End Function

        Public Sub AcceptMappingChanges()
            RefreshMappings()
        End Sub

        Public Function AnyChangeExists() As Boolean
            Return IsModified()
        End Function

        Public Sub LoadChanges(ByVal value As Boolean)
            SetModified(value)
        End Sub

        Public Sub ClearCharacterdata()
            LoadCharacterMapping()
        End Sub

        Public Function GetEdited() As Boolean
            Return getCharacterMappingSaved()
        End Function

        Public Sub SetEdited(ByVal value As Boolean)
            setCharacterMappingSaved(value)
        End Sub

    End Class

End Namespace

Namespace ActivityExport

    Partial Public NotInheritable Class ClientIdentity
        ''' <summary>The connection's request parity (bmv).</summary>
        Public Shared Function GetTargetSharePointurlName() As String
            Return bmv()
        End Function
    End Class

    ''' <summary>Adds a node to a tree's node collection on the tree's thread (TreeNodeCollection.Add).</summary>
    Public Delegate Function NodeAddDelegate(ByVal node As TreeNode) As Integer

    ''' <summary>The template a summary page link names: a tree node matches when its text is that name.</summary>
    Public Class NodeFilter
        Public sourcePath As String

        Public Function MatchesNodeText(ByVal node As TreeNode) As Boolean
            Return String.Equals(node.Text, sourcePath)
        End Function
    End Class

    ''' <summary>The error of a failed users load, shown to the user.</summary>
    Public Class FirstErrorDialog
        Public Property Failure As Exception

        Public Function ShowErrorMessage() As DialogResult
            Return CType(MsgBox(Failure.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, UiText.UnableToProcessRequest()), DialogResult)
        End Function
    End Class

    ''' <summary>The error of a failed permission levels load, shown to the user.</summary>
    Public Class PermissionsLoadErrorHolder
        Inherits FirstErrorDialog
    End Class

    Partial Public Class MetadataMappingForm
        Private characterMappings As AppEnvironmentHost.CharacterConverter
        Private characterSettings As AppEnvironmentHost.CharacterConverter = New AppEnvironmentHost.CharacterConverter()
        Private mappedColumns As List(Of Pelvera.DocKIT.Controls.MappingColumns)
        Private permissionsMappingSettings As Pelvera.DocKIT.Controls.PermissionsMappingSettings
        Private templateUsageChecker As MappingWizard.TaskOperations = New MappingWizard.TaskOperations()

        ' The three mapping tables a new domain, user or permission template starts from (emptied when it is created).
        Private ReadOnly Property accountssMapper As DataTable
            Get
                Return domainMappingTable
            End Get
        End Property

        Private ReadOnly Property usersRolesMapper As DataTable
            Get
                Return userMappingTable
            End Get
        End Property

        Private ReadOnly Property permissionsMapper As DataTable
            Get
                Return permissionMappingTable
            End Get
        End Property
    End Class

End Namespace

Namespace SharePointConnection
    ''' <summary>The users or permission sources picker MetadataMappingForm opens: the built source browser
    ''' (as the mapping wizard's ItemPickerDialog); the picker fills the list it is given.</summary>
    Public Class PermissionPickerDialog
        Inherits SourceBrowserForm

        Public Sub New(ByVal itemsListView As ListView, ByVal sharePermission As Boolean, ByVal isSource As Boolean)
            MyBase.New(itemsListView, sharePermission)
        End Sub
    End Class
End Namespace

Namespace RemoteSiteModel
    Partial Public Class SiteDataResult
        Public Function GetUrl() As String
            Return Url
        End Function

        Public Function GetWebInfo() As Pelvera.SharePoint.Remoting.SPWeb
            Return _site
        End Function
    End Class
End Namespace

Namespace SharePointClientHost

    Public Module SiteFamilyNames
        ''' <summary>The web's version family.</summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function GetFamily(ByVal web As Pelvera.SharePoint.Remoting.SPWeb) As Pelvera.SharePoint.Remoting.SPVersionFamily
            Return web.SPVersion
        End Function
    End Module

    Partial Public Class SharePointConnection2
        Private connectedWeb As Pelvera.SharePoint.Remoting.SPWeb

        ''' <summary>Connects to the web at url; its users and permission levels are then listed by ProcessRequest.</summary>
        Public Function GetSiteData(ByVal url As String, ByRef statusInfo As String, ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater) As Global.RemoteSiteModel.SiteDataResult
            connectedWeb = Connect(url, String.Empty, updater)
            If connectedWeb Is Nothing Then Throw New SiteServices.VerificationException(url)
            Return New Global.RemoteSiteModel.SiteDataResult(connectedWeb)
        End Function

        ''' <summary>Hands the connected web's site users (LoadUsers) or permission levels (LoadPermissionLevels) to the handler.</summary>
        Public Sub ProcessRequest(ByVal requestType As Pelvera.SharePoint.Remoting.RequestManagement.RequestType, ByVal handler As SPUpdateHandler, ByVal includeAll As Boolean, ByVal filter As String)
            If connectedWeb Is Nothing Then Return
            If requestType = Pelvera.SharePoint.Remoting.RequestManagement.RequestType.LoadUsers Then
                For Each user As Pelvera.SharePoint.Remoting.SharePointUser In connectedWeb.AllUsers
                    handler.OnCollect(New ListMemberBrowserObject(CStr(user.ID), user.LoginName, ListMemberBrowserObject.MemberType.CustomList))
                Next
            ElseIf requestType = Pelvera.SharePoint.Remoting.RequestManagement.RequestType.LoadPermissionLevels Then
                For Each role As Pelvera.SharePoint.Remoting.SPRoleDefinition In connectedWeb.RoleDefinitions
                    handler.OnCollect(New XLListMemberBrowserObject(role.Name))
                Next
            End If
        End Sub
    End Class

End Namespace

Namespace ActivityExport

    ''' <summary>The form's mode mapping, one for the program (written from its one call, Instance(); the form reads no member of it).</summary>
    Public NotInheritable Class ModeMapping
        Private Shared ReadOnly sharedMapping As New ModeMapping()

        Private Sub New()
        End Sub

        Public Shared Function Instance() As ModeMapping
            Return sharedMapping
        End Function
    End Class

    Partial Public Class MetadataMappingForm
        Private modeMapper As ModeMapping
    End Class

End Namespace

' MappingWizard.TaskOperations is the built copy of this version's ActivityExport.TaskManager (out, a repeat): the
' names MetadataMappingForm asks it by before a template is deleted, each TaskOperations' member of the same check.
Namespace MappingWizard

    Partial Public Class TaskOperations

        ''' <summary>A task uses the template in that group (HasTaskMatching).</summary>
        Public Function IsUsedByCategory(ByVal templateName As String, ByVal groupIndex As Integer) As Boolean
            Return HasTaskMatching(templateName, groupIndex)
        End Function

        ''' <summary>A task's lookup names the template (IsScheduleTaskNameExists).</summary>
        Public Function IsUsedByTask(ByVal templateName As String) As Boolean
            Return IsScheduleTaskNameExists(templateName)
        End Function

        ''' <summary>A task's source uses the template (HasTaskWithTemplate).</summary>
        Public Function IsUsedBySchedule(ByVal templateName As String) As Boolean
            Return HasTaskWithTemplate(templateName)
        End Function

    End Class

End Namespace
