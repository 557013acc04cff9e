' A wizard page that shows a plain-text summary of the chosen update action, assembled from
' resource strings, in a label. The constructor stores the task settings, and Load later reads
' their action type to pick which block of wording to build. If building the text fails, the error
' is logged and whatever text was built is still shown before the base view's Load runs. The
' navigation properties read the navigator's previous and next view names, so Finish appears only
' on the last page, while Cancel is always offered and going back skips validation.
Imports System.Text
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.DocKIT.AllList

Namespace AllListUpdatingWizard
Friend Class TaskSummaryView
    Inherits FormView
    Implements IWizardViewTransition

    ''' <summary>
    ''' Settings are stored before InitializeComponent; Load reads them later to choose the summary
    ''' wording.
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal settings As TaskSettings)
        MyBase.New(name)

        Me.m_Settings = settings

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

    End Sub

#Region "IWizardViewTransition Members"


    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' An empty next-view name marks the last page, so Finish and Next are never both
            ' offered.
            Return Me.Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            ' Back is offered only when the navigator reports a non-empty previous view name.
            Return Me.Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Me.Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Moving back never triggers validation of this page.
            Return False
        End Get
    End Property
#End Region

#Region "View Load"

    Public Overrides Sub Load()
        ' The builder is declared outside the Try so the Finally block can show whatever was
        ' appended before a failure.
        Dim description As New StringBuilder
        Try

            ' Any action type other than these three matches no case, leaving the description
            ' empty and the label blank.
            Select Case Me.m_Settings.EnumActionType

                Case BaseActionType.SERVERSIDEMERGE

                    description.AppendLine(ResourceStrings.ServerSideMergeSummary())
                    description.AppendLine("")
                    description.AppendLine(ResourceStrings.ActionSummaryHeader())
                    description.AppendLine("")
                    description.AppendLine(ResourceStrings.ServerSideMergeDetails())
                    description.AppendLine(ResourceStrings.MergeDetailsContinued())
                    description.AppendLine(ResourceStrings.MergeDetailsNote())
                    description.AppendLine("")
                Case BaseActionType.JUSTDELETE

                    description.AppendLine(ResourceStrings.DeleteSummary())
                    description.AppendLine("")
                    description.AppendLine(ResourceStrings.ActionSummaryHeader())
                    description.AppendLine("")
                    description.AppendLine(ResourceStrings.DeleteDetails())
                    description.AppendLine(ResourceStrings.DeleteDetailsContinued())
                    description.AppendLine(ResourceStrings.DeleteDetailsNote())
                    description.AppendLine("")

                ' The copy summary reuses the merge continuation and note lines, then adds the
                ' delete lines after a copy-specific note.
                Case BaseActionType.JUSTCOPY
                    description.AppendLine(ResourceStrings.CopySummary())
                    description.AppendLine("")
                    description.AppendLine(ResourceStrings.ActionSummaryHeader())
                    description.AppendLine("")
                    description.AppendLine(ResourceStrings.CopyDetails())
                    description.AppendLine(ResourceStrings.MergeDetailsContinued())
                    description.AppendLine(ResourceStrings.MergeDetailsNote())
                    description.AppendLine(ResourceStrings.CopyDeleteNote())
                    description.AppendLine(ResourceStrings.DeleteDetailsContinued())
                    description.AppendLine(ResourceStrings.DeleteDetailsNote())
                    description.AppendLine("")
            End Select
        Catch ex As Exception
            ' Only the exception message is logged and the exception is not rethrown, so the page
            ' still loads.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.TaskSummaryViewName(), ResourceStrings.LoadErrorMessage(), ex.Message)
        Finally
            ' Runs on success and failure alike, so the label always gets text and the base view's
            ' Load always runs.
            Me.DescriptionLabel.Text = description.ToString

            'Initialize the Base View
            MyBase.Load()
        End Try

    End Sub

#End Region

    Private Sub DescriptionLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescriptionLabel.Click
    End Sub

#Region "Control Variables"

    ''' <summary>
    ''' Set only by the constructor; Load reads the action type from it.
    ''' </summary>
    Private m_Settings As TaskBase

#End Region

End Class
End Namespace
