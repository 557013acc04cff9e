' Status message plus progress value, read-only after construction; ProgressDialog writes
' ProgressValue straight into its bar.
Namespace MacroDialogs
Public Class StatusUpdateEventArgs
    Inherits EventArgs

#Region " Private Fields "
    'Private members
    Private m_statusText As String
    Private m_progress As Integer
#End Region

    ''' <summary>
    ''' Progress defaults to 0, so an update built this way moves the dialog's bar back to 0.
    ''' </summary>
    Public Sub New(ByVal status As String)
        m_statusText = status
        m_progress = 0
    End Sub

    Public Sub New(ByVal status As String, ByVal percentagedone As Integer)
        m_statusText = status
        m_progress = percentagedone
    End Sub

#Region " Public Properties "
    Public ReadOnly Property StatusText() As String
        Get
            Return m_statusText
        End Get
    End Property
    Public ReadOnly Property ProgressValue() As Integer
        Get
            Return m_progress
        End Get
    End Property
#End Region

End Class
End Namespace
