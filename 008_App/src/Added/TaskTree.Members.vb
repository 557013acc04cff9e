' Classes and members of the list-exporter task manager that its files use and that no file holds.
Imports System.ServiceModel

''' <summary>A label and value shown in a task's details.</summary>
Public Class DetailItem
    Public Sub New(ByVal label As String, ByVal value As String)
        Me.Label = label
        Me.Value = value
    End Sub
    Public ReadOnly Property Label As String
    Public ReadOnly Property Value As String
End Class

''' <summary>Cancel flag handed to the settings loader.</summary>
Public Class CancelController
    Private _cancelled As Boolean
    Public Sub SetCancelled(ByVal cancelled As Boolean)
        _cancelled = cancelled
    End Sub
    Public Function IsCancelled() As Boolean
        Return _cancelled
    End Function
End Class

''' <summary>Named-pipe service of the scheduled-task host.</summary>
<ServiceContract()>
Public Interface ITaskService
    <OperationContract(IsOneWay:=True)>
    Sub Close()
End Interface

''' <summary>Colours and banner of a window.</summary>
Public NotInheritable Class ThemeHelper
    Private Sub New()
    End Sub
    Public Shared Sub ApplyTheme(ByVal target As Form, ByVal banner As Image, ByVal large As Boolean)
        target.Icon = Icon.FromHandle(New Bitmap(banner, New Size(16, 16)).GetHicon())
    End Sub
End Class

Namespace Startup
    ''' <summary>The running program as other windows see it.</summary>
    Public Class Application
        Public Shared Property CurrentApplication As Application
        Public ReadOnly Property RegisteredName As String
        Public Sub SetRegisteredName(ByVal name As String)
            _RegisteredName = name
        End Sub
        Public Sub Close()
            CurrentApplication = Nothing
        End Sub
    End Class
End Namespace
