' What the export template wizard's site pages (ExportTemplateWizard\SourceSitePage, DestinationSitePage) call and no
' file holds, written from those pages:
' - ActivityLogReports.CopyNavigator: the navigator as the pages hand it the connected webs and the companion services
'   flags and read the task's settings from it (the wizard that implements it is in no file);
' - IActiveCheckService: the SSO companion's site activity service (ActivityExport.ISiteActivityService, over the
'   named pipe of ServiceEndpoints.ActiveCheckServiceUrl – the address DestinationSitePage spells out);
' - RequestContextFactory: the request parity the connection is opened with (RequestParityProvider);
' - ServiceChecks.XPlicaServicesChecker / ServiceDiscovery.XPlicaServiceLocator: whether the site has the companion
'   services, as part 018's SPFeatureVerifier checks it;
' - Contracts.CredentialStore (AppHost.CredentialStore under this name) / CredentialHelper: the stored profiles
'   (part 016's ProfileManagerBase), the user/domain split, the service instance (pipe) name and the program folder;
' - Logging.LogService.GetInstance: the active error log writer (LogService.Instance).
Imports System.Net
Imports System.ServiceModel
Imports Pelvera.DMS
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement

Namespace ActivityLogReports

    Public Interface CopyNavigator
        Property SourceWeb() As SPWeb
        Property DestinationWeb() As SPWeb
        Property HasXPlicaServices() As Boolean
        Property HasSourceXPlicaServices() As Boolean
        Property TaskSettings() As Pelvera.XPlica.Exporting.Model.TaskSettings
    End Interface

    <ServiceContract()>
    Public Interface IActiveCheckService
        Inherits ActivityExport.ISiteActivityService
    End Interface

    Public NotInheritable Class RequestContextFactory

        Private Sub New()
        End Sub

        Public Shared Function GetContext() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

        Public Shared Function GetPortNumber() As String
            Return Pelvera.XPlica.RequestParityProvider.GetRequestParity()
        End Function

    End Class

End Namespace

Namespace ServiceChecks

    Public NotInheritable Class XPlicaServicesChecker

        Private Sub New()
        End Sub

        Public Shared Function CheckStatus(ByVal url As String, ByVal requestManager As HttpRequestManager, ByVal version As SPVersion, ByRef hostName As String) As Boolean
            Return Pelvera.XPlica.Exporting.ProcessManagement.SPFeatureVerifier.VerifyXPlicaServicesExistence(url, url, requestManager, version, hostName)
        End Function

    End Class

End Namespace

Namespace ServiceDiscovery

    Public NotInheritable Class XPlicaServiceLocator

        Private Sub New()
        End Sub

        Public Shared Function IsInstalled(ByVal url As String, ByVal requestManager As HttpRequestManager, ByVal version As SPVersion, ByRef hostName As String) As Boolean
            Return Pelvera.XPlica.Exporting.ProcessManagement.SPFeatureVerifier.VerifyXPlicaServicesExistence(url, url, requestManager, version, hostName)
        End Function

    End Class

End Namespace

Namespace ExportTemplateWizard

    Friend NotInheritable Class ServiceEndpoints
        Public Const ActiveCheckServiceUrl As String = "net.pipe://localhost/XPlicaWindowsServices/{0}.svc"
    End Class

End Namespace

Namespace Contracts

    ''' <summary>The one stored-profile store, AppHost.CredentialStore, under the name these pages call.</summary>
    Public NotInheritable Class CredentialStore : Inherits AppHost.CredentialStore : End Class

    Partial Public NotInheritable Class CredentialHelper

        Private Sub New()
        End Sub

        Public Shared Function SplitUserName(ByVal fullName As String, ByRef userName As String, ByRef domainName As String) As Boolean
            Return ProfileManagerBase.SplitUserAndDomain(fullName, userName, domainName)
        End Function

        ''' <summary>The instance name of the site activity service's pipe.</summary>
        Public Shared Function GetServiceInstanceName() As String
            Return AppHost.AccountSettingsStore.GetXPlicaServiceName()
        End Function

        Public Shared Function GetPipeName() As String
            Return AppHost.AccountSettingsStore.GetXPlicaServiceName()
        End Function

        Public Shared Function GetInstallPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

        Public Shared Function GetHelpPrefix() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

End Namespace

Namespace Logging

    Partial Public NotInheritable Class LogService

        Public Shared Function GetInstance() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Instance
        End Function

    End Class

