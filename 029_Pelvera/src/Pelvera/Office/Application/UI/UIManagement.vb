' Module that exposes the user32 LockWindowUpdate function through platform invoke.
Imports System.Runtime.InteropServices

Namespace Pelvera.Office.Application.UI
Public Module UIManagement
    <DllImport("user32.dll")> Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean
    End Function

End Module
End Namespace
