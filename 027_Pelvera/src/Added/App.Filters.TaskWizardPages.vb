' The three pages the task wizard's navigators (TaskWizard2) create that no file holds under any name (nor their
' twins in PageSets/DocumentSourceWizard: HeaderPage, ContextPage, OptionsPage): written from their calls, plain pages
' on the wizard page base the navigators add their other App/Filters pages on. IntroPage opens MainTaskPage's wizard
' (New()), SettingsPage and ConfirmPage are given the task (New(settings)); the navigators mark SettingsPage changed
' (the base's Dirty). No file names their controls or texts; SettingsPage holds the task's name, which the form's Finish
' reads back from the task (its texts are the wizard's resource keys, placeholders).
Namespace App.Filters

    ''' <summary>The first page of the server-folder task wizard (MainTaskPage).</summary>
    Friend Class IntroPage
        Inherits WizardFramework.WizardPageBase

        Friend Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' The task's settings page of the four task wizards: the task's name, which TaskWizardForm's Finish reads back from
    ''' the task before it saves it (a new task is opened without one). A new name must be a valid folder name that no
    ''' saved task has.
    ''' </summary>
    Friend Class SettingsPage
        Inherits WizardFramework.WizardPageBase

        Private ReadOnly m_Controller As ImportModel.ContentSource
        Private ReadOnly TaskNameLabel As New System.Windows.Forms.Label With {.AutoSize = True, .Location = New System.Drawing.Point(12, 15)}
        Private ReadOnly TaskNameBox As New System.Windows.Forms.TextBox With {.Location = New System.Drawing.Point(12, 35), .Width = 300, .Name = "TaskNameBox"}

        Friend Sub New(ByVal Container As ImportModel.ContentSource)
            MyBase.New()
            m_Controller = Container
            TaskNameLabel.Text = TaskWizard.Resx.GetString("TaskNameLabel")
            Controls.Add(TaskNameLabel)
            Controls.Add(TaskNameBox)
            AddHandler TaskNameBox.TextChanged, Sub() IsDirty = True
        End Sub

        Public Overrides Sub UpdateView()
            TaskNameBox.Text = m_Controller.TaskName
        End Sub

        Public Overrides Function DoesPageContainValidData() As Boolean
            Dim name As String = TaskNameBox.Text.Trim()
            If Not Pelvera.DMS.TaskManager.IsValidFileName(name) Then
                ShowMessage(TaskNameBox, TaskWizard.Resx.GetString("InvalidTaskName"))
                Return False
            End If
            If name <> m_Controller.TaskName AndAlso Pelvera.DMS.TaskManager.IsTaskExists(name) Then
                ShowMessage(TaskNameBox, TaskWizard.Resx.GetString("TaskAlreadyExists"))
                Return False
            End If
            Return True
        End Function

        Public Overrides Sub Update()
            m_Controller.TaskName = TaskNameBox.Text.Trim()
        End Sub
    End Class

    ''' <summary>The confirmation page of the server task wizard (ServerTaskPage).</summary>
    Friend Class ConfirmPage
        Inherits WizardFramework.WizardPageBase

        Private ReadOnly m_Controller As ImportModel.ContentSource

        Friend Sub New(ByVal Container As ImportModel.ContentSource)
            MyBase.New()
            m_Controller = Container
        End Sub
    End Class

End Namespace
