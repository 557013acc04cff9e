Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Exporting.Model
Imports System.Net

Namespace Pelvera.XPlica.UIManagement
    ''' <summary>
    ''' The ITaskContext describes the task container. Container will house all the instances
    ''' </summary>
    Public Interface ITaskContext
        Inherits INavigator

        Property TaskSettings() As TaskSettings
        ''' <summary>
        ''' Source and destination sites use separate credentials, so one copy can span two sites
        ''' that need different logins.
        ''' </summary>
        ReadOnly Property SourceCredential() As ICredentials
        ReadOnly Property DestinationCredential() As ICredentials
        Property HasXPlicaServices() As Boolean
        Property HasSourceXPlicaServices() As Boolean
    End Interface

    Public Interface ITaskView
        Inherits IView

        Sub Reset()
    End Interface
End Namespace
