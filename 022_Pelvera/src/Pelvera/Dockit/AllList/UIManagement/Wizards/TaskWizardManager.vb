' Holds the settings of a task being created or edited and opens the matching wizard dialog for
' it. Callers assign TaskType, SubTaskType, the task name, the new-task flag, the web and the
' template manager before calling ShowWizard, because the wizard reads them while it is shown.
' ShowWizard picks the library wizard or the quick-update wizard by TaskType. It passes itself as
' the wizard's WizardBaseObject and disposes the dialog once it closes. GetWizardObjectIsNewValue
' reads the new-task flag back from either wizard form.
Imports System
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards

    Public Class TaskWizardManager
        Implements IWizardManager

#Region " Variable Declaration Section "
        Private m_DatabasePath As String = String.Empty
        Private m_TaskName As String = String.Empty
        Private m_TaskType As String = String.Empty
        Private m_SubTaskType As String = String.Empty
        Private _isNewTask As Boolean = False
#End Region

#Region " Property Section "


        Public Property ApplicationPath() As String Implements IWizardManager.ApplicationPath
            Get
                Return (m_DatabasePath)
            End Get
            Set(ByVal value As String)
                m_DatabasePath = value
            End Set
        End Property


        ''' <summary>
        ''' Returns the dialog's result. If an exception occurs after the wizard is constructed, the
        ''' error is only logged and the local, which starts as Nothing, comes back as
        ''' DialogResult.None.
        ''' </summary>
        Public Function ShowWizard() As System.Windows.Forms.DialogResult Implements IWizardManager.ShowWizard

            Dim _dialogResult As System.Windows.Forms.DialogResult = Nothing

            ' Only an exact match with LibraryTaskTypeName() selects the library wizard; every
            ' other TaskType gets the quick-update wizard.
            If (m_TaskType = LibraryTaskTypeName()) Then  'Then Check for sub task ""


                Dim _createTaskWizard As LibraryTaskWizard = New LibraryTaskWizard

                Try
                    ' The wizard reads its task settings through this reference, so every property
                    ' it needs must already be assigned.
                    _createTaskWizard.WizardBaseObject = Me
                    ' ActionType is SubTaskType with the library prefix removed. Replace removes
                    ' every occurrence of the prefix, not only a leading one, and leaves the text
                    ' unchanged when the prefix is absent.
                    _createTaskWizard.ActionType = m_SubTaskType.Replace(LibraryActionPrefix(), String.Empty)

                    ' ShowDialog blocks until the wizard closes, so the result is known before
                    ' Finally runs.
                    _dialogResult = _createTaskWizard.ShowDialog
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ShowWizardLogSource(), ShowWizardLogDetail(), ex.ToString)
                Finally
                    ' Disposing in Finally releases the form whether the dialog closed normally or
                    ' threw.
                    _createTaskWizard.Dispose()
                    _createTaskWizard = Nothing
                End Try


            Else

                Dim _createTaskWizard As QuickUpdateTaskWizard = New QuickUpdateTaskWizard

                Try
                    _createTaskWizard.WizardBaseObject = Me

                    ' Same derivation as the library branch, but stripping the quick-update prefix
                    ' instead.
                    _createTaskWizard.ActionType = m_SubTaskType.Replace(QuickUpdateActionPrefix(), String.Empty)
                    _dialogResult = _createTaskWizard.ShowDialog

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ShowWizardLogSource(), ShowWizardLogDetail(), ex.ToString)
                Finally
                    _createTaskWizard.Dispose()
                    _createTaskWizard = Nothing

                End Try


            End If

            Return (_dialogResult)

        End Function


        Public Property TaskName() As String Implements IWizardManager.TaskName
            Get
                Return Me.m_TaskName
            End Get
            Set(ByVal value As String)
                Me.m_TaskName = value
            End Set
        End Property

        Public Property TaskType() As String Implements IWizardManager.TaskType
            Get
                Return m_TaskType
            End Get
            Set(ByVal value As String)
                m_TaskType = value
            End Set
        End Property

        Public Property SubTaskType() As String Implements IWizardManager.SubTaskType
            Get
                Return m_SubTaskType
            End Get
            Set(ByVal value As String)
                m_SubTaskType = value
            End Set
        End Property

        Public Property IsNewTask() As Boolean Implements IWizardManager.IsNewTask
            Get
                Return Me._isNewTask
            End Get
            Set(ByVal value As Boolean)
                Me._isNewTask = value
            End Set
        End Property

        Private _web As Pelvera.SharePoint.Remoting.WebManagement.WebClient
        Public Property Web As Pelvera.SharePoint.Remoting.WebManagement.WebClient Implements IWizardManager.Web
            Get
                Return Me._web
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.WebManagement.WebClient)
                Me._web = value
            End Set
        End Property

        Public Property TemplateMgr As DMS.ITemplateManager Implements IWizardManager.TemplateMgr
            Get
                Return _tmpMgr
            End Get

            Set(value As DMS.ITemplateManager)
                Me._tmpMgr = value
            End Set
        End Property

        Private _tmpMgr As DMS.ITemplateManager
        ''' <summary>
        ''' Returns the IsNewTask flag of the manager behind a wizard form, and False for Nothing or
        ''' for any form that is neither wizard type. The wizard's WizardBaseObject must already be
        ''' set, as ShowWizard does before showing it, or reading the flag throws.
        ''' </summary>
        Public Shared Function GetWizardObjectIsNewValue(ByVal FormObject As System.Windows.Forms.Form) As Boolean

            Dim newTskFlg As Boolean = False
            If TypeOf FormObject Is QuickUpdateTaskWizard Then
                newTskFlg = CType(FormObject, QuickUpdateTaskWizard).WizardBaseObject.IsNewTask

            ElseIf TypeOf FormObject Is LibraryTaskWizard Then
                newTskFlg = CType(FormObject, LibraryTaskWizard).WizardBaseObject.IsNewTask

            End If

            Return newTskFlg

        End Function

#End Region

    End Class
End Namespace
