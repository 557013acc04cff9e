' Builds the descriptive text shown on one page of the scheduled-task wizard, choosing the wording
' from the action type held in the shared TaskSettings. The navigation properties answer the
' wizard host from the Navigator's previous and next view names, so button state follows the
' page's position in the sequence rather than its content. Load fills the description label and
' then passes control to the base page's Load.
Imports System.Text
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports App.MetadataPages

Namespace ScheduleTaskUi
Friend Class DescriptionPage
    Implements IWizardPageNavigation

#Region " Global Variables "
    ''' <summary>
    ''' Settings passed in by the wizard; Load reads only TaskAction from them.
    ''' </summary>
    Private vTaskSettings As TaskSettings
#End Region

#Region " Constructors "
    Friend Sub New(ByVal navigationTitle As String, ByVal settings As TaskSettings)
        MyBase.New(navigationTitle)
        ' Kept so that Load, which runs later, can read TaskAction.
        Me.vTaskSettings = settings
        Me.InitializeComponent()
    End Sub
#End Region

#Region " Overriden Page Properties "
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPageNavigation.SupportsCancel
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPageNavigation.SupportsFinish
        Get
            ' Finish is offered only on the last page: an empty NextViewName means no page follows
            ' this one.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPageNavigation.SupportsBack
        Get
            ' Back is offered whenever a previous view exists, and ValidateOnBack below lets the
            ' user leave this page without validation.
            Return (Me.Navigator.PreviousViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPageNavigation.SupportsNext
        Get
            Return (Me.Navigator.NextViewName <> String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPageNavigation.ValidateOnBack
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Load()
        Dim sbTaskDetail As New StringBuilder
        Try
            ' Only the two builder actions produce text; any other TaskAction leaves the builder
            ' empty, so the label ends up blank.
            Select Case Me.vTaskSettings.TaskAction
                Case BaseActionType.CopyDataBuIlder
                    sbTaskDetail.AppendLine(MessageText.CopyDataDescription)
                    sbTaskDetail.AppendLine("")
                    sbTaskDetail.AppendLine(MessageText.TaskDetailsHeading)
                    sbTaskDetail.AppendLine("")
                    sbTaskDetail.AppendLine(MessageText.CopyDataStep1)
                    sbTaskDetail.AppendLine(MessageText.CopyDataStep2)
                    sbTaskDetail.AppendLine(MessageText.CopyDataStep3)
                    sbTaskDetail.AppendLine("")
                Case BaseActionType.FolderCreatorBuilder
                    sbTaskDetail.AppendLine(MessageText.FolderCreatorDescription)
                    sbTaskDetail.AppendLine("")
                    sbTaskDetail.AppendLine(MessageText.TaskDetailsHeading)
                    sbTaskDetail.AppendLine("")
                    sbTaskDetail.AppendLine(MessageText.FolderCreatorStep1)
                    sbTaskDetail.AppendLine(MessageText.FolderCreatorStep2)
                    sbTaskDetail.AppendLine("")
            End Select
        Catch excObjectNotInitialized As System.Exception
            ' The exception is only logged, and the page still shows whatever text was appended
            ' before the failure.
            Logging.LogHost.Logger.WriteToLog(MessageText.DescriptionPageName, MessageText.LoadPageError, excObjectNotInitialized.Message)
        Finally
            ' Placed in Finally so the label is always assigned and the base Load always runs,
            ' even after an exception.
            Me.lblDescription.Text = sbTaskDetail.ToString
            MyBase.Load()
        End Try
    End Sub

#End Region

End Class
End Namespace
