' What the publish wizard's run page (ExportWizard.TaskRunView: runs the task in-process, then "View Task Log" opens
' MetadataViewer.TaskActivityForm) calls and no file holds, written from the page and its designer:
'  - its designer's components container; FormCurrentView, the page's view name (017's FormView.ViewName, the key the
'    navigator addresses the page by); ViewHelp, its help topic (WizardViews.WizardPageBase.HelpString);
'  - ExportWizard.ViewResources.RunTaskView: the run page's view name (a string table no file holds; placeholder, its
'    own name).
'  - the run's values as an AppHost.IActivityLogNode (the page implements it; the values it hands the log entry).
Namespace ExportWizard

    Partial Class TaskRunView

        Private components As System.ComponentModel.IContainer

        Public Property FormCurrentView() As String
            Get
                Return ViewName
            End Get
            Set(ByVal value As String)
                ViewName = value
            End Set
        End Property

        ' The run's values as a node of the task's history (the same values the page hands the log entry).
        Private ReadOnly Property NodeActivityLogPath() As String Implements AppHost.IActivityLogNode.ActivityLogPath
            Get
                Return _persistenceFolder
            End Get
        End Property

        Private ReadOnly Property NodeStartTime() As String Implements AppHost.IActivityLogNode.StartTime
            Get
                Return _startTime
            End Get
        End Property

        Private ReadOnly Property NodeEndTime() As String Implements AppHost.IActivityLogNode.EndTime
            Get
                Return _endTime
            End Get
        End Property

        Private ReadOnly Property NodeElapsedTime() As String Implements AppHost.IActivityLogNode.ElapsedTime
            Get
                Return String.Format(My.Resources.ElapsedTimeFormat, _elapsedTime.Hours, _elapsedTime.Minutes, _elapsedTime.Seconds)
            End Get
        End Property

        Private ReadOnly Property NodeRemarks() As String Implements AppHost.IActivityLogNode.Remarks
            Get
                Return _resultMessage
            End Get
        End Property

        ''' <summary>The page knows no accounts (the log entry it creates leaves them unset too).</summary>
        Private ReadOnly Property NodeSourceDomainUserName() As String Implements AppHost.IActivityLogNode.SourceDomainUserName
            Get
                Return Nothing
            End Get
        End Property

        Private ReadOnly Property NodeDestinationDomainUserName() As String Implements AppHost.IActivityLogNode.DestinationDomainUserName
            Get
                Return Nothing
            End Get
        End Property

        Public Property ViewHelp() As String
            Get
                Return HelpString
            End Get
            Set(ByVal value As String)
                HelpString = value
            End Set
        End Property

    End Class

    Public NotInheritable Class ViewResources

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property RunTaskView() As String = NameOf(RunTaskView)

    End Class

End Namespace
