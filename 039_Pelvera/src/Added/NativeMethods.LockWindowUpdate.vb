' The window update lock under the name the profile manager and the add profile dialog call (WizardViews.NativeMethods): 039's
' Pelvera.Windows.Application.UI.Native.GridView lock, which is not taken where user32 is missing.
Namespace WizardViews

    Public NotInheritable Class NativeMethods

        Private Sub New()
        End Sub

        Public Shared Function LockWindowUpdate(ByVal hWndLock As IntPtr) As Boolean
            Try
                Return NativeWindowMethods.LockWindowUpdate(hWndLock)
            Catch ex As DllNotFoundException
                Return False
            Catch ex As EntryPointNotFoundException
                Return False
            End Try
        End Function

    End Class

End Namespace
