' Missing classes of the launcher window (App.Forms), written from its callers.
Namespace Forms

    ''' <summary>What the launcher grid shows of one saved task.</summary>
    Public Class TaskInfo
        Public Sub New(ByVal name As String, ByVal description As String, ByVal lists As String, ByVal taskType As String,
                       ByVal destination As String, ByVal filePath As String, ByVal runStartTime As String, ByVal category As String)
            Me.Name = name
            Me.RunAs = description
            Me.StartTime = lists
            Me.EndTime = taskType
            Me.ElapsedTime = destination
            Me.SourceUser = filePath
            Me.RunStartTime = runStartTime
            Me.Category = category
        End Sub
        Public Property Name As String
        Public Property RunAs As String
        Public Property StartTime As String
        Public Property EndTime As String
        Public Property ElapsedTime As String
        Public Property SourceUser As String
        Public Property RunStartTime As String
        Public Property Category As String
    End Class

    Public Class RowsEventArgs
        Inherits EventArgs
        Private ReadOnly _parent As ColorRow
        Public Sub New(ByVal parent As ColorRow)
            _parent = parent
        End Sub
        Public Function Parent() As ColorRow
            Return _parent
        End Function
    End Class

    Public Class ProcessingStartedEventArgs
        Inherits EventArgs
    End Class

    Public Class ProcessingEndedEventArgs
        Inherits EventArgs
    End Class

    Public Class ItemDropEventArgs
        Inherits EventArgs
        Public Sub New(ByVal row As ColorRow)
            Me.Row = row
        End Sub
        Public ReadOnly Property Row As ColorRow
    End Class

End Namespace
