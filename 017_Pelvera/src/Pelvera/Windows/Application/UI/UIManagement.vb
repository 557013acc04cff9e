' Exposes Win32 LockWindowUpdate, which freezes window drawing or, given IntPtr.Zero, resumes it.
Namespace Pelvera.Windows.Application.UI

    Public Module UIManagement
        Public Declare Function LockWindowUpdate Lib "user32.dll" (ByVal hWndLock As IntPtr) As Boolean
    End Module

End Namespace
