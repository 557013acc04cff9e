' Shows and edits the document versioning choice stored in the task's file options as a wizard
' page. Load maps the stored value onto one of four radio buttons, Save maps the checked button
' back into the settings, and a change handler marks the page dirty. Load and Save log any
' exception and then call the base implementation in a Finally block. The navigation properties
' derive Back, Next and Finish availability from the navigator's neighbouring view names.
Imports System
Imports Pelvera.XPlica.Exporting.Logging
Imports Pelvera.XPlica.Exporting.Model
Imports My.Resources
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Friend Class DocumentVersioningView
    Inherits FormView
    Implements IWizardViewTransition

    Private _metadata As MetadataSettings
    Private _lookup As LookupDataFile
    Private _taskSettings As TaskSettings

    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        ' Load and Save read and write FileOptions through this reference, so edits land on the
        ' settings object the caller passed in.
        Me._taskSettings = settings
        _lookup = Me._taskSettings.Lookup
        InitializeComponent()
    End Sub

#Region " Implementations "

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered on the last page (no next view name), or on any page once the
            ' wizard object is not new; Or evaluates both operands.
            Return Navigator.NextViewName = String.Empty Or Not TaskWizardManager.GetWizardObjectIsNewValue(ParentForm)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            ' An empty previous view name means this is the first page, so Back is disabled.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

#End Region


#Region " Form Methods "

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Moving back does not validate this page first.
            Return False
        End Get
    End Property

    Public Overrides Sub Load()

        Try


            ' A stored value matching none of the four cases leaves every button in its designer
            ' state.
            Select Case (_taskSettings.FileOptions.DocumentVersioning)
                Case FileOptions.DocumentVersioningOptions.MajorCheckin
                    MajorCheckinRadioButton.Checked = True
                Case FileOptions.DocumentVersioningOptions.MinorCheckin
                    MinorCheckinRadioButton.Checked = True
                Case FileOptions.DocumentVersioningOptions.UseSourceVersioning
                    UseSourceVersioningRadioButton.Checked = True
                Case FileOptions.DocumentVersioningOptions.LeaveAsIs
                    LeaveAsIsRadioButton.Checked = True
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.DocumentVersioningView, LoadFailure, ex.Message)
        Finally
            ' The base Load runs even when reading the settings throws.
            MyBase.Load()
        End Try
    End Sub

    Public Overrides Sub Save()
        Try
            If MajorCheckinRadioButton.Checked Then
                _taskSettings.FileOptions.DocumentVersioning = FileOptions.DocumentVersioningOptions.MajorCheckin
            ElseIf MinorCheckinRadioButton.Checked Then
                _taskSettings.FileOptions.DocumentVersioning = FileOptions.DocumentVersioningOptions.MinorCheckin
            ElseIf UseSourceVersioningRadioButton.Checked Then
                _taskSettings.FileOptions.DocumentVersioning = FileOptions.DocumentVersioningOptions.UseSourceVersioning
            Else
                _taskSettings.FileOptions.DocumentVersioning = FileOptions.DocumentVersioningOptions.LeaveAsIs
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.DocumentVersioningView, SaveFailure, ex.Message)
        Finally
            ' The base Save runs after the value is written or the failure is logged.
            MyBase.Save()
        End Try
    End Sub
#End Region

    Private Sub FileOptions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseSourceVersioningRadioButton.CheckedChanged, MinorCheckinRadioButton.CheckedChanged, MajorCheckinRadioButton.CheckedChanged
        ' Flags unsaved changes whenever the source, minor or major button changes state.
        IsDirty = True
    End Sub
End Class
End Namespace
