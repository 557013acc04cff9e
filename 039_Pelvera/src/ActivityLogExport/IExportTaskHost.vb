' Defines what an export wizard host must expose to its pages: shared task settings, credentials
' for the source and destination, and flags for whether XPlica services are available.
Imports System.Net
Imports WizardViews
Imports Pelvera.XPlica.Exporting.Model

Namespace ActivityLogExport
    Public Interface IExportTaskHost
        Inherits IViewHost

        Property TaskSettings() As TaskSettings
        ReadOnly Property SourceCredential() As ICredentials
        ReadOnly Property DestinationCredential() As ICredentials
        Property HasXPlicaServices() As Boolean
        Property HasSourceXPlicaServices() As Boolean
    End Interface
End Namespace
