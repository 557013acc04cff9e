' Keeps the settings of one task (application path, name, type and whether it is new) and shows a
' modal wizard form that is given this object, so the form can read and set these values while it
' is open.
Imports System.Windows.Forms

Namespace TaskWizard
Public Class TaskConfigurator
    Inherits AppEnvironmentHost.IWizardSession

    Private _applicationPath As String
    Private _taskName As String
    Private _taskType As String
    Private _isNewTask As Boolean

    Public Sub New()
    End Sub

    Public Property ApplicationPath() As String
        Get
            Return _applicationPath
        End Get
        Set(ByVal value As String)
            _applicationPath = value
        End Set
    End Property

    Public Function ShowWizard() As DialogResult
        Dim wizardForm As TaskWizardForm = New TaskWizardForm
        ' Assigned before ShowDialog so the form already holds this object when it starts showing.
        wizardForm.WizardBaseObject = Me
        ShowWizard = wizardForm.ShowDialog()
        ' Each call builds and disposes its own form, so the values set during the wizard remain
        ' only on this object.
        wizardForm.Dispose()
        wizardForm = Nothing
    End Function

    Public Property TaskName() As String
        Get
            Return _taskName
        End Get
        Set(ByVal value As String)
            _taskName = value
        End Set
    End Property

    Public Property TaskType() As String
        Get
            Return _taskType
        End Get
        Set(ByVal value As String)
            _taskType = value
        End Set
    End Property

    Public Property ISNewTask() As Boolean
        Get
            Return _isNewTask
        End Get
        Set(ByVal value As Boolean)
            _isNewTask = value
        End Set
    End Property
End Class
End Namespace
