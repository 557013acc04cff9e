' Shows the bulk-export security choice from the task settings. Three option values map onto two
' option controls plus a checkbox that only matters next to ImportAll. Load sets the page
' description and then checks controls to match the stored option. Save rebuilds the option from
' the controls on the same stored object. Errors in either step are logged, and the base Load or
' Save still runs.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
Friend Class BulkSecurityView
    Inherits FormView
    Implements IWizardViewTransition

    Dim _taskSettings As XPlica.Exporting.Model.TaskSettings
    Dim _bulkSecurityOptions As XPlica.Exporting.Model.BulkExportSecurityOption

    Friend Sub New(ByVal viewName As String, ByVal settings As XPlica.Exporting.Model.TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        ' Load and Save both use this captured reference, not the settings property.
        _bulkSecurityOptions = _taskSettings.BulkExportSecurity
        InitializeComponent()
    End Sub
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Return (Navigator.NextViewName = String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return (Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return (Navigator.NextViewName <> String.Empty)
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property
    Public Overrides Sub Load()
        Try
            Me.Description = My.Resources.SecurityDescription

            Select Case _bulkSecurityOptions.option

                Case XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.ImportAll
                    ImportAllOption.Checked = True
                    ' The checkbox is cleared explicitly, so a leftover tick cannot turn plain
                    ' ImportAll into ImportAllExceptWssOnly on the next Save.
                    chkWssOnlyOption.Checked = False
                    Exit Select

                Case XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.None
                    ' The checkbox is left untouched here because Save ignores it unless ImportAll
                    ' is checked.
                    NoneOption.Checked = True
                    Exit Select

                Case XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.ImportAllExceptWssOnly
                    ' The combined value is shown as ImportAll plus a ticked checkbox, and Save
                    ' reverses this mapping.
                    ImportAllOption.Checked = True
                    chkWssOnlyOption.Checked = True
                    Exit Select
            End Select


        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Wizards, My.Resources.Load, ex.Message)

        Finally
            MyBase.Load()
        End Try

    End Sub
    Public Overrides Sub Save()
        Try
            ' For example, ImportAll checked with the checkbox ticked saves
            ' ImportAllExceptWssOnly, and with it unticked saves ImportAll.
            If ImportAllOption.Checked Then
                If chkWssOnlyOption.Checked Then
                    _bulkSecurityOptions.option = Exporting.Model.BulkExportSecurityOption.BulkSecurity.ImportAllExceptWssOnly
                Else
                    _bulkSecurityOptions.option = Exporting.Model.BulkExportSecurityOption.BulkSecurity.ImportAll
                End If
            ElseIf NoneOption.Checked Then
                ' If neither option control is checked, the stored option keeps its previous value
                ' instead of falling back to None.
                _bulkSecurityOptions.option = Exporting.Model.BulkExportSecurityOption.BulkSecurity.None
            End If
        Catch ex As Exception
            ' Logged and swallowed, so the base Save in Finally still runs.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.Wizards, My.Resources.Save, ex.Message)
        Finally
            MyBase.Save()
        End Try

    End Sub
End Class
End Namespace
