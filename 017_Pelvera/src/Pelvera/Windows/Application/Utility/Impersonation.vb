Imports System.Runtime.InteropServices
Imports System.Security.Principal

Namespace Pelvera.Windows.Application.Utility
    ''' <summary>
    ''' Runs the code inside a Using block as another Windows account (interactive logon with the
    ''' given credentials); Dispose returns to the process identity.
    ''' </summary>
    Public NotInheritable Class Impersonation
        Implements IDisposable

        Private Const LOGON32_LOGON_INTERACTIVE As Integer = 2
        Private Const LOGON32_PROVIDER_DEFAULT As Integer = 0

        <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Unicode)> _
        Private Shared Function LogonUser(ByVal lpszUsername As String, ByVal lpszDomain As String, ByVal lpszPassword As String, ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Boolean
        End Function

        <DllImport("kernel32.dll", SetLastError:=True)> _
        Private Shared Function CloseHandle(ByVal handle As IntPtr) As Boolean
        End Function

        Private _token As IntPtr = IntPtr.Zero
        Private _context As WindowsImpersonationContext

        Public Sub New(ByVal userName As String, ByVal password As String, ByVal domain As String)
            If Not LogonUser(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, _token) Then
                Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
            End If
            _context = WindowsIdentity.Impersonate(_token)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _context IsNot Nothing Then
                _context.Undo()
                _context.Dispose()
                _context = Nothing
            End If
            If _token <> IntPtr.Zero Then
                CloseHandle(_token)
                _token = IntPtr.Zero
            End If
        End Sub
    End Class
End Namespace
