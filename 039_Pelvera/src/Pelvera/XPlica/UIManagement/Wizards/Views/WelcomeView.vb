' Builds the welcome text for a task wizard and tells the wizard which navigation buttons to
' enable. The constructor keeps the task settings, and Load reads them later to pick one block of
' wording. It chooses by task type and, for most types, by the retry option. The navigation
' properties ask the inherited Navigator for its next and previous view names, so their answers
' follow the wizard's view order rather than anything stored here. Load always writes the label
' and then calls the base Load, even when building the text fails.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Common
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement.Wizards.Views
    ''' <summary>
    ''' Wizard view that shows a description chosen from the task settings and answers the wizard's
    ''' transition questions through IWizardViewTransition.
    ''' </summary>
    Friend Class WelcomeView : Inherits FormView
        Implements IWizardViewTransition

        ''' <summary>
        ''' Set once by the constructor and read only by Load. If it is Nothing, Load throws when
        ''' reading TaskType, the exception is logged, and the label is left empty.
        ''' </summary>
        Private _taskSettings As TaskSettings
        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            ' The base FormView receives the view name.
            MyBase.New(viewName)
            ' Only stored here. The text is built in Load, so the settings must be valid by the
            ' time Load runs.
            _taskSettings = settings
            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.

        End Sub

        ''' <summary>
        ''' gets a value indicating whether you can cancel the view with the next or back screen.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True always for <see cref="WelcomeView" />.</returns>
        ''' <remarks></remarks>
        ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
            Get
                ' No condition is checked, so cancelling is offered whatever the navigator state.
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Gets a value indicating whether you can finish the view.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True only if there is no next view.</returns>
        ''' <remarks></remarks>
        ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
            Get
                ' Under VB string comparison, a Nothing name equals String.Empty, so a missing
                ' next view also allows Finish. This is always the opposite of SupportsNext, so
                ' exactly one of Next and Finish is enabled.
                Return Navigator.NextViewName = String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Gets a value indicating whether you can go back to the previous screen.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True only if there is a previous view.</returns>
        ''' <remarks></remarks>
        ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
            Get
                ' Back is offered whenever the navigator reports any previous view name, including
                ' one made only of spaces, since only the empty string and Nothing count as no
                ' view.
                Return Navigator.PreviousViewName <> String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Get a value indicating whether you can go to the next screen.
        ''' </summary>
        ''' <value></value>
        ''' <returns>True only if there is a next view.</returns>
        ''' <remarks></remarks>
        ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
            Get
                ' Negation of the SupportsFinish test. A view with a following view in the
                ' navigator shows Next rather than Finish.
                Return Navigator.NextViewName <> String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Gets a value indicating whether you can validate before going to the next screen.
        ''' </summary>
        ''' <value></value>
        ''' <returns>False always for <see cref="WelcomeView" />.</returns>
        ''' <remarks></remarks>
        ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
            Get
                ' Constant False, so no validation is requested from this view for this
                ' transition.
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Sets the view contents.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Load()
            ' Setting the description
            Dim description As System.Text.StringBuilder = New System.Text.StringBuilder()
            ' Everything appended before an exception stays in the builder, and the Finally block
            ' still shows it.
            Try

                ' The two migration kinds are matched by exact equality. Every other value falls
                ' to Case Else, where TaskType is tested with Contains instead.
                Select Case _taskSettings.TaskType
                    ' MigrationTask and OnlineMigrationTask produce identical text: nine lines,
                    ' the last one blank.
                    Case TaskTypes.MigrationTask
                        description.AppendLine("This wizard will help you map the source to target and run your export task.")
                        description.AppendLine("")
                        description.AppendLine("Click Next to configure the wizard.")
                        description.AppendLine("")
                        description.AppendLine("You must answer the following before running your Export Task.")
                        description.AppendLine("What is the source?")
                        description.AppendLine("What is the target?")
                        description.AppendLine("Do you want to run your task now or later?")
                        description.AppendLine("")

                    ' Same wording as the MigrationTask case. Changing one block does not change
                    ' the other.
                    Case TaskTypes.OnlineMigrationTask
                        description.AppendLine("This wizard will help you map the source to target and run your export task.")
                        description.AppendLine("")
                        description.AppendLine("Click Next to configure the wizard.")
                        description.AppendLine("")
                        description.AppendLine("You must answer the following before running your Export Task.")
                        description.AppendLine("What is the source?")
                        description.AppendLine("What is the target?")
                        description.AppendLine("Do you want to run your task now or later?")
                        description.AppendLine("")

                    ' If none of the four Contains tests below matches, nothing is appended and
                    ' the label ends up empty.
                    Case Else
                        ' Any nonzero retry option selects the first set of wordings, and zero
                        ' selects the second. Both sets test the task kinds in the same order.
                        If _taskSettings.retry.option <> 0 Then
                            ' The tests run in a fixed order: export, import, placeholder, data
                            ' folder. The first match wins, so a TaskType containing both the
                            ' export and import values gets the export text.
                            If _taskSettings.TaskType.Contains(TaskTypes.ExportTask) Then
                                description.AppendLine("This wizard will help you map the source to target and run your Export Task.")
                                description.AppendLine("")
                                description.AppendLine("Click Next to configure the wizard.")
                                description.AppendLine("You must answer the following before running your Export Task.")
                                description.AppendLine("")
                                description.AppendLine("What is the source?")
                                description.AppendLine("")
                                description.AppendLine("Select the data types to export.")
                                description.AppendLine("What is the target?")
                                description.AppendLine("Do you want to run your task now or later?")
                                description.AppendLine("")
                                description.AppendLine("")
                            ElseIf _taskSettings.TaskType.Contains(TaskTypes.ImportTask) Then
                                ' Unlike the export text, the import text asks only for the target
                                ' and the timing, with no source question.
                                description.AppendLine("This wizard will help you specify the file system and run your import task.")
                                description.AppendLine("")
                                description.AppendLine("Click Next to configure the wizard.")
                                description.AppendLine("")
                                description.AppendLine("You must answer the following before running your Import Task.")
                                description.AppendLine("What is the target?")
                                description.AppendLine("Do you want to run your task now or later?")
                                description.AppendLine("")
                            ElseIf _taskSettings.TaskType.Contains(TaskTypes.PlaceholderCreationTask) Then
                                ' The placeholder and data folder texts ask only the timing
                                ' question.
                                description.AppendLine("This wizard will help you create placeholder in target SharePoint 2010 and run your task.")
                                description.AppendLine("")
                                description.AppendLine("Click Next to configure the wizard.")
                                description.AppendLine("")
                                description.AppendLine("You must answer the following before running your Creating Placeholder Task.")
                                description.AppendLine("Do you want to run your task now or later?")
                                description.AppendLine("")
                            ElseIf _taskSettings.TaskType.Contains(TaskTypes.DataFolderCreationTask) Then
                                description.AppendLine("This wizard will help you specify the file system and run your export task.")
                                description.AppendLine("")
                                description.AppendLine("Click Next to configure the wizard.")
                                description.AppendLine("")
                                description.AppendLine("You must answer the following before running your Creating Data Folder Task.")
                                description.AppendLine("Do you want to run your task now or later?")
                                description.AppendLine("")
                            End If
                        Else
                            ' For example, a zero retry option with a TaskType containing
                            ' ExportTask takes this branch rather than the one at the top of the
                            ' Else.
                            If _taskSettings.TaskType.Contains(TaskTypes.ExportTask) Then
                                description.AppendLine("This wizard will help to export the SharePoint data.")
                                description.AppendLine("")
                                description.AppendLine("Click Next to configure the wizard.")
                                description.AppendLine("")
                                description.AppendLine("You must answer the following before running your Export Task.")
                                description.AppendLine("What is the source?")
                                description.AppendLine("Select the data types to export.")
                                ' The thirteen empty AppendLine calls that follow leave a wide
                                ' vertical gap in the label before the schedule question.
                                description.AppendLine("What is the update option?")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("")
                                description.AppendLine("Select the schedule type.")
                                description.AppendLine("Do you want to run your task now or later?")
                                description.AppendLine("")
                            ElseIf _taskSettings.TaskType.Contains(TaskTypes.ImportTask) Then
                                ' The trailing space inside this string is kept in the label text.
                                description.AppendLine("This wizard will help to import the SharePoint data. ")
                                description.AppendLine("")
                                description.AppendLine("Click Next to configure the wizard.")
                                description.AppendLine("")
                                description.AppendLine("You must answer the following before running your Import Task.")
                                description.AppendLine("What is the target?")
                                description.AppendLine("Select the schedule type.")
                                description.AppendLine("Do you want to run your task now or later?")
                                description.AppendLine("")
                            ElseIf _taskSettings.TaskType.Contains(TaskTypes.PlaceholderCreationTask) Then
                                description.AppendLine("This wizard will help to create the placeholder in SharePoint 2010. ")
                                description.AppendLine("")
                                description.AppendLine("Click Next to configure the wizard.")
                                description.AppendLine("")
                                description.AppendLine("You must answer the following before running your Creating Placeholder Task.")
                                description.AppendLine("Do you want to run your task now or later?")
                                description.AppendLine("")
                            ElseIf _taskSettings.TaskType.Contains(TaskTypes.DataFolderCreationTask) Then
                                ' Each block ends with an empty line, so the final text always
                                ' ends with a blank line after the last question.
                                description.AppendLine("This wizard will help to create the data folder in SharePoint 365.")
                                description.AppendLine("")
                                description.AppendLine("Click Next to configure the wizard.")
                                description.AppendLine("")
                                description.AppendLine("You must answer the following before running your Creating Data Folder Task.")
                                description.AppendLine("Do you want to run your task now or later?")
                                description.AppendLine("")
                            End If

                        End If

                End Select

            Catch ex As Exception
                ' The module name, the current method's name obtained through reflection, and the
                ' exception message are written to the active error log. The exception is not
                ' rethrown, so the wizard keeps running.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ModuleName.WelcomeView, System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Finally
                ' This runs on success and on failure alike, so the label shows the full text, the
                ' partial text built before an error, or an empty string when no branch matched.
                DescriptionLabel.Text = description.ToString()
                ' The base Load runs only after the label has its text, and it runs even when
                ' building the text threw.
                MyBase.Load()
            End Try

        End Sub
    End Class
End Namespace