End Namespace

Namespace Contracts

    ''' <summary>
    ''' The credential manager step's window handle on entering and leaving Load (the window update lock, as the other
    ''' pages take it), and the folder in front of its help topics (the program's folder).
    ''' </summary>
    Public NotInheritable Class ComInterop

        Private Sub New()
        End Sub

        Public Shared Function TrustCurrentApplication(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

    Partial Public NotInheritable Class CredentialHelper

        Public Shared Function GetConfigFolderPath() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

End Namespace

Namespace Contracts

    ''' <summary>The lookup settings page's owner window on entering and leaving its work (the window update lock).</summary>
    Partial Public NotInheritable Class ComInterop

        Public Shared Function SetOwnerWindow(ByVal handle As IntPtr) As Boolean
            Return WizardViews.NativeMethods.LockWindowUpdate(handle)
        End Function

    End Class

    Partial Public NotInheritable Class CredentialHelper

        Public Shared Function GetStartupDirectory() As String
            Return AppDomain.CurrentDomain.BaseDirectory
        End Function

    End Class

End Namespace

Namespace CollectRequests

    ''' <summary>
    ''' The preview of the task's lookup file that the lookup settings page opens (RecordCount, LookupSettings): the data
    ''' file viewer over the lookup settings' rows.
    ''' </summary>
    Public Class LookupDialog
        Inherits Pelvera.XPlica.UIManagement.Dialogs.DataFileViewerDialog

        Public Property RecordCount() As Long
            Get
                Return CLng(RowCount)
            End Get
            Set(ByVal value As Long)
                RowCount = value
            End Set
        End Property

        Public Property LookupSettings() As Pelvera.XPlica.Exporting.Model.LookupDataFile
            Get
                Return TryCast(DataFilePageReader, Pelvera.XPlica.Exporting.Model.LookupDataFile)
            End Get
            Set(ByVal value As Pelvera.XPlica.Exporting.Model.LookupDataFile)
                DataFilePageReader = value
            End Set
        End Property

    End Class

End Namespace

Namespace ExportTemplateWizard

    ''' <summary>
    ''' The lookup settings page's model calls under their names: the lookup file's sheet is read and its rows counted
    ''' (LookupDataFile.IsValidMetadataTable); a task that has no name yet has no id (TaskSettings.TaskName).
    ''' </summary>
    Friend Module LookupSettingsModelNames

        <System.Runtime.CompilerServices.Extension()>
        Friend Function LoadContent(ByVal lookup As Pelvera.XPlica.Exporting.Model.LookupDataFile, ByVal fileName As String, ByVal sheetName As String, ByRef recordCount As Long) As Boolean
            Return lookup.IsValidMetadataTable(fileName, sheetName, recordCount)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Friend Function GetTaskId(ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings) As String
            Return settings.TaskName
        End Function

    End Module

End Namespace

Namespace f

    Public NotInheritable Class FileSaver

        Private Sub New()
        End Sub

        Public Shared Sub SaveStream(ByVal fileName As String, ByVal stream As System.IO.Stream)
            Pelvera.XPlica.UIManagement.TaskWizardManager.ShowFileStream(fileName, stream)
        End Sub

    End Class

End Namespace

Namespace ActivityLogReports

    ''' <summary>
    ''' The migration rule editor as the template wizard's metadata migration page opens it: ActivityLogExport's
    ''' RuleEditorForm for the list, folder or item rules (never the web's), with its title, banner and import label
    ''' under the page's (hashed) names, in the order the page sets them.
    ''' </summary>
    Public Class RuleEditorDialog
        Inherits ActivityLogExport.RuleEditorForm

        Public Sub New(ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings, ByVal listTask As Boolean, ByVal folderTask As Boolean, ByVal itemTask As Boolean)
            MyBase.New(settings, listTask, folderTask, itemTask, False)
        End Sub

        Public WriteOnly Property EditorTitle() As String
            Set(ByVal value As String)
                FormTitle = value
            End Set
        End Property

        Public WriteOnly Property EditorBanner() As String
            Set(ByVal value As String)
                BannerText = value
            End Set
        End Property

        Public WriteOnly Property ImportCaption() As String
            Set(ByVal value As String)
                ImportLabelText = value
            End Set
        End Property

    End Class

End Namespace

Namespace Logging

    Partial Public NotInheritable Class LogService

        Public Shared Function GetErrorLogWriter() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Instance
        End Function

    End Class

End Namespace
