Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
''' <summary>
''' Wizard page that shows the bulk import overwrite option as three radio buttons and writes the
''' choice back on Save.
''' </summary>
Friend Class BulkOverwriteOptions
    Inherits FormView
    Implements IWizardViewTransition
    ''' <summary>
    ''' Task Settings which hold the existing data
    ''' </summary>
    Private _taskSettings As TaskSettings

    ''' <summary>
    ''' Options for Bulk Import overwrite
    ''' </summary>
    Private _bulkOverWriteOption As BulkImportOverwrite

    ''' <summary>
    ''' Constructor of View class receives a string as a parameter
    ''' </summary>
    ''' <param name="viewName">This should be a unique string, the 
    ''' Wizard control uses to identify the views</param>
    ''' <remarks>ViewName can also be set using the View Properties 
    ''' window without writing a parameterized constructor</remarks>
    Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
        MyBase.New(viewName)
        _taskSettings = settings
        ' settings must not be Nothing, or the constructor fails before the form is built.
        _bulkOverWriteOption = _taskSettings.BulkImportOverwrite
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only when there is no next page, so Finish and Next are never both
            ' available.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property
    ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property
    ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property
    ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            Return False
        End Get
    End Property
    Public Overrides Sub Load()
        Try
            ' There is no Case Else, so an unlisted value leaves every button unchecked.
            Select Case _bulkOverWriteOption.option
                Case BulkImportOverwrite.BulkImportVersion.AppendVersion
                    AppendVersion.Checked = True
                Case BulkImportOverwrite.BulkImportVersion.IgnoreVersion
                    IgnoreVersionOption.Checked = True
                Case BulkImportOverwrite.BulkImportVersion.OverWriteVersion
                    OverWriteOption.Checked = True
            End Select
        Catch ex As Exception
            ' Only the message is logged and the exception is not rethrown; MyBase.Load still runs
            ' in Finally.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.BulkOverwriteOptions, My.Resources.Message_Form_Load, ex.Message)
        Finally
            MyBase.Load()
        End Try

    End Sub

    Public Overrides Sub Save()
        Try
            If AppendVersion.Checked Then
                _bulkOverWriteOption.option = BulkImportOverwrite.BulkImportVersion.AppendVersion
            ElseIf IgnoreVersionOption.Checked Then
                _bulkOverWriteOption.option = BulkImportOverwrite.BulkImportVersion.IgnoreVersion
            Else
                _bulkOverWriteOption.option = BulkImportOverwrite.BulkImportVersion.OverWriteVersion
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.BulkOverwriteOptions, My.Resources.SaveError, ex.Message)
        Finally
            MyBase.Save()
        End Try

    End Sub


End Class
End Namespace
