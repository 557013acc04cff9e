' Lets the user pick one of Overwrite, Skip or Append for the task's bulk-import overwrite setting
' by mapping that option onto three radio buttons. The constructor keeps the setting from the
' task, Load selects the matching radio, and Save writes the selection back. A failure in either
' step is logged by its message only and not rethrown. The base Load or Save then runs in every
' case. Next, Back and Finish depend on whether the navigator has a next or previous view name.
Namespace ExportWizard
    Partial Friend Class BulkImportPage
        Implements WizardViews.IWizardPage

        Private mTask As Pelvera.XPlica.Exporting.Model.TaskSettings
        Private mBulkImportOverwrite As Pelvera.XPlica.Exporting.Model.BulkImportOverwrite

        Friend Sub New(ByVal viewName As String, ByVal Task As Pelvera.XPlica.Exporting.Model.TaskSettings)
            MyBase.New(viewName)
            mTask = Task
            ' This object is kept for the life of the page, so Load and Save work on it rather
            ' than reading the task again.
            mBulkImportOverwrite = mTask.BulkImportOverwrite
            InitializeComponent()
        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
            Get
                ' Returns True only when there is no next view. Under VB string equality a Nothing
                ' name also counts as String.Empty.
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
                ' Each case sets only one radio to True. A value outside the three cases leaves
                ' the radios in their designer state.
                Select Case mBulkImportOverwrite.option
                    Case Pelvera.XPlica.Exporting.Model.BulkImportOverwrite.BulkImportVersion.Overwrite
                        OverwriteRadio.Checked = True
                    Case Pelvera.XPlica.Exporting.Model.BulkImportOverwrite.BulkImportVersion.Skip
                        SkipRadio.Checked = True
                    Case Pelvera.XPlica.Exporting.Model.BulkImportOverwrite.BulkImportVersion.Append
                        AppendRadio.Checked = True
                End Select
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetBulkImportPageSource(), Strings2.GetLogSource(), ex.Message)
            Finally
                ' This is called from Finally, so the base load still runs after a logged failure.
                MyBase.Load()
            End Try
        End Sub

        Public Overrides Sub Save()
            Try
                ' Overwrite and Skip are tested first, so Append is the fallback: with no radio
                ' checked, Save still stores Append.
                If (OverwriteRadio.Checked) Then
                    mBulkImportOverwrite.option = Pelvera.XPlica.Exporting.Model.BulkImportOverwrite.BulkImportVersion.Overwrite
                ElseIf SkipRadio.Checked Then
                    mBulkImportOverwrite.option = Pelvera.XPlica.Exporting.Model.BulkImportOverwrite.BulkImportVersion.Skip
                Else
                    mBulkImportOverwrite.option = Pelvera.XPlica.Exporting.Model.BulkImportOverwrite.BulkImportVersion.Append
                End If
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetBulkImportPageSource(), Strings2.GetSaveLogSource(), ex.Message)
            Finally
                MyBase.Save()
            End Try
        End Sub
    End Class
End Namespace
