' Stand-in for the machine-wide side of a Windows named mutex (System.Threading.Mutex with a name): under Mono a named
' mutex is seen only inside its own process, so a second program could not see the first. This one holds a lock on a
' file named after the mutex in the temp folder for as long as it lives; the system drops the lock when the process ends.
Imports System.IO

Public NotInheritable Class NamedMutex
    Implements IDisposable

    Private _lockStream As FileStream

    ''' <summary>
    ''' createdNew is False when another living instance, in this or another process, holds the same name.
    ''' </summary>
    Public Sub New(ByVal initiallyOwned As Boolean, ByVal name As String, ByRef createdNew As Boolean)
        Dim lockPath As String = Path.Combine(Path.GetTempPath(), "mutex-" & String.Join("_", name.Split(Path.GetInvalidFileNameChars())) & ".lock")
        Dim stream As New FileStream(lockPath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
        Try
            stream.Lock(0, 1)
            _lockStream = stream
            createdNew = True
        Catch ex As IOException
            stream.Close()
            createdNew = False
        End Try
    End Sub

    Public Sub Close()
        If _lockStream IsNot Nothing Then
            _lockStream.Unlock(0, 1)
            _lockStream.Close()
            _lockStream = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub

End Class
