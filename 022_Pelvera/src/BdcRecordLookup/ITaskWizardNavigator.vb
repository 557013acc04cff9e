' A navigator contract for the task wizard that extends INavigator with settable task settings,
' read-only source and destination credentials, and a settable HasDocKITServices flag.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports System.Net

Namespace BdcRecordLookup
    Public Interface ITaskWizardNavigator
        Inherits INavigator

        Property TaskSettings() As TaskSettings

        ReadOnly Property SourceCredential() As ICredentials

        ReadOnly Property DestinationCredential() As ICredentials


        Property HasDocKITServices() As Boolean

    End Interface
End Namespace
