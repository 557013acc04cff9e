Imports System.Runtime.InteropServices

Namespace MacroDialogs
    ''' <summary>
    ''' Win32 allows only one locked window at a time; IntPtr.Zero releases the lock.
    ''' </summary>
    Public Module NativeMethods
        ''' <summary>
        ''' Api to stop sending window messages.
        ''' </summary>
        ''' <param name="hWndLock"> Handle to the window for which the drawing needs to be prevented.</param>
        <DllImport("user32.dll", EntryPoint:="LockWindowUpdate")> Public Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean

        End Function

    End Module
End Namespace
