' Holds one task run's activity-log record (task name, type, start, end, elapsed time, remarks,
' log path) and exposes it through several interfaces at once, so one object can serve as both a
' log node and a log controller. The constructor fills the record, and each new entry starts
' unread and unlocked. The navigation members all report that no move is possible, so a controller
' built on one entry stays on that entry. LoadActivityLogViewerDialog passes a controller and a
' viewer to a modal activity form.
Imports AppHost

Namespace ActivityLogExport
#Region "DummyItem Class"

Partial Friend Class ActivityLogEntry
   Implements ITaskIdentity, ITaskNavigationState, IActivityLogController, IActivityLogNode

#Region "ITaskIdentity Properties"

   Public ReadOnly Property TaskName As String Implements ITaskIdentity.TaskName
      Get
         Return _taskName
      End Get
   End Property

   Public ReadOnly Property TaskType As String Implements ITaskIdentity.TaskType
      Get
         Return _taskType
      End Get
   End Property

#End Region

#Region "IActivityLogController Properties"

   ''' <summary>
   ''' One property implements the same member of both IActivityLogController and IActivityLogNode,
   ''' so both interfaces read the same _activityLogPath field; the properties below follow the same
   ''' pattern.
   ''' </summary>
   Public ReadOnly Property ActivityLogPath As String Implements IActivityLogController.ActivityLogPath, IActivityLogNode.ActivityLogPath
      Get
         Return _activityLogPath
      End Get
   End Property

   Public ReadOnly Property DestinationDomainUserName As String Implements IActivityLogController.DestinationDomainUserName, IActivityLogNode.DestinationDomainUserName
      Get
         Return _destinationDomainUserName
      End Get
   End Property

   Public ReadOnly Property ElapsedTime As String Implements IActivityLogController.ElapsedTime, IActivityLogNode.ElapsedTime
      Get
         Return _elapsedTime
      End Get
   End Property

   Public ReadOnly Property EndTime As String Implements IActivityLogController.EndTime, IActivityLogNode.EndTime
      Get
         Return _endTime
      End Get
   End Property

   Public Property ParentNode As String Implements IActivityLogController.ParentNode
      Get
      End Get
      Set(value As String)

      End Set
   End Property

   Public ReadOnly Property Remarks As String Implements IActivityLogController.Remarks, IActivityLogNode.Remarks
      Get
         Return _remarks
      End Get
   End Property

   Public ReadOnly Property SourceDomainUserName As String Implements IActivityLogController.SourceDomainUserName, IActivityLogNode.SourceDomainUserName
      Get
         Return _sourceDomainUserName
      End Get
   End Property

   Public ReadOnly Property StartTime As String Implements IActivityLogController.StartTime, IActivityLogNode.StartTime
      Get
         Return _startTime
      End Get
   End Property

   ''' <summary>
   ''' Unlock and Unread are the only settable state in this part of the class. The constructor sets
   ''' both to True.
   ''' </summary>
   Public Property Unlock As Boolean Implements IActivityLogController.Unlock
      Get
         Return _unlock
      End Get
      Set(value As Boolean)
         _unlock = value
      End Set
   End Property

   Public Property Unread As Boolean Implements IActivityLogController.Unread
      Get
         Return _unread
      End Get
      Set(value As Boolean)
         _unread = value
      End Set
   End Property

#End Region

   ''' <summary>
   ''' CanMoveNext, CanMovePrevious, DoNext and DoPrevious all return False. A viewer driven by this
   ''' controller therefore gets no next or previous entry.
   ''' </summary>
   Public Function CanMoveNext() As Boolean Implements IActivityLogController.CanMoveNext
      Return False
   End Function

   Public Function CanMovePrevious() As Boolean Implements IActivityLogController.CanMovePrevious
      Return False
   End Function

   Public Function DoNext() As Boolean Implements IActivityLogController.DoNext
      Return False
   End Function

   Public Function DoPrevious() As Boolean Implements IActivityLogController.DoPrevious
      Return False
   End Function

   ''' <summary>
   ''' The body is empty, so calling this leaves _unread as it is. Only the Unread setter changes
   ''' that field.
   ''' </summary>
   Public Sub SetFlagAsRead() Implements IActivityLogController.SetFlagAsRead
   End Sub

   ''' <summary>
   ''' This returns zero whatever the Unread flag holds.
   ''' </summary>
   Public ReadOnly Property UnreadItemCount As Integer Implements IActivityLogController.UnreadItemCount
      Get
         Return 0
      End Get
   End Property

   ''' <summary>
   ''' The form is shown modally with this object as its owner, so the call blocks until the form
   ''' closes. It is disposed straight after, so its window resources are released before the method
   ''' returns.
   ''' </summary>
   Public Sub LoadActivityLogViewerDialog(controller As IActivityLogController, viewer As IActivityLogViewer)
      Dim lDialog As MetadataViewer.TaskActivityForm = New MetadataViewer.TaskActivityForm(controller, viewer)
      lDialog.ShowDialog(Me)
      lDialog.Dispose()
      lDialog = Nothing
   End Sub


   ''' <summary>
   ''' Times and elapsed time are stored as the strings given, without parsing. Setting _unread and
   ''' _unlock to True makes each new entry start unread and unlocked.
   ''' </summary>
   Friend Sub New(ByVal taskName As String, ByVal taskType As String, ByVal startTime As String, ByVal endTime As String, ByVal elapsedTime As String, ByVal remarks As String, ByVal activityLogPath As String)
      _taskName = taskName
      _taskType = taskType
      _startTime = startTime
      _endTime = endTime
      _elapsedTime = elapsedTime
      _remarks = remarks
      _activityLogPath = activityLogPath
      _unread = True
      _unlock = True
   End Sub

End Class

#End Region

End Namespace
