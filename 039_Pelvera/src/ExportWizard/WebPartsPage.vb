' Lets the user choose whether web parts are excluded or all included. It shows a two-part
' question and maps the task's bulk web-parts option onto two radio buttons. The constructor keeps
' the setting from the task. Load sets the description and selects the matching radio, and Save
' writes the choice back. A failure in either is logged by its message and swallowed, and the base
' Load or Save still runs from Finally.
Namespace ExportWizard
    Partial Friend Class WebPartsPage
        Implements WizardViews.IWizardPage

        Private mTask As Pelvera.XPlica.Exporting.Model.TaskSettings
        Private mBulkWebParts As Pelvera.XPlica.Exporting.Model.BulkWebParts

        Friend Sub New(ByVal viewName As String, ByVal Task As Pelvera.XPlica.Exporting.Model.TaskSettings)
            MyBase.New(viewName)
            mTask = Task
            mBulkWebParts = mTask.BulkWebParts
            InitializeComponent()
        End Sub

        Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
            Get
                ' Finish appears only when the navigator has no next view name; a Nothing name
                ' compares equal to String.Empty here.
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
                ' Two line breaks separate the question text from its detail, which leaves one
                ' blank line between them.
                SetDescription(Strings2.GetWebPartsQuestionText() & Environment.NewLine & Environment.NewLine & Strings2.GetWebPartsQuestionDetail())
                ' A value that matches neither case leaves both radios as the designer set them.
                Select Case mBulkWebParts.option
                    Case Pelvera.XPlica.Exporting.Model.BulkWebParts.WebPartOption.Exclude
                        ExcludeRadio.Checked = True
                    Case Pelvera.XPlica.Exporting.Model.BulkWebParts.WebPartOption.IncludeAll
                        IncludeAllRadio.Checked = True
                End Select
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetWebPartsPageSource(), Strings2.GetLogSource(), ex.Message)
            Finally
                MyBase.Load()
            End Try
        End Sub

        Public Overrides Sub Save()
            Try
                ' Only IncludeAll is tested, so any other state, including neither radio being
                ' checked, stores Exclude.
                If IncludeAllRadio.Checked Then
                    mBulkWebParts.option = Pelvera.XPlica.Exporting.Model.BulkWebParts.WebPartOption.IncludeAll
                Else
                    mBulkWebParts.option = Pelvera.XPlica.Exporting.Model.BulkWebParts.WebPartOption.Exclude
                End If
            Catch ex As Exception
                ' The save log source tells this failure apart from a load failure, which logs the
                ' same page source with the load log source.
                Logging.LogManager.GetLogger().WriteToLog(Strings2.GetWebPartsPageSource(), Strings2.GetSaveLogSource(), ex.Message)
            Finally
                MyBase.Save()
            End Try
        End Sub

    End Class
End Namespace
