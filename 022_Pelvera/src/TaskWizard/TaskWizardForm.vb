' A wizard dialog that configures a task through navigator-driven pages and saves the resulting
' settings when the user finishes. On load, the task type in WizardBaseObject picks a setup or
' update navigator over the container panel, and the ActionType string is mapped onto a
' BaseActionType in the loaded settings. The buttons pass resource-string commands to the
' Navigator. Its ViewActivated event refreshes the banner and decides which buttons are enabled.
' WizardBaseObject and ActionType must be set before the form loads, because OnLoad reads both.
Imports Pelvera.Windows.Application.UI

Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging

Imports System.Net

Imports AllListUpdatingWizard
Imports DocKitTaskNavigation

Namespace TaskWizard
Partial Public Class TaskWizardForm

#Region " Private Declarations "
    ''' <summary>
    ''' WithEvents makes the ViewActivated handler follow whatever navigator OnLoad assigns here.
    ''' </summary>
    Friend WithEvents Navigator As NavigatorBase
    ''' <summary>
    ''' Loaded in OnLoad only for the recognised task types; otherwise it stays Nothing, which the
    ''' finish handler checks before saving.
    ''' </summary>
    Private mobjTaskSettings As TaskSettings
    Friend _actionTypeValue As String
    Friend _credentialValue As ICredentials
#End Region

#Region " Initialization routine(s) "

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A close carrying a Cancel result asks for confirmation; answering No, the default button,
    ''' cancels the close and keeps the wizard open. Closes with any other result are not prompted.
    ''' </summary>
    Private Sub WizardBase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = Windows.Forms.DialogResult.Cancel Then
            If MessageBox.Show(ResourceStrings.bzp(), ResourceStrings.σ(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

#Region " Event Routine(s) "

    ''' <summary>
    ''' Next and Back send different commands to the same Navigate call; the navigator decides
    ''' whether the page actually changes.
    ''' </summary>
    Private Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        Me.Navigator.Navigate(ResourceStrings.bzz())
    End Sub

    Private Sub BackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackButton.Click
        Me.Navigator.Navigate(ResourceStrings.bzy())
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskCancelButton.Click
        ' When the navigator refuses to cancel, the result None keeps the modal dialog open, so
        ' the closing prompt is never reached.
        If Me.Navigator.CanCancel() = True Then Me.DialogResult = Windows.Forms.DialogResult.Cancel Else Me.DialogResult = Windows.Forms.DialogResult.None
    End Sub

    Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinishButton.Click
        Try
            ' Settings are saved and the dialog is closed with OK only if the navigator accepts
            ' the finish command; a False return changes nothing.
            If Me.Navigator.Navigate(ResourceStrings.bzx()) = True Then
                Cursor.Current = Cursors.WaitCursor
                If Not mobjTaskSettings Is Nothing Then
                    ' The name is copied back to the shared context before saving, so the caller
                    ' sees the final task name.
                    WizardBaseObject.TaskName = mobjTaskSettings.TaskName
                    mobjTaskSettings.Save()
                End If
                Cursor.Current = Cursors.Default
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ' On failure the error is logged and shown, and DialogResult is left untouched, so the
            ' wizard stays open for another attempt.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Repeated outside the Try because an exception skips the earlier reset.
        Cursor.Current = Cursors.Default

    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Two resource strings select the setup navigator and a third selects the update
        ' navigator. An action string that matches no case leaves the action type as the settings
        ' were loaded.
        Select Case WizardBaseObject.TaskType
            Case ResourceStrings.Ё(), ResourceStrings.bzq()

                mobjTaskSettings = TaskSettings.__n7c6805c69d6f2747d1d935f8(WizardBaseObject.TaskName, WizardBaseObject.TaskType)

                Me.Navigator = New SetupTaskNavigator(Me.ContainerPanel, mobjTaskSettings)
                Select Case Me._actionTypeValue
                    Case ResourceStrings.bzr()

                        mobjTaskSettings.SetActionType(BaseActionType.Log)

                    Case ResourceStrings.bzs()

                        mobjTaskSettings.SetActionType(BaseActionType.Update)

                End Select
            Case ResourceStrings.bom()

                mobjTaskSettings = TaskSettings.__n7c6805c69d6f2747d1d935f8(WizardBaseObject.TaskName, WizardBaseObject.TaskType)

                Me.Navigator = New UpdateTaskNavigator(Me.ContainerPanel, mobjTaskSettings)
                Select Case Me._actionTypeValue
                    Case ResourceStrings.bzt()

                        mobjTaskSettings.SetActionType(BaseActionType.Copy)

                    Case ResourceStrings.bzu()

                        mobjTaskSettings.SetActionType(BaseActionType.Move)

                    Case ResourceStrings.bzv()

                        mobjTaskSettings.SetActionType(BaseActionType.Delete)

                End Select
        End Select
        ' The title is extended only when a task name exists.
        If WizardBaseObject.TaskName <> String.Empty Then Me.Text = ResourceStrings.bzw() & WizardBaseObject.TaskName
        ' Started last, so the first view already sees the loaded settings and the chosen action
        ' type.
        Me.Navigator.StartNavigation()
    End Sub

    Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ViewActivatedEventArgs) Handles Navigator.ViewActivated
        Me.BannerTitleLabel.Text = e.BannerTitle
        Me.BannerDescriptionLabel.Text = e.BannerDescription

        If Not e.View Is Nothing Then
            With e.View
                Me.FinishButton.Enabled = .SupportsFinish
                Me.TaskCancelButton.Enabled = .SupportsCancel
                Me.BackButton.Enabled = .SupportsBack
                Me.NextButton.Enabled = .SupportsNext
            End With
        Else
            Me.BackButton.Enabled = False
            Me.NextButton.Enabled = False
            Me.FinishButton.Enabled = False
            Me.TaskCancelButton.Enabled = True
        End If

    End Sub

#End Region

    Public Property WizardBaseObject() As TaskContext

    ''' <summary>
    ''' Wraps the Friend field _actionTypeValue, so code in the same assembly can set it either way.
    ''' </summary>
    Friend Property ActionType() As String
        Set(ByVal Value As String)
            _actionTypeValue = Value
        End Set
        Get
            Return _actionTypeValue
        End Get
    End Property

    ''' <summary>
    ''' Only stored and returned; no code in this form reads the credential.
    ''' </summary>
    Friend Property Credential() As System.Net.ICredentials
        Set(ByVal Value As System.Net.ICredentials)
            _credentialValue = Value
        End Set
        Get
            Return _credentialValue
        End Get
    End Property

End Class
End Namespace
