Imports Pelvera.Windows.Application.UI

''' <summary>
''' Raises ProcessStatusUpdate with a status text and the last accepted percentage. Each instance
''' registers itself in the shared ActiveObjectList when it is constructed.
''' </summary>
Friend Class ProcessStatusReporter
    Implements IProcessStatusUpdatable

    ''' <summary>
    ''' Manages a list of objects that can raise the ProcessStatusUpdate event.
    ''' </summary>
    ''' <remarks>
    ''' We use the static list to ensure that the objects in the list are referenced beyond
    ''' the scope where they have been instantiated. Not much useful in itself, but we need
    ''' these references so that WithEvents will work. Without this event handlers won't be
    ''' hooked up and the events will never be handled by the designated event handlers.
    ''' This class maintains a list of weak references to the objects requested to be kept.
    ''' And it ensures that the list doesn't grow too big with too many objects by collecting
    ''' garbage and minimizing the list size if running out of space to add new objects into
    ''' the list.
    ''' </remarks>
    Private Shared ActiveObjectList As New List(Of WeakReference)

    ''' <summary>
    ''' Adds the specified sender object in the static list of objects maintained.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    <DebuggerNonUserCode()> _
    Private Shared Sub AddObjectToList(ByVal sender As Object)
        ' Lock the active objects list
        SyncLock ActiveObjectList

            ' Is the active obejct list full
            If ActiveObjectList.Count = ActiveObjectList.Capacity Then

                ' Compaction runs only when Count equals Capacity, just before the list would
                ' otherwise grow. Capacity is then cut to the live count, so the Add at the end
                ' always enlarges the list and the next sweep waits until that larger capacity is
                ' full. With no live entries, Capacity drops to 0 first.
                Dim liIndex, liNewIndex As Integer
                Dim loWeakReference As WeakReference

                ' Live entries slide to the front in their original order, and liNewIndex is the
                ' next free slot. Example: four entries [dead, B, dead, D] end as [B, D],
                ' RemoveRange(2, 2) drops the tail, and Capacity becomes 2.
                liNewIndex = 0

                ' Loop through the list and remove all but the living references to objects.
                ' We maintain an index to carefully tuck the live references together.
                For liIndex = 0 To ActiveObjectList.Count - 1

                    ' Get the weak reference object.
                    loWeakReference = ActiveObjectList(liIndex)

                    ' If the object referred by the weak reference is not garbage collected,
                    ' keep this reference. If not, just forget that we ever tracked it.
                    If loWeakReference.IsAlive Then

                        ' Potential for optimization here. If we have not yet found a dead
                        ' reference to overwrite, there is no need to do this copy
                        If liIndex <> liNewIndex Then
                            ' We've already found a dead reference and hence liNewIndex must be less than liIndex.
                            ' We'll use the earliest hole that we have found thus far to overwrite with the
                            ' current iteration's active reference.
                            ActiveObjectList(liNewIndex) = ActiveObjectList(liIndex)
                        End If

                        ' Increment the insertion index now
                        liNewIndex = liNewIndex + 1
                    End If
                Next liIndex

                ' Remove all the dead reference that we no longer care about
                ' If we haven't found any dead references, liNewIndex and ActiveObjectList.Count are equal.
                ActiveObjectList.RemoveRange(liNewIndex, ActiveObjectList.Count - liNewIndex)

                ' Minimize the list so that it doesn't grow too big.
                ActiveObjectList.Capacity = ActiveObjectList.Count
            End If

            ' Add a weak reference to the calling object. Note that the caller need not free this
            ' object. It will be automatically done when the caller object is destroyed or garbage
            ' collected.
            ActiveObjectList.Add(New WeakReference(sender))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Event that raised when the process status had to be updated
    ''' </summary>
    ''' <param name="sender">The object that raised this event</param>
    ''' <param name="e">Standard system event argument</param>
    ''' <remarks></remarks>
    Public Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs) Implements IProcessStatusUpdatable.ProcessStatusUpdate

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    ''' <remarks>
    ''' When the class is constructed, the object is added to the list of objects tracked for 
    ''' processing. 
    ''' </remarks>
    Public Sub New()
        ' Registration takes the shared SyncLock, so constructions on several threads are
        ' serialized here.
        AddObjectToList(Me)
        ' The one-argument overload reports this 0 until a valid percentage has been given.
        miPercentageCompleted = 0
    End Sub

    ''' <summary>
    ''' Raise the ProcessStatusUpdate event
    ''' </summary>
    ''' <param name="statusText">The process status text to update</param>
    ''' <remarks></remarks>
    Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        ' Raise the ProcessStatusUpdate event
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, miPercentageCompleted))
    End Sub

    ''' <summary>
    ''' Raise the ProcessStatusUpdate event specifying  the percentage completed
    ''' </summary>
    ''' <param name="statusText">The process status text to update</param>
    ''' <param name="percentageCompleted">The percentage value to display</param>
    ''' <remarks></remarks>
    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        ' Update the percentage completed variable if in the correct range [0,100]
        If (percentageCompleted >= 0 And percentageCompleted <= 100) Then
            ' Values outside 0 to 100, such as -1 or 101, are ignored, and the event still fires
            ' with the previous percentage.
            miPercentageCompleted = percentageCompleted
        End If

        ' Raise the ProcessStatusUpdate event.
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, miPercentageCompleted))
    End Sub

#Region "Private Variable Declarations"
    'Process status percentage completed
    Private miPercentageCompleted As Integer

#End Region

End Class
