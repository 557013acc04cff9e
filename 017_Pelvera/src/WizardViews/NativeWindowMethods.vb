' P/Invoke of user32 LockWindowUpdate; passing IntPtr.Zero releases the current drawing lock.
Imports System.Runtime.InteropServices
Namespace WizardViews
Public Module NativeWindowMethods
    <DllImport("user32.dll", EntryPoint:="LockWindowUpdate")>
    Public Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean

    End Function

End Module
End Namespace
