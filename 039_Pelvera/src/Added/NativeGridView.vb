' The window update lock that the task wizard's pages hold while they fill many boxes (user32 LockWindowUpdate), which
' no file declares. Where user32 is missing (Mono off Windows) the lock is not taken and the pages paint as they change.
Imports System.Runtime.InteropServices

Namespace Pelvera.Windows.Application.UI.Native

    Public Class GridView

        <DllImport("user32.dll", EntryPoint:="LockWindowUpdate")>
        Private Shared Function NativeLockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean
        End Function

        ''' <summary>Locks painting of the window (IntPtr.Zero releases the lock); False where it can't be taken.</summary>
        Public Shared Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean
            Try
                Return NativeLockWindowUpdate(hWndLock)
            Catch ex As DllNotFoundException
                Return False
            Catch ex As EntryPointNotFoundException
                Return False
            End Try
        End Function

    End Class

End Namespace

Namespace Pelvera.Windows.Application

    ''' <summary>The same lock under the name the permissions page uses.</summary>
    Public Class GridView
        Inherits Pelvera.Windows.Application.UI.Native.GridView
    End Class

End Namespace
