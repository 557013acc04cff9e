' Lets the user choose whether a bulk export includes security, excludes it, or includes it with
' the additional option. It maps the three-valued option in the task's bulk-export security
' setting onto two radio buttons and a check box. The constructor keeps that setting from the
' task, Load copies the option into the controls, and Save reads the controls back into the
' setting. Both Load and Save only log an exception by its message and then still run the base
' Load or Save. The Finish, Next and Back properties come from the navigator's neighbouring view
' names.
Namespace ExportWizard
    Partial Friend Class BulkExportSecurityPage
        Implements WizardViews.IWizardPage

        Private mTask As Pelvera.XPlica.Exporting.Model.TaskSettings
        Private mBulkExportSecurity As Pelvera.XPlica.Exporting.Model.BulkExportSecurityOption

        Friend Sub New(ByVal viewName As String, ByVal Task As Pelvera.XPlica.Exporting.Model.TaskSettings)
            MyBase.New(viewName)
            mTask = Task
            ' The setting is taken before InitializeComponent, so it is already held when the
            ' designer-built controls are created.
            mBulkExportSecurity = mTask.BulkExportSecurity
            InitializeComponent()
        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
            Get
                ' Finish is offered only when there is no next view. Under VB string equality a
                ' Nothing name also equals String.Empty, so for any one name Finish and Next are
                ' never both True.
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
            Get
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
            Get
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
            Get
                Return False
            End Get
        End Property

        Public Overrides Sub Load()
            Try
                SetDescription((Strings2.GetSecurityPageQuestion()))
                ' Include clears the check box explicitly, but Exclude leaves it as it was. A
                ' value that matches no case leaves every control untouched.
                Select Case mBulkExportSecurity.option

                    Case Pelvera.XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.Include
                        SecurityRadio.Checked = True
                        AdditionalCheckBox.Checked = False

                    Case Pelvera.XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.Exclude
                        NoSecurityRadio.Checked = True

                    Case Pelvera.XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.IncludeAdditional
                        SecurityRadio.Checked = True
                        AdditionalCheckBox.Checked = True

                End Select
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetSecurityLoadSource(), Strings2.GetLogSource(), ex.Message)
            Finally
                ' This runs in Finally, so the base load happens even when reading the option
                ' throws.
                MyBase.Load()
            End Try
        End Sub

        Public Overrides Sub Save()
            Try
                If SecurityRadio.Checked Then
                    If AdditionalCheckBox.Checked Then
                        mBulkExportSecurity.option = Pelvera.XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.IncludeAdditional
                    Else
                        mBulkExportSecurity.option = Pelvera.XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.Include
                    End If
                ElseIf NoSecurityRadio.Checked Then
                    mBulkExportSecurity.option = Pelvera.XPlica.Exporting.Model.BulkExportSecurityOption.BulkSecurity.Exclude
                End If
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetSecuritySaveSource(), Strings2.GetSaveLogSource(), ex.Message)
            Finally
                MyBase.Save()
            End Try
        End Sub

    End Class
End Namespace
