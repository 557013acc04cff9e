' Lets a task's views navigate and share one task's settings, source and destination credentials,
' and a HasDocKITServices flag.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.AllList.Updating.Model

Namespace Pelvera.Dockit.AllList.UIManagement
    Public Interface ITaskContext
        Inherits INavigator

        Property TaskSettings As TaskSettings

        ReadOnly Property SourceCredential As System.Net.ICredentials

        ReadOnly Property DestinationCredential As System.Net.ICredentials

        Property HasDocKITServices As Boolean

    End Interface
End Namespace
