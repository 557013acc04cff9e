' Holds the settings of one task and opens the matching modal editor for it: name, type, subtype,
' application path and whether it is new. ShowWizard picks WizardHost when TaskType equals
' FormulaStrings.Task and TaskXCopy for any other value. It hands the form this object and an
' action type derived from SubTaskType, and disposes the form when the dialog closes. Each form
' keeps a reference back to this object, which lets IsNewTaskForm ask either form type whether it
' is editing a new task. TaskType and SubTaskType are read inside ShowWizard, so set them before
' calling it.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports App.FieldMapping

Namespace TaskWizard
Public Class WizardBase
    Inherits AppUtilities.BaseObject

    Private _ApplicationPath As String = String.Empty

    Private _Name As String = String.Empty

    Private _TaskType As String = String.Empty


    Private _SubTaskType As String = String.Empty

    Private _IsNewTask As Boolean = False

    Public Property ApplicationPath() As String
        Get
            Return _ApplicationPath
        End Get
        Set(ByVal value As String)
            _ApplicationPath = value
        End Set
    End Property

    ''' <summary>
    ''' If anything inside the Try throws, the full exception text is logged and execution falls off
    ''' the end of the function, returning DialogResult.None. Finally disposes the form as soon as
    ''' the dialog closes, so when ShowWizard returns only what the form stored on this object
    ''' remains.
    ''' </summary>
    Public Function ShowWizard() As System.Windows.Forms.DialogResult
        Dim frmAllListTaskBasic As WizardHost
        Dim frmAllListTaskXCopy As TaskXCopy

        If _TaskType = FormulaStrings.Task Then

            frmAllListTaskBasic = New WizardHost
            Try
                ' The form gets this object itself, so it can read and change the task settings.
                ' ActionType then removes every occurrence of the delimiter, not just a leading or
                ' trailing one: a subtype "A", delimiter, "B" becomes "AB".
                frmAllListTaskBasic.WizardBaseObject = Me

                'As the Subtype value will be same for all plugins, just truncate the plugin name. In order tp break the control using plugin name
                frmAllListTaskBasic.ActionType = _SubTaskType.Replace(FormulaStrings.ActionDelimiter, "")

                Return frmAllListTaskBasic.ShowDialog
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.CreatePropretiesForm, FormulaStrings.WizardSourceFileName, ex.ToString)
            Finally
                frmAllListTaskBasic.Dispose()
                frmAllListTaskBasic = Nothing
            End Try
        Else

            ' Every task type other than FormulaStrings.Task lands here. This includes the initial
            ' empty string, and the XCopy delimiter is stripped instead.
            frmAllListTaskXCopy = New TaskXCopy
            Try
                frmAllListTaskXCopy.WizardBaseObject = Me

                'As the Subtype value will be same for all plugins, just truncate the plugin name. In order tp break the control using plugin name
                frmAllListTaskXCopy.ActionType = _SubTaskType.Replace(FormulaStrings.XCopyActionDelimiter, "")

                Return frmAllListTaskXCopy.ShowDialog
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.CreatePropretiesForm, FormulaStrings.WizardSourceFileName, ex.ToString)
            Finally
                frmAllListTaskXCopy.Dispose()
                frmAllListTaskXCopy = Nothing
            End Try

        End If
    End Function

    Public Property TaskName As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property TaskType As String
        Get
            Return _TaskType
        End Get
        Set(ByVal value As String)
            _TaskType = value
        End Set
    End Property

    Public Property SubTaskType As String
        Get
            Return _SubTaskType
        End Get
        Set(ByVal value As String)
            _SubTaskType = value
        End Set
    End Property

    Public Property IsNewTask() As Boolean
        Get
            Return _IsNewTask
        End Get
        Set(ByVal value As Boolean)
            _IsNewTask = value
        End Set
    End Property

    ''' <summary>
    ''' A form of any other type, or Nothing, matches neither TypeOf test. The function then ends
    ''' without a Return and yields False, the default Boolean.
    ''' </summary>
    Public Shared Function IsNewTaskForm(ByVal frm As Form) As Boolean
        If TypeOf frm Is TaskXCopy Then
            Return CType(frm, TaskXCopy).WizardBaseObject.IsNewTask
        ElseIf TypeOf frm Is WizardHost Then
            Return CType(frm, WizardHost).WizardBaseObject.IsNewTask
        End If
    End Function
End Class
End Namespace
